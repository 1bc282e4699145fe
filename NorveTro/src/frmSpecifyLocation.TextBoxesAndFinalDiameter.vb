' Handles the location form's text boxes and works out a diameter limit from port points. Wall
' thickness and X/Y edits are checked as they are typed and shown in red when invalid. Leaving the
' wall thickness box re-applies the selected placement option. Leaving X with a changed numeric
' value calls ChangeCavityLocation. GetFinalDiameter measures each port's points against a line
' along the cavity axis through a candidate centre, and returns the smallest non-zero result.
#Region "Imports"
Option Explicit On

Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTCreateSlot975
Imports VESTDatabaseAccess975
Imports VestLocalization
#End Region

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls"

#End Region

#Region "Control Events"

    Private Sub txtWallThickness_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWallThickness.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValue(txtWallThickness, e, False)
    End Sub

    ''' <summary>
    ''' Black only for a trimmed number above zero, so "0.5" is black while "0", "-1", blank or
    ''' "abc" are red.
    ''' </summary>
    Private Sub txtWallThickness_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.TextChanged
        If IsNumeric(Trim(txtWallThickness.Text)) Then
            If CDbl(Trim(txtWallThickness.Text)) > 0 Then
                txtWallThickness.ForeColor = Color.Black
            Else
                txtWallThickness.ForeColor = Color.Red
            End If
        Else
            txtWallThickness.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets the next keystrokes replace the old value.
    ''' </summary>
    Private Sub txtWallThickness_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Enter
        With txtWallThickness
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Unchecking and rechecking the selected option makes its CheckedChanged handling run again
    ''' after the thickness changes. If neither option is checked, nothing happens.
    ''' </summary>
    Private Sub txtWallThickness_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWallThickness.Leave
        If optWithTip.Checked = True Then
            optWithTip.Checked = False
            optWithTip.Checked = True
        ElseIf optWithSide.Checked = True Then
            optWithSide.Checked = False
            optWithSide.Checked = True
        End If
    End Sub

    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, True)
    End Sub

    ''' <summary>
    ''' Unlike wall thickness, the text is not trimmed and zero or negative values stay black. bFlag
    ''' marks that a coordinate changed since the last relocation.
    ''' </summary>
    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged
        If IsNumeric(txtXVal.Text) Then
            txtXVal.ForeColor = Color.Black
        Else
            txtXVal.ForeColor = Color.Red
        End If
        bFlag = True
    End Sub

    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter
        With txtXVal
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' bFlag is set by both X and Y edits, so leaving X also applies a pending Y change. When the
    ''' text is not numeric the flag stays set, and a later leave tries again.
    ''' </summary>
    Private Sub txtXVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Leave
        If bFlag = True Then
            If IsNumeric(txtXVal.Text) = True Then
                ChangeCavityLocation(False, False, True, False)
                bFlag = False
            End If
        End If
    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, True)
    End Sub

    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged
        If IsNumeric(txtYVal.Text) Then
            txtYVal.ForeColor = Color.Black
        Else
            txtYVal.ForeColor = Color.Red
        End If
        bFlag = True
    End Sub

    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter
        With txtYVal
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

#End Region

#Region "Common Changes For Assemblies & Parts"

    ''' <summary>
    ''' Writes the text box value into circle 0 when Circle1Dia and Circle12Dia are both blank. It
    ''' writes into circle 12 when Circle12Dia has a value. When only Circle1Dia is filled, nothing
    ''' changes.
    ''' </summary>
    Private Sub ChangeDrillDia(ByRef drillDia As String)

        If Trim(oCavityStruct.Circle1Dia) = "" And Trim(oCavityStruct.Circle12Dia) = "" Then
            oCavityStruct.SetCircleDia(0, txtDrillDiameter.Text)
        ElseIf Not Trim(oCavityStruct.Circle12Dia) = "" Then
            oCavityStruct.SetCircleDia(12, txtDrillDiameter.Text)
        End If
    End Sub

    'Get the final diameter

    Private Function GetFinalDiameter(ByVal oNewCenterPt As MathPoint, ByVal oprt1StrPt As MathPoint, ByVal oprt1EndPt As MathPoint, _
                                      ByVal oprt2StrPt As MathPoint, ByVal oprt2EndPt As MathPoint, ByVal isBP1 As Boolean, ByVal isBP2 As Boolean) As Double

        Dim dnewDiaPrt1Str As Double
        Dim dnewDiaPrt1End As Double
        Dim dnewDiaPrt2Str As Double
        Dim dnewDiaPrt2End As Double
        Dim osuggestedLocation As MathPoint, off As MathPoint

        ' Adding the cavity axis to the centre gives a second point, so the two points define a
        ' line along the axis through the candidate centre.
        osuggestedLocation = mdlUCS.CreatePoint(swMathUtil, oNewCenterPt.ArrayData(0) + oCavityAxis.ArrayData(0), oNewCenterPt.ArrayData(1) + oCavityAxis.ArrayData(1), oNewCenterPt.ArrayData(2) + oCavityAxis.ArrayData(2))

        ' A port keeps a non-zero value only when both its start and end points are given and its
        ' cavity is not flagged as a bottom port. In that case the value is the smaller of the two
        ' point measurements. In every other case the port's value is zeroed.
        If Not oprt1StrPt Is Nothing Then
            dnewDiaPrt1Str = EnumAndConst.GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, osuggestedLocation, oprt1StrPt, off, 0)
            If Not Cav1isBottomPort And Not oprt1EndPt Is Nothing Then
                dnewDiaPrt1End = EnumAndConst.GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, osuggestedLocation, oprt1EndPt, off, 0)
                If dnewDiaPrt1Str > dnewDiaPrt1End Then
                    dnewDiaPrt1Str = dnewDiaPrt1End
                End If
            Else
                dnewDiaPrt1Str = 0
            End If
        Else
            dnewDiaPrt1Str = 0
        End If

        If Not oprt2StrPt Is Nothing Then
            dnewDiaPrt2Str = EnumAndConst.GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, osuggestedLocation, oprt2StrPt, off, 0)
            If Not Cav2isBottomPort And Not oprt2EndPt Is Nothing Then
                dnewDiaPrt2End = EnumAndConst.GetMinimumDistanceOfPointFromLine(swMathUtil, oNewCenterPt, osuggestedLocation, oprt2EndPt, off, 0)
                If dnewDiaPrt2Str > dnewDiaPrt2End Then
                    dnewDiaPrt2Str = dnewDiaPrt2End
                End If
            Else
                dnewDiaPrt2Str = 0
            End If
        Else
            dnewDiaPrt2Str = 0
        End If

        ' Zero means "no value for this port", so the result is the smaller of two non-zero
        ' values, the only non-zero one, or 0. For example, port 1 at 3.2 and 2.8 and port 2
        ' absent gives 2.8.
        If dnewDiaPrt1Str <> 0 And dnewDiaPrt2Str <> 0 Then

            If dnewDiaPrt1Str > dnewDiaPrt2Str Then
                GetFinalDiameter = dnewDiaPrt2Str
            Else
                GetFinalDiameter = dnewDiaPrt1Str
            End If
        ElseIf dnewDiaPrt1Str = 0 Then
            GetFinalDiameter = dnewDiaPrt2Str
        Else
            GetFinalDiameter = dnewDiaPrt1Str
        End If


        osuggestedLocation = Nothing
        off = Nothing
    End Function

    ''' <summary>
    ''' Puts both scroll bars back to zero, in both Tag and Value.
    ''' </summary>
    Private Sub InitilizeScrolBars()
        scrX.Tag = 0
        scrY.Tag = 0
        scrX.Value = 0
        scrY.Value = 0
    End Sub

#End Region

End Class
