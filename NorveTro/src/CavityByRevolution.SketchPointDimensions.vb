' Adds a dimension between two sketch entities in the active SolidWorks document and returns the
' resulting display dimension. The three CreateDimensionNew overloads do the same steps and differ
' only in whether each entity is a sketch point or a sketch segment. Each one selects both
' entities, maps the placement point from sketch space to model space, and adds either a plain or
' a horizontal dimension at that point. It then sets the label text to 10 points and clears the
' selection. All three rely on the class members swApp, swMathUtil and swSelData.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swpublished
Imports System.Windows.Forms
Imports System.Math
Imports VESTCavityStructure975
Imports VESTManifold975
Imports VESTVirtualFeature975
Imports VESTColorCavity975
Imports VESTDRC975
Imports VESTLockCheck975
Partial Public Class CavityByRevolution

#Region "Dimension"
    ''' <summary>
    ''' Point-to-point version. It returns Nothing when SolidWorks creates no dimension or when any
    ''' call throws, so callers must check the result before using it.
    ''' </summary>
    Function CreateDimensionNew(ByVal oObj1 As SketchPoint, ByVal oObj2 As SketchPoint, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        Try
            Dim arrPoint(2) As Double
            Dim boolstatus As Boolean
            Dim swAnn As Annotation
            Dim swDispDim As DisplayDimension
            Dim swMathPoint As MathPoint
            Dim swTextFormat As TextFormat
            ' The first Select4 passes False to replace any existing selection, and the second
            ' passes True to append. AddDimension2 then measures between exactly these two
            ' entities.
            boolstatus = oObj1.Select4(False, swSelData)
            boolstatus = oObj2.Select4(True, swSelData)
            arrPoint(0) = X
            arrPoint(1) = Y
            arrPoint(2) = Z
            ' X, Y and Z are in sketch coordinates, but AddDimension2 expects model coordinates,
            ' so the point is mapped through sketchToModeltransform. With an identity transform, a
            ' point (0.01, 0.02, 0) is passed through unchanged.
            swMathPoint = swMathUtil.CreatePoint(arrPoint)
            swMathPoint = swMathPoint.MultiplyTransform(sketchToModeltransform)
            ' IsHorizontal is ByRef but is only read. When it is True, the dimension is forced to
            ' measure the horizontal distance rather than the default measurement.
            If IsHorizontal = False Then
                swDispDim = swApp.ActiveDoc.AddDimension2(swMathPoint.ArrayData(0), swMathPoint.ArrayData(1), swMathPoint.ArrayData(2))
            Else
                swDispDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPoint.ArrayData(0), swMathPoint.ArrayData(1), swMathPoint.ArrayData(2))
            End If
            ' These calls pump pending window messages so the new dimension can finish being
            ' processed before its annotation is read.
            Application.DoEvents()
            Application.DoEvents()
            If Not swDispDim Is Nothing Then
                swAnn = swDispDim.GetAnnotation
                ' The index is the count minus one, so the last text format is edited. A single
                ' format gives index 0.
                swTextFormat = swAnn.GetTextFormat(swAnn.GetTextFormatCount - 1)
                swTextFormat.CharHeightInPts = 10
                boolstatus = swAnn.SetTextFormat(swAnn.GetTextFormatCount - 1, False, swTextFormat)
                ' Assigning to the function name sets the return value. If this branch is skipped,
                ' the function returns its default of Nothing.
                CreateDimensionNew = swDispDim
            End If
            ' Both entities are deselected so the next dimension call starts from an empty
            ' selection.
            oObj1.DeSelect()
            oObj2.DeSelect()
            swDispDim = Nothing
            swAnn = Nothing
            swTextFormat = Nothing
            swMathPoint = Nothing
        Catch ex As Exception
            ' On failure, the whole selection is cleared so no half-made selection is left behind,
            ' and the function returns Nothing.
            swApp.ActiveDoc.ClearSelection2(True)
        End Try
    End Function
    ''' <summary>
    ''' Segment-to-point version with the same steps. Here the segment is selected first and the
    ''' point is appended.
    ''' </summary>
    Function CreateDimensionNew(ByVal oObj1 As SketchSegment, ByVal oObj2 As SketchPoint, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        Try
            Dim arrPoint(2) As Double
            Dim boolstatus As Boolean
            Dim swAnn As Annotation
            Dim swDispDim As DisplayDimension
            Dim swMathPoint As MathPoint
            Dim swTextFormat As TextFormat
            ' The segment becomes the first selected entity, which sets the order AddDimension2
            ' receives.
            boolstatus = oObj1.Select4(False, swSelData)
            boolstatus = oObj2.Select4(True, swSelData)
            arrPoint(0) = X
            arrPoint(1) = Y
            arrPoint(2) = Z
            swMathPoint = swMathUtil.CreatePoint(arrPoint)
            swMathPoint = swMathPoint.MultiplyTransform(sketchToModeltransform)
            If IsHorizontal = False Then
                swDispDim = swApp.ActiveDoc.AddDimension2(swMathPoint.ArrayData(0), swMathPoint.ArrayData(1), swMathPoint.ArrayData(2))
            Else
                swDispDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPoint.ArrayData(0), swMathPoint.ArrayData(1), swMathPoint.ArrayData(2))
            End If
            Application.DoEvents()
            Application.DoEvents()
            If Not swDispDim Is Nothing Then
                swAnn = swDispDim.GetAnnotation
                swTextFormat = swAnn.GetTextFormat(swAnn.GetTextFormatCount - 1)
                swTextFormat.CharHeightInPts = 10
                boolstatus = swAnn.SetTextFormat(swAnn.GetTextFormatCount - 1, False, swTextFormat)
                CreateDimensionNew = swDispDim
            End If
            oObj1.DeSelect()
            oObj2.DeSelect()
            swDispDim = Nothing
            swAnn = Nothing
            swTextFormat = Nothing
            swMathPoint = Nothing
        Catch ex As Exception
            swApp.ActiveDoc.ClearSelection2(True)
        End Try
    End Function
    ''' <summary>
    ''' Point-to-segment version. The point is selected first and the segment is appended, and every
    ''' other step matches the overloads above.
    ''' </summary>
    Function CreateDimensionNew(ByVal oObj1 As SketchPoint, ByVal oObj2 As SketchSegment, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        Try
            Dim arrPoint(2) As Double
            Dim boolstatus As Boolean
            Dim swAnn As Annotation
            Dim swDispDim As DisplayDimension
            Dim swMathPoint As MathPoint
            Dim swTextFormat As TextFormat
            boolstatus = oObj1.Select4(False, swSelData)
            boolstatus = oObj2.Select4(True, swSelData)
            arrPoint(0) = X
            arrPoint(1) = Y
            arrPoint(2) = Z
            swMathPoint = swMathUtil.CreatePoint(arrPoint)
            swMathPoint = swMathPoint.MultiplyTransform(sketchToModeltransform)
            If IsHorizontal = False Then
                swDispDim = swApp.ActiveDoc.AddDimension2(swMathPoint.ArrayData(0), swMathPoint.ArrayData(1), swMathPoint.ArrayData(2))
            Else
                swDispDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPoint.ArrayData(0), swMathPoint.ArrayData(1), swMathPoint.ArrayData(2))
            End If
            Application.DoEvents()
            Application.DoEvents()
            ' Text styling is applied only when a dimension was actually created, which avoids
            ' calling into a null annotation.
            If Not swDispDim Is Nothing Then
                swAnn = swDispDim.GetAnnotation
                swTextFormat = swAnn.GetTextFormat(swAnn.GetTextFormatCount - 1)
                swTextFormat.CharHeightInPts = 10
                boolstatus = swAnn.SetTextFormat(swAnn.GetTextFormatCount - 1, False, swTextFormat)
                CreateDimensionNew = swDispDim
            End If
            oObj1.DeSelect()
            oObj2.DeSelect()
            swDispDim = Nothing
            swAnn = Nothing
            swTextFormat = Nothing
            swMathPoint = Nothing
        Catch ex As Exception
            ' Clears the selection on any exception, as in the other overloads.
            swApp.ActiveDoc.ClearSelection2(True)
        End Try
    End Function
#End Region

End Class
