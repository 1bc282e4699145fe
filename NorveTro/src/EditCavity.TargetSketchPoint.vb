Imports SolidWorks.Interop.sldworks

Partial Public Class EditCavity


#Region "Get Target Sketch Point"
    ''' <summary>
    ''' Function that gets the sketch point that coincides with a given point on a sketch
    ''' </summary>
    ''' <param name="oTargetPoint">Point to search for</param>
    ''' <param name="swSelectionFpSketch">Sketch to search on</param>
    ''' <param name="oSketchPoint">Sketch Point to return as output</param>
    ''' <param name="swMathUtil">Math utility in order to create points</param>
    ''' <param name="oInsertPoint">Point at which to insert the assembly</param>
    ''' <returns>Boolean - Whether or not the point exists in the sketch</returns>
    ''' <remarks>Used in the EditCavity</remarks>
    Public Function GetTargetSketchPoint(ByVal oTargetPoint As MathPoint, ByVal swSelectionFpSketch As Sketch, ByRef oSketchPoint As SketchPoint, ByVal swMathUtil As MathUtility, ByRef oInsertPoint As MathPoint) As Boolean

        Dim oPoints As Object() 'Handle for each point on a sketch
        Dim dPoint(2) As Double 'Point values in terms of the sketch transform
        Dim oMathPoint As MathPoint
        Dim swModelToSketchTFM As MathTransform


        oPoints = swSelectionFpSketch.GetSketchPoints2
        swModelToSketchTFM = swSelectionFpSketch.ModelToSketchTransform

        'The model might not have the same origin as the sketch
        oTargetPoint = oTargetPoint.MultiplyTransform(swModelToSketchTFM)
        ' The insert point is the target in sketch coordinates, and it is set even when no sketch
        ' point matches.
        oInsertPoint = oTargetPoint


        For Each oPoint As SketchPoint In oPoints
            dPoint(0) = oPoint.X
            dPoint(1) = oPoint.Y
            dPoint(2) = oPoint.Z
            ' Sketch point X, Y and Z are already in sketch coordinates, so they compare directly
            ' with the transformed target. A difference of 0.000004 rounds to 0, but one of
            ' 0.00002 does not.
            oMathPoint = swMathUtil.CreatePoint(dPoint)
            'Make it a rounded value so it will align to the correct point.  This might cause errors 
            'later if two points are less than 10^-5 meters apart.
            If MOrificePlug.IsTendsToZero(Math.Round(oTargetPoint.ArrayData(0) - oMathPoint.ArrayData(0), 5)) And MOrificePlug.IsTendsToZero(Math.Round(oTargetPoint.ArrayData(1) - oMathPoint.ArrayData(1), 5)) And MOrificePlug.IsTendsToZero(Math.Round(oTargetPoint.ArrayData(2) - oMathPoint.ArrayData(2), 5)) Then
                oSketchPoint = oPoint
                ' The first match in point order wins; later points that are just as close are
                ' ignored.
                Exit For
            End If
        Next

        'Determine if a selected entity was found
        If oSketchPoint Is Nothing Then
            ' oSketchPoint is never cleared here, so callers must pass Nothing, or a leftover
            ' point reports True.
            Return False
        Else
            Return True
        End If
    End Function
#End Region
End Class
