' Wraps SolidWorks MathUtility so callers can build a MathPoint or MathVector from three separate
' coordinates. Each helper packs X, Y and Z into a three-element Double array, the form the API
' takes.
Imports SolidWorks.Interop.sldworks
Module mdlUCS
    Public Function CreatePoint(ByRef swMathUtil As MathUtility, X As Double, Y As Double, Z As Double) As MathPoint
        Dim array_Renamed(0 To 2) As Double
        array_Renamed(0) = X
        array_Renamed(1) = Y
        array_Renamed(2) = Z
        CreatePoint = swMathUtil.CreatePoint(array_Renamed)
    End Function

    Public Function CreateVector(ByRef swMathUtil As MathUtility, X As Double, Y As Double, Z As Double) As MathVector
        Dim array_Renamed(0 To 2) As Double
        array_Renamed(0) = X
        array_Renamed(1) = Y
        array_Renamed(2) = Z
        CreateVector = swMathUtil.CreateVector(array_Renamed)

    End Function
End Module
