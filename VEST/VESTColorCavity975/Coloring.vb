Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTColorCavity975

    ''' <summary>
    ''' Colours cavities by their nets: a cavity's feature gets the appearance of its first
    ''' port's net colour (VESTNetColor975), or a plain grey when it has no net; suppressed
    ''' footprint members can be shown as circles on their face.
    ''' </summary>
    Public Class Coloring

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mUnit As swLengthUnit_e
        Public Const NoNetColor As Integer = &HA0A0A0

        Public Sub New(ByVal app As Object, ByVal doc As Object, Optional ByVal unit As swLengthUnit_e = swLengthUnit_e.swMM)
            swApp = app : swModel = doc : mUnit = unit
        End Sub

        ''' <summary>Material values (r, g, b in 0..1, ambient, diffuse, specular, shininess,
        ''' transparency, emission) for an RGB colour.</summary>
        Public Shared Function MaterialValues(ByVal rgbColor As Integer) As Double()
            Return {(rgbColor And &HFF) / 255.0, ((rgbColor >> 8) And &HFF) / 255.0, ((rgbColor >> 16) And &HFF) / 255.0, 1, 1, 0.5, 0.4, 0, 0}
        End Function

        ''' <summary>Colours the cavity (feature or CavityData) by the net of port 1, or by the
        ''' given net name; True when a colour was applied.</summary>
        Public Function ColorCavityWithCavityObject(ByVal cavity As Object, Optional ByVal netName As String = "", Optional ByVal a As Object = Nothing,
                                                    Optional ByVal b As Object = Nothing, Optional ByVal rebuild As Boolean = True) As Boolean
            Dim c As CavityData = TryCast(cavity, CavityData)
            If c Is Nothing Then c = New CavityData(swApp, cavity, swModel, mUnit)
            If Not c.PrepareCavityForRead OrElse c.swFeature Is Nothing Then Return False
            Dim net As String = If(String.IsNullOrEmpty(netName), c.GetPortNetName(1), netName).Trim
            Dim color As Integer = NoNetColor
            If net <> "" Then Call New VESTNetColor975.CNetColor().GetNetColor(net, color, swApp, swModel)
            If color < 0 Then color = NoNetColor
            Try
                c.swFeature.SetMaterialPropertyValues2(MaterialValues(color), swInConfigurationOpts_e.swAllConfiguration, Nothing)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The port of the cavity whose opening the face lies in: the port whose depth
        ''' range (depth ± diameter/2 below the face) holds the face's centre; 0 when none.</summary>
        Public Function GetPortIndexFromFace(ByVal face As Face2, ByVal cavity As CavityData) As Integer
            If face Is Nothing OrElse cavity Is Nothing OrElse Not cavity.PrepareCavityForRead Then Return 0
            Dim p As MathPoint = Nothing, ax As MathVector = Nothing
            If Not cavity.CavityCenterModelCord(p) OrElse Not cavity.CavityAxis(ax) Then Return 0
            Dim box As Object = face.GetBox
            Dim m As Double() = {(box(0) + box(3)) / 2, (box(1) + box(4)) / 2, (box(2) + box(5)) / 2}
            Dim c As Double() = Vec(p), n As Double() = Vec(ax)
            Dim depth As Double = (m(0) - c(0)) * n(0) + (m(1) - c(1)) * n(1) + (m(2) - c(2)) * n(2)
            Dim u As New Utility, k As Double = Utility.UnitFactor(mUnit)
            For i As Short = 1 To cavity.NumberOfPorts
                Dim pd As Double = u.EvaluateCircleDia(cavity.GetPortDepth(i)) * k, r As Double = u.EvaluateCircleDia(cavity.GetPortDiameter(i)) * k / 2
                If r > 0 AndAlso depth >= pd - r - Utility.Tolerance AndAlso depth <= pd + r + Utility.Tolerance Then Return i
            Next
            Return 0
        End Function

        ''' <summary>Draws a circle of each suppressed member of the footprint (row 0 diameter) in
        ''' a sketch "SUPPRESSEDFP-" + footprint on the member's face.</summary>
        Public Sub DisplaySupressesFPCavAsCircleV2(ByVal footprintID As String, Optional ByVal show As Boolean = True, Optional ByVal rebuild As Boolean = True)
            Dim lv As New LayoutVariables(swApp, swModel)
            Dim u As New Utility, k As Double = Utility.UnitFactor(mUnit)
            For Each c As CavityData In lv.GetFPDataCollWithGUID(swApp, swModel, footprintID)
                If c.IsActiveCavity OrElse Not show Then Continue For
                Dim f As Face2 = Nothing, p As MathPoint = Nothing
                If Not c.GetCavityFace2(f) OrElse Not c.CavityCenterModelCord(p) Then Continue For
                swModel.ClearSelection2(True)
                CType(f, Entity).Select4(False, Nothing)
                swModel.InsertSketch2(True)
                Dim sk As Sketch = swModel.GetActiveSketch2
                If sk Is Nothing Then Continue For
                Dim q As Double() = Vec(p.MultiplyTransform(sk.ModelToSketchTransform))
                Dim r As Double = u.EvaluateCircleDia(c.Circle0Dia) * k / 2
                swModel.CreateArc2(q(0), q(1), 0, q(0) + r, q(1), 0, q(0) - r, q(1), 0, 1)
                swModel.CreateArc2(q(0), q(1), 0, q(0) - r, q(1), 0, q(0) + r, q(1), 0, 1)
                swModel.InsertSketch2(True)
                Try
                    CType(CObj(sk), Feature).Name = "SUPPRESSEDFP-" & footprintID
                Catch ex As Exception
                End Try
            Next
            If rebuild Then swModel.GraphicsRedraw2()
        End Sub

    End Class

End Namespace

Namespace SyteNo

    ''' <summary>The same colouring under the other library name the engine uses.</summary>
    Public Class Coloring
        Inherits VESTColorCavity975.Coloring

        Public Sub New(ByVal app As Object, ByVal doc As Object, Optional ByVal unit As SolidWorks.Interop.swconst.swLengthUnit_e = SolidWorks.Interop.swconst.swLengthUnit_e.swMM)
            MyBase.New(app, doc, unit)
        End Sub
    End Class

End Namespace
