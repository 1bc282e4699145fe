' Ties a child cavity's reference sketch point to the first point of its parent cavity's selection
' sketch inside the open SolidWorks part. ConstrainCavity opens the child's sketch for editing and
' converts the parent's model-space center into that sketch's coordinates. If the converted center
' lands on the child point, it adds a coincident relation through AddRelationByType; otherwise it
' adds horizontal and vertical dimensions between the two points. The child's Free8 field stores
' the created dimension names, or is cleared for a coincident relation. It relies on the
' form-level partDoc and swSelMgr.
Imports System.Media
Imports VESTReadCavityData975.Extensions.classes
Imports SW = SolidWorks.Interop.sldworks
Imports swconst = SolidWorks.Interop.swconst

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Private Variables"
#End Region


#Region "Add Relation between triad and center points of cavity"
    ''' <summary>
    ''' Does nothing when oChildCavData is Nothing.
    ''' </summary>
    Private Sub ConstrainCavity(ByRef oChildCavData As CavityData, oParentCavityData As CavityData)
        Dim oParentPoint As SW.SketchPoint = Nothing
        Dim swSketch As SW.Sketch = Nothing
        Dim swSketch2 As SW.Sketch = Nothing
        Dim swSketchPoint2 As SW.SketchPoint
        Dim oPoint As SW.MathPoint = Nothing
        Dim oPoints As Object
        Dim sStr As String = ""
        Dim swDisplayDim As SW.DisplayDimension
        Dim swMathTransform1 As SW.MathTransform
        If Not oChildCavData Is Nothing Then
            oParentCavityData.GetCavitySelectionSketch(swSketch2)
            oPoints = swSketch2.GetSketchPoints()
            ' The parent sketch must contain at least one point, because its first point becomes
            ' the parent reference.
            oParentPoint = oPoints(0)
            ' Slot cavities use their slot sketch instead, and the type test ignores case.
            If oChildCavData.CavityType.ToUpperInvariant = "SLOT".ToUpperInvariant Then
                oChildCavData.GetSlotSketch(swSketch)
            Else
                oChildCavData.GetCavitySelectionSketch(swSketch)
            End If
            oPoints = swSketch.GetSketchPoints()
            swSketchPoint2 = oPoints(0)
            ' Selecting the sketch feature before EditSketch opens that sketch, so the relation or
            ' dimensions are created inside the child sketch.
            CType(swSketch, SW.Feature).Select2(False, 0)
            partDoc.EditSketch()
            Dim objSelData As SW.SelectData
            objSelData = swSelMgr.CreateSelectData
            Dim constrainUsingDimension As Boolean = False
            Dim oParentCenter As SW.MathPoint
            If oParentCavityData.CavityCenterModelCord(oParentCenter) Then
                ' Sketch point coordinates are in sketch space, so the parent center is
                ' transformed from model space before comparing.
                Dim oPointSketch As SW.MathPoint = oParentCenter.MultiplyTransform(swSketch.ModelToSketchTransform)
                ' Rounding to six decimals absorbs floating noise, so 0.0250000003 and 0.025 count
                ' as equal, and all three axes must match.
                If (Math.Round(oPointSketch.ArrayData(0), 6) = Math.Round(swSketchPoint2.X, 6)) And (Math.Round(oPointSketch.ArrayData(1), 6) = Math.Round(swSketchPoint2.Y, 6)) And (Math.Round(oPointSketch.ArrayData(2), 6) = Math.Round(swSketchPoint2.Z, 6)) Then
                    constrainUsingDimension = True
                End If
            End If
            If constrainUsingDimension Then
                Dim swSketchRelation As SW.SketchRelation
                Dim swSketchRelMan As SW.SketchRelationManager
                swSketchRelMan = swSketch.RelationManager
                swSketchRelation = AddRelationByType(swconst.swConstraintType_e.swConstraintType_COINCIDENT, swSketchPoint2, oParentPoint, swSketchRelMan)
                ' Clears any dimension names stored by an earlier run.
                oChildCavData.Free8 = ""
            Else
                ' Passing False replaces the selection and True appends to it, so both points are
                ' selected for the dimension.
                swSketchPoint2.Select4(False, objSelData)
                oParentPoint.Select4(True, objSelData)
                ' The dimension text goes at the midpoint, so points (0,0,0) and (0.02,0.01,0) put
                ' it at (0.01,0.005,0).
                swDisplayDim = partDoc.AddHorizontalDimension2(((swSketchPoint2.X + oParentPoint.X) / 2), ((swSketchPoint2.Y + oParentPoint.Y) / 2), ((swSketchPoint2.Z + oParentPoint.Z) / 2))
                If swDisplayDim Is Nothing Then
                Else
                    sStr = swDisplayDim.GetDimension.Name
                End If

                objSelData = swSelMgr.CreateSelectData
                swSketchPoint2.Select4(False, objSelData)
                oParentPoint.Select4(True, objSelData)
                swDisplayDim = partDoc.AddVerticalDimension2(((swSketchPoint2.X + oParentPoint.X) / 2), ((swSketchPoint2.Y + oParentPoint.Y) / 2), ((swSketchPoint2.Z + oParentPoint.Z) / 2))
                If swDisplayDim Is Nothing Then
                Else
                    ' Names are joined with a semicolon, and a failed horizontal dimension leaves
                    ' a leading separator such as ";D2".
                    sStr = sStr & ";" & swDisplayDim.GetDimension.Name
                End If

                ' Free8 keeps its previous value when neither dimension was created.
                If Not sStr.Trim() = "" Then
                    oChildCavData.Free8 = sStr
                End If
            End If
        End If

        ' Drops the local references to the SolidWorks objects.
        swDisplayDim = Nothing
        swSketchPoint2 = Nothing
        oParentPoint = Nothing
        swSketch = Nothing
        swSketch2 = Nothing
        swMathTransform1 = Nothing

        oPoint = Nothing
    End Sub

    ''' <summary>
    ''' AddRelation takes its entities as an array, so the two points are packed into a two-element
    ''' array.
    ''' </summary>
    Private Function AddRelationByType(ByRef swrelationtype As swconst.swConstraintType_e, ByRef oObject1 As SW.SketchPoint, ByRef oObject2 As SW.SketchPoint, ByVal oswSketchRelMan As SW.SketchRelationManager) As SW.SketchRelation
        Dim oRelationEntities(1) As SW.SketchPoint
        oRelationEntities(0) = oObject1
        oRelationEntities(1) = oObject2
        Return oswSketchRelMan.AddRelation(oRelationEntities, swrelationtype)
    End Function

#End Region

End Class
