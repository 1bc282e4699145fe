Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VESTVirtualFeature975

Namespace VESTCreateSlot975

    ''' <summary>Helpers of slot creation: the parent cavity of a slot or undercut.</summary>
    Public Module clsCreateSlot
        Public Function ParentData(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal parent As Object) As CavityData
            If TypeOf parent Is CavityData Then Return parent
            Return New CavityData(app, parent, doc)
        End Function
    End Module

    ''' <summary>
    ''' Slots and undercuts added to a cavity in the part, each a child cavity of the parent: type
    ''' SLOT / UC, circle 0 = diameter and depth, its angle field = width / height, AngleAlpha =
    ''' rotation, Free1 = parent CavityID; values in internal units (metres) as the callers pass
    ''' them. A slot is cut into the parent's face (a "Cut" feature whose sketch starts with the
    ''' slot centre); an undercut is recorded by CVirtualFeature.CreateRecordedCavity.
    ''' </summary>
    Public Class Slots

        Private swApp As SldWorks
        Private swModel As ModelDoc2

        Public Sub New(ByVal app As Object, ByVal doc As Object, Optional ByVal accessCode As Object = Nothing)
            swApp = app : swModel = doc
        End Sub

        ''' <summary>A slot (width x depth x dia, turned by alpha) on the parent cavity; at
        ''' centre when given, else at the parent's centre. The new feature is returned in created.</summary>
        Public Sub DrawSlotFeature(ByVal parent As Object, ByVal compID As String, ByVal width As Double, ByVal depth As Double, ByVal dia As Double,
                                   ByVal alpha As Object, ByVal net As Object, ByVal cavityID As String, ByVal machiningID As Object,
                                   ByRef created As Feature, Optional ByVal unused As Object = Nothing, Optional ByVal centre As MathPoint = Nothing)
            Dim p As CavityData = ParentData(swApp, swModel, parent)
            Dim s = ChildStructure(p, "SLOT", compID, dia, depth, width, alpha, machiningID, net)
            If Not String.IsNullOrEmpty(cavityID) Then s.CavityID = cavityID
            Dim f As Face2 = Nothing
            Dim pt As MathPoint = ParentFacePoint(p, swApp, f)
            If centre IsNot Nothing Then pt = centre
            created = CutSlot(f, pt, width, depth, dia, New Utility().EvaluateCircleDia(alpha))
            If created Is Nothing Then Exit Sub
            RecordCavity(swApp, swModel, created, f, s, compID & "-SLOT", False)
            TieToParent(created, p)
        End Sub

        ''' <summary>A slot centred on its parent is tied to the parent's centre point (coincident).</summary>
        Private Sub TieToParent(ByVal slot As Feature, ByVal parent As CavityData)
            Dim ps As Sketch = Nothing, c As MathPoint = Nothing
            If parent Is Nothing OrElse Not parent.GetCavitySelectionSketch(ps) OrElse Not parent.CavityCenterModelCord(c) Then Exit Sub
            Dim sk As Sketch = slot.GetFirstSubFeature.GetSpecificFeature2
            Dim own As SketchPoint = sk.GetSketchPoints2(0), pp As SketchPoint = ps.GetSketchPoints2(0)
            Dim q As Object = c.MultiplyTransform(sk.ModelToSketchTransform).ArrayData
            If Math.Abs(q(0) - own.X) > Utility.Tolerance OrElse Math.Abs(q(1) - own.Y) > Utility.Tolerance Then Exit Sub
            sk.RelationManager.AddRelation(New Object() {own, pp}, swConstraintType_e.swConstraintType_COINCIDENT)
        End Sub

        ''' <summary>Cuts a straight slot into the face: ends of diameter dia whose centres lie width
        ''' apart, turned by alpha (degrees) from the sketch X axis, depth deep. The sketch holds the
        ''' slot centre first, then the outline.</summary>
        Private Function CutSlot(ByVal face As Face2, ByVal centre As MathPoint, ByVal width As Double, ByVal depth As Double,
                                 ByVal dia As Double, ByVal alpha As Double) As Feature
            If face Is Nothing OrElse centre Is Nothing OrElse dia <= 0 OrElse depth <= 0 Then Return Nothing
            swModel.ClearSelection2(True)
            CType(face, Entity).Select4(False, Nothing)
            swModel.InsertSketch2(True)
            Dim sk As Sketch = swModel.GetActiveSketch2
            If sk Is Nothing Then Return Nothing
            Dim q As Object = centre.MultiplyTransform(sk.ModelToSketchTransform).ArrayData
            Dim a As Double = alpha * Math.PI / 180, r As Double = dia / 2, l As Double = width / 2
            Dim ux As Double = Math.Cos(a), uy As Double = Math.Sin(a)
            Dim x1 As Double = q(0) - ux * l, y1 As Double = q(1) - uy * l, x2 As Double = q(0) + ux * l, y2 As Double = q(1) + uy * l
            swModel.CreatePoint2(q(0), q(1), 0)
            If l > 0 Then
                swModel.CreateLine2(x1 - uy * r, y1 + ux * r, 0, x2 - uy * r, y2 + ux * r, 0)
                swModel.CreateLine2(x1 + uy * r, y1 - ux * r, 0, x2 + uy * r, y2 - ux * r, 0)
            End If
            swModel.CreateArc2(x2, y2, 0, x2 + uy * r, y2 - ux * r, 0, x2 - uy * r, y2 + ux * r, 0, 1)
            swModel.CreateArc2(x1, y1, 0, x1 - uy * r, y1 + ux * r, 0, x1 + uy * r, y1 - ux * r, 0, 1)
            Dim cut As Feature = swModel.FeatureManager.FeatureCut4(True, False, False, swEndConditions_e.swEndCondBlind, 0, depth, 0,
                False, False, False, False, 0, 0, False, False, False, False, False, True, True, True, True, False, 0, 0, False, False)
            If cut Is Nothing Then Return Nothing
            CType(CObj(sk), Feature).Name = "SLOT-" & cut.Name
            Return cut
        End Function

        ''' <summary>An undercut (diameter, height, depth, offset, rotation) on the parent cavity.</summary>
        Public Sub DrawUndercutFeature(ByVal parent As Object, ByVal compID As String, ByVal dia As Double, ByVal height As Double, ByVal depth As Double,
                                       ByVal offset As Object, ByVal rotation As Object, ByVal net As Object, ByVal cavityID As String,
                                       ByVal machiningID As Object, ByVal flag As Boolean, ByRef created As Feature,
                                       Optional ByVal builtIn As Object = False, Optional ByVal rebuild As Boolean = True)
            Dim p As CavityData = ParentData(swApp, swModel, parent)
            Dim s = ChildStructure(p, "UC", compID, dia, depth, height, rotation, machiningID, net)
            If Not String.IsNullOrEmpty(cavityID) Then s.CavityID = cavityID
            s.OffsetDistance = Convert.ToString(offset, Globalization.CultureInfo.InvariantCulture)
            Try
                s.IsBuiltInUC = CBool(builtIn)
            Catch ex As Exception
            End Try
            Dim f As Face2 = Nothing
            Dim pt As MathPoint = ParentFacePoint(p, swApp, f)
            created = CreateRecordedCavity(swApp, swModel, f, pt, s, compID & "-UC", False)
            If rebuild AndAlso swModel IsNot Nothing Then swModel.EditRebuild3()
        End Sub

    End Class

End Namespace
