' Computes cavity depths and handles the connection options of the location form. The two depth
' functions read circle diameters, depths and angles from a cavity description. They add the depth
' of the last filled circle, the depth at index 0 and, for a sloped step, the length of the taper
' down to the diameter at index 12. The port combo boxes and the CC and QD options call
' UpdateForConnectingCavity and UpdateManipulatorPosition, and they share the IsFirstTime flag.
' Through that flag, a QD pass runs the one-off connecting-cavity update only after a port change
' or a CC selection. The QD handler places the new cavity beside connecting cavity 1 and writes
' its local X and Y into the text boxes, and the side and tip options choose which wall-thickness
' update runs.
Option Strict Off
Option Explicit On
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityGraphics975.CavityGraphics

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

#Region "PRIVATE DATA"
#End Region

#Region "MULTIPURPOSE VARIABLES"
#End Region

#Region "private Methods"

    ''' <summary>
    ''' Returns 0 when index 12 has no diameter. Otherwise it scans down from index 11 to the last
    ''' filled diameter i and adds depth(i), plus depth(0) when i is not 0, plus the taper (dia(i) -
    ''' dia(12)) / (2 tan(angle(i))). For example, dia(i) 10, dia(12) 6 and angle 45 give 4 / 2 = 2
    ''' added to the depths.
    ''' </summary>
    Private Function GetMinimumCavityDepth(ByVal oCavData As CCavityStructure) As Double
        Dim i As Short
        Dim dPDepth As Double
        If oCavData.GetCircleDia(12) = "" Then
            Return 0
        End If
        i = 11
        ' Stops at the highest index below 12 whose diameter string is not empty.
        ' evaluateCircleDia parses the strings that are kept.
        Do While oCavData.GetCircleDia(i) = ""
            i = i - 1
        Loop
        ' When i is 0, depth(i) already is depth(0), so it is added only once.
        If i <> 0 Then
            ' An angle of about 90 degrees is a square step with no taper, and this branch keeps
            ' Math.Tan away from its pole at 90 degrees.
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(i)) - 90) Then
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
            Else
                ' The angle is in degrees and becomes radians through the factor pi / 180 before
                ' Math.Tan.
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + evaluateCircleDia(oCavData.GetCircleDepth(0)) + (evaluateCircleDia(oCavData.GetCircleDia(i)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(i)) * 3.14159265358979 / 180))
            End If
        Else
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(i)) - 90) Then
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i))
            Else
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + (evaluateCircleDia(oCavData.GetCircleDia(i)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(i)) * 3.14159265358979 / 180))
            End If
        End If
    End Function

    ''' <summary>
    ''' Performs the same computation as the CCavityStructure overload, but reads from a CavityData
    ''' source, so any change to one needs the same change in the other.
    ''' </summary>
    Private Function GetMinimumCavityDepth(ByVal oCavData As CavityData) As Double
        Dim i As Short
        Dim dPDepth As Double
        If oCavData.GetCircleDia(12) = "" Then
            Return 0
        End If
        i = 11
        Do While oCavData.GetCircleDia(i) = ""
            i = i - 1
        Loop
        If i <> 0 Then
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(i)) - 90) Then
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + evaluateCircleDia(oCavData.GetCircleDepth(0))
            Else
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + evaluateCircleDia(oCavData.GetCircleDepth(0)) + (evaluateCircleDia(oCavData.GetCircleDia(i)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(i)) * 3.14159265358979 / 180))
            End If
        Else
            If IsTendsToZero(evaluateCircleDia(oCavData.GetCircleAngle(i)) - 90) Then
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i))
            Else
                GetMinimumCavityDepth = evaluateCircleDia(oCavData.GetCircleDepth(i)) + (evaluateCircleDia(oCavData.GetCircleDia(i)) - evaluateCircleDia(oCavData.GetCircleDia(12))) / (2 * Math.Tan(evaluateCircleDia(oCavData.GetCircleAngle(i)) * 3.14159265358979 / 180))
            End If
        End If
    End Function

    Private Sub SetPublicData()
        ' The default net name comes from port 0 of the new cavity structure. Cav1NetName then
        ' takes precedence over Cav2NetName when set.
        NewCavityNetname = GetNetNameBPort(oCavityStruct, 0)
        If Cav1NetName <> "" Then
            NewCavityNetname = Cav1NetName
        ElseIf Cav2NetName <> "" Then
            NewCavityNetname = Cav2NetName
        End If
        ' When no net name was found, the Cavity1 and Cavity2 fields keep their earlier values.
        If NewCavityNetname <> "" Then
            If bCav1Con = True Then
                Cavity1NetName = NewCavityNetname
                ' The port number is the whole-number part of the combo text, so "3" gives 3.
                Cavity1PortNum = Int(ComboConnectingCavity1Port.Text)
            End If
            If bCav2Con = True Then
                Cavity2NetName = NewCavityNetname
                Cavity2PortNum = Int(ComboConnectingCavity2Port.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting IsFirstTime makes the next QD selection rerun UpdateForConnectingCavity(True, False)
    ''' for the new port. The QD, side and tip options are cleared, so a placement must be chosen
    ''' again.
    ''' </summary>
    Private Sub ComboConnectingCavity1Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity1Port.SelectedIndexChanged
        IsFirstTime = True
        UpdateForConnectingCavity(False, True)
        optQD.Checked = False
        Call UpdateManipulatorPosition(False)
        optWithSide.Checked = False
        optWithTip.Checked = False
    End Sub

    ''' <summary>
    ''' Unlike the cavity 1 handler, this clears UpdateForCavity1 and leaves IsFirstTime and the
    ''' side and tip options as they are.
    ''' </summary>
    Private Sub ComboConnectingCavity2Port_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboConnectingCavity2Port.SelectedIndexChanged
        UpdateForCavity1 = False
        UpdateForConnectingCavity(False, True)
        Call UpdateManipulatorPosition(False)
        optQD.Checked = False
    End Sub

    ''' <summary>
    ''' Clears the face-selection and wall-thickness check boxes. No value is assigned, so callers
    ''' get Nothing.
    ''' </summary>
    Private Function UncheckControl() As Object
        chkSlectface.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkWallThciknessCavity1.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Function

    ''' <summary>
    ''' Clears both result flags, so neither OK nor Cancel counts as chosen until one is clicked
    ''' again.
    ''' </summary>
    Private Sub frmSpecifyLocation_Activated()
        IsOK = False
        isCancel = False
    End Sub
    Private Sub optCC_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCC.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optCC)
        ' eventSender is typed Object, so reading Checked relies on late binding under Option
        ' Strict Off.
        If eventSender.Checked Then
            ' Nothing happens until at least one connecting port has been chosen.
            If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
                IsFirstTime = True
                isCCClicked = True
                ' The flip box is enabled only by the QD option, so it is reset and locked while
                ' CC is selected.
                chkQdFlip.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkQdFlip.Enabled = False
                If cmdOK.Enabled Then cmdOK.Focus()
                UpdateForConnectingCavity(True, True)
                Call UpdateManipulatorPosition(False)
            End If
        End If
    End Sub
    Private Sub optQD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optQD.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optQD)
        Dim Cpt1 As SolidWorks.Interop.sldworks.MathPoint
        Dim oIntersectionPt As SolidWorks.Interop.sldworks.MathPoint
        Dim oIntersectionPt1 As SolidWorks.Interop.sldworks.MathPoint
        Dim oIntersectionPt2 As SolidWorks.Interop.sldworks.MathPoint
        Dim ConnectingCavity1Axis As SolidWorks.Interop.sldworks.MathVector
        Dim dLambda As Double
        Dim dMu As Double
        If eventSender.Checked Then
            If ComboConnectingCavity1Port.Text <> "" Or ComboConnectingCavity2Port.Text <> "" Then
                isCCClicked = False
                If cmdOK.Enabled Then cmdOK.Focus()
                chkQdFlip.Enabled = True
                If optQD.Checked Then

                    ' The (True, False) update runs only on the first QD pass after a port change
                    ' or CC selection set IsFirstTime. Later passes only switch the offset side.
                    If (IsFirstTime) Then
                        UpdateForConnectingCavity(True, False)
                        IsFirstTime = False
                    End If
                    If Not ConnectingCavity1 Is Nothing Then
                        ' The cross product is perpendicular to both the new cavity axis and the
                        ' axis of connecting cavity 1. It is normalised so that the port-radius
                        ' offset below is measured in model units.
                        ConnectingCavity1Axis = oCavityAxis.Cross(oCav1Axis).Normalise
                        ' Cpt1 and ConnectingCavity1Point end segments that start at each cavity
                        ' centre and run the full depth along that cavity's axis.
                        ' GetIntersectionPoints works on these two segments.
                        Cpt1 = mdlUCS.CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                        Dim ConnectingCavity1Point As SolidWorks.Interop.sldworks.MathPoint
                        ConnectingCavity1Point = mdlUCS.CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))

                        GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, Cpt1, oCav1CPt, ConnectingCavity1Point, oIntersectionPt1, oIntersectionPt2, dLambda, dMu)
                        ' The second intersection result is moved onto the insertion face before
                        ' the side offset is applied.
                        oIntersectionPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oIntersectionPt2.ArrayData(0), oIntersectionPt2.ArrayData(1), oIntersectionPt2.ArrayData(2))
                        If Not (FlipDirect) Then
                            ' Each QD pass alternates on FlipDirect. One pass offsets from the
                            ' nearest face point along +ConnectingCavity1Axis, and the next offsets
                            ' from it along -ConnectingCavity1Axis. The offset is the
                            ' port radius minus 0.0001, so the new cavity stays just inside the
                            ' connecting cavity. A port diameter of 0.01 gives 0.0049.
                            oIntersectionPt = mdlUCS.CreatePoint(swMathUtil, oIntersectionPt.ArrayData(0) + ConnectingCavity1Axis.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), oIntersectionPt.ArrayData(1) + ConnectingCavity1Axis.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), oIntersectionPt.ArrayData(2) + ConnectingCavity1Axis.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                            FlipDirect = True
                        Else
                            oIntersectionPt = mdlUCS.CreatePoint(swMathUtil, oIntersectionPt.ArrayData(0) - ConnectingCavity1Axis.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), oIntersectionPt.ArrayData(1) - ConnectingCavity1Axis.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), oIntersectionPt.ArrayData(2) - ConnectingCavity1Axis.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                            FlipDirect = False
                        End If
                        ' Applies the inverse of the coordinate system's transform to give local
                        ' coordinates. X and Y are then shown in display units, rounded to
                        ' nDecimalLocation places.
                        oIntersectionPt = oIntersectionPt.MultiplyTransform(oCoordinateSystem.GetTransformation().Inverse())
                        txtXVal.Text = Math.Round((oIntersectionPt.ArrayData(0) / UnitConverter), nDecimalLocation)
                        txtYVal.Text = Math.Round((oIntersectionPt.ArrayData(1) / UnitConverter), nDecimalLocation)
                        ConnectingCavity1Axis = Nothing
                        oIntersectionPt = Nothing
                        oIntersectionPt1 = Nothing
                        oIntersectionPt2 = Nothing
                    End If
                End If
                ' Runs on every QD selection with a port chosen, even when ConnectingCavity1 is
                ' Nothing and no new X and Y were written.
                Call ChangeCavityLocation(False, False, False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Side placement lets the user flip the side, so the flip box is reset and enabled. The
    ''' wall-thickness update runs only when WallThickCavity is set.
    ''' </summary>
    Private Sub optWithSide_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithSide.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optWithSide)
        If eventSender.Checked Then
            If optWithSide.Checked Then
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                ChkFlipSide.Enabled = True
                If cmdOK.Enabled Then cmdOK.Focus()

                If Not WallThickCavity Is Nothing Then
                    UpdateForWallThickness()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tip placement disables side flipping and uses the tip variant of the wall-thickness update,
    ''' again only when WallThickCavity is set.
    ''' </summary>
    Private Sub optWithTip_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithTip.CheckedChanged
        CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(optWithTip)
        If eventSender.Checked Then
            If optWithTip.Checked Then
                ChkFlipSide.Enabled = False
                ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked
                If cmdOK.Enabled Then cmdOK.Focus()

                If Not WallThickCavity Is Nothing Then
                    UpdateForWallThicknessForTip()
                End If
            End If
        End If
    End Sub

#End Region

End Class
