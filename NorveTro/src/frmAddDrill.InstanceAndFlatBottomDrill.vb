' Lets the user configure a drill on a cavity feature. This part covers creating the form once,
' showing it over the SolidWorks main window, the flat-bottom checkbox and the drill tool picker.
' Toggling the flat-bottom box fixes or restores the tip angle. It then recomputes the allowed
' depth range from form-level fields holding the drill diameter and the last and second-last
' circles' diameter, depth and angle. It writes that range to the labels and a "$STEP" reference
' to the machining fields. The tool picker can set the checkbox, which runs the same recompute.
Option Strict Off
Option Explicit On

Imports VestLocalization

Imports NorveTro.VESTCavityXSection975

Partial Public Class frmAddDrill
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Used as x * AngleConverter / 180 to turn degree angles into radians before Math.Tan.
    ''' </summary>
    Private Const AngleConverter As Double = 3.14159265358979

#Region "Sigleton Instance"
    ''' <summary>
    ''' Only the first call builds and returns the form. Any later call, while myInstance is still
    ''' set, returns Nothing, so callers must check the result before using it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmAddDrill
        If myInstance Is Nothing Then
            myInstance = New frmAddDrill(Value, oDocument, oCavityFeature, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
#End Region

    Public Sub ShowForm()

        ' The SolidWorks frame handle is wrapped as the owner window, so the modeless form stays
        ' tied to the SolidWorks window.
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd()))

    End Sub

    ''' <summary>
    ''' Goes through positions 1 to 7. For each one whose option button is not checked, a diameter
    ''' or depth field that still names secondCircleName is retargeted to lastCircleName. Fields
    ''' holding other text are left as they are.
    ''' </summary>
    Private Sub updateforMidStep(ByVal secondCircleName As String, ByVal lastCircleName As String)

        'MOST IMPORTANT NOTE: EVEN IF WE CHANGE THE PARAMETERS OF IST LAST CIRCLE BECAUSE THAT IS THE ONLY CIRCLE
        'WHEN THE DRILL TOOL IS SELECTED FROM BROWSER, BUT WHEN 2ND LAST CIRCLE IS CHANGES THE IST LAST CIRCLE IS 
        'AUTOMATICALLY BECOMING TO THE STEP FEATURE, NO NEED TO BINDER THE PARAMETER FOR IST CIRCLE.. 

        'IF DRILL TOOL IS SELECTED VIA PROPERTIES FORM THEN 2ND LAST AND LAST CIRCLE ARE BOTH STEP FEATURES..

        If optPosition1.Checked = False Then
            If txtMachineDia1.Text = secondCircleName Then
                txtMachineDia1.Text = lastCircleName


            End If

            If txtMachineDepth1.Text = secondCircleName Then
                txtMachineDepth1.Text = lastCircleName

            End If

        End If
        If optPosition2.Checked = False Then
            If txtMachineDia2.Text = secondCircleName Then
                txtMachineDia2.Text = lastCircleName

            End If
            If txtMachineDepth2.Text = secondCircleName Then
                txtMachineDepth2.Text = lastCircleName

            End If

        End If
        If optPosition3.Checked = False Then
            If txtMachineDia3.Text = secondCircleName Then
                txtMachineDia3.Text = lastCircleName

            End If
            If txtMachineDepth3.Text = secondCircleName Then
                txtMachineDepth3.Text = lastCircleName

            End If
        End If
        If optPosition4.Checked = False Then
            If txtMachineDia4.Text = secondCircleName Then
                txtMachineDia4.Text = lastCircleName

            End If
            If txtMachineDepth4.Text = secondCircleName Then
                txtMachineDepth4.Text = lastCircleName

            End If
        End If
        If optPosition5.Checked = False Then
            If txtMachineDia5.Text = secondCircleName Then
                txtMachineDia5.Text = lastCircleName

            End If
            If txtMachineDepth5.Text = secondCircleName Then
                txtMachineDepth5.Text = lastCircleName

            End If
        End If
        If optPosition6.Checked = False Then
            If txtMachineDia6.Text = secondCircleName Then
                txtMachineDia6.Text = lastCircleName

            End If
            If txtMachineDepth6.Text = secondCircleName Then
                txtMachineDepth6.Text = lastCircleName

            End If
        End If
        If optPosition7.Checked = False Then
            If txtMachineDia7.Text = secondCircleName Then
                txtMachineDia7.Text = lastCircleName

            End If
            If txtMachineDepth7.Text = secondCircleName Then
                txtMachineDepth7.Text = lastCircleName

            End If
        End If

    End Sub

    ''' <summary>
    ''' Flat bottom forces a 90-degree tip. Unchecking restores the angle kept in TextAngle.Tag, and
    ''' then the min/max drill depth and step reference are recomputed either way.
    ''' </summary>
    Private Sub CheckFlatBottomDrill_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckFlatBottomDrill.CheckStateChanged
        If CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked Then
            TextMSOperation.Text = "F.B.DRILL"
            TextAngle.Text = "90"
            TextAngle.Enabled = False
            TextAngle.BackColor = System.Drawing.SystemColors.Control
            drillAngle = 90
        Else
            TextAngle.Text = CStr(TextAngle.Tag)
            TextAngle.Enabled = True
            TextAngle.BackColor = System.Drawing.SystemColors.Window
            TextMSOperation.Text = "DRILL"
            ' An empty angle box falls back to the Tag value, so drillAngle is still set.
            If TextAngle.Text <> "" Then
                drillAngle = CDbl(TextAngle.Text)

            Else
                drillAngle = CDbl(TextAngle.Tag)

            End If

        End If

        ' A zero drill diameter skips the computation and resets everything in the Else branch
        ' below.
        If drillDia <> 0 Then

            ' A non-zero second-last circle means there are at least two steps. The drill either
            ' falls between the last two diameters or fits inside the last one.
            If secondlastCircleDia <> 0 Then
                If drillDia > lastCircleDia Then

                    If secondlastCircleAngle <> 90 Then
                        ' The drill must go deeper than the second-last cone reaches its own
                        ' diameter. Example: depth 10, dia 8, angle 45, drill 6 gives 10 +
                        ' 2/(2*tan45) = 11.
                        MinDrillDepth = secondlastCircleDepth + (secondlastCircleDia - drillDia) / (2 * System.Math.Tan(secondlastCircleAngle * AngleConverter / 180))

                        If CheckFlatBottomDrill.CheckState = 1 Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            ' A pointed drill wider than the last circle must stop before its cone
                            ' meets that circle. Example: depth 20, dia 4, drillAngle 45, drill 6
                            ' gives 20 - 2/2 = 19. Flat bottom keeps the full lastCircleDepth.
                            MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * System.Math.Tan(drillAngle * AngleConverter / 180))
                        End If

                    Else
                        MinDrillDepth = secondlastCircleDepth

                        If CheckFlatBottomDrill.CheckState = 1 Then
                            MaxDrillDepth = lastCircleDepth
                        Else
                            MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * System.Math.Tan(drillAngle * AngleConverter / 180))
                        End If
                    End If
                    ' The drill becomes the step after the second-last circle.
                    drillCircle = secondlastCircle + 1
                Else

                    If lastCircleAngle <> 90 Then
                        ' The drill fits inside the last circle, so the minimum is where that
                        ' circle's cone narrows to the drill diameter. Example: depth 5, dia 10,
                        ' angle 45, drill 6 gives 7. MaxDrillDepth is set to 0.
                        MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * System.Math.Tan(lastCircleAngle * AngleConverter / 180))
                        MaxDrillDepth = 0
                    Else
                        MinDrillDepth = lastCircleDepth
                        MaxDrillDepth = 0
                    End If

                    ' For this cavity kind, offsetDepth is subtracted from the minimum and fT is
                    ' cleared.
                    If IsSunCav = True Then
                        MinDrillDepth = MinDrillDepth - offsetDepth
                        fT = False

                    End If

                    drillCircle = lastCircle


                End If
            Else
                ' There is no second-last circle but a last circle exists. Only a drill no wider
                ' than it gets a new minimum, and the step is set to 12.
                If lastCircle <> 0 Then

                    If drillDia > lastCircleDia Then

                    Else
                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * System.Math.Tan(lastCircleAngle * AngleConverter / 180))
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0
                        End If
                    End If

                    drillCircle = 12
                Else
                    ' No circles are recorded. A wider drill gets minimum 0 and a maximum limited
                    ' by its own cone, and it becomes step 0.
                    If drillDia > lastCircleDia Then
                        MinDrillDepth = 0
                        'CHANGED MOST IMPORTANT FOR FIRST CIRCLE ONLY
                        MaxDrillDepth = lastCircleDepth - (drillDia - lastCircleDia) / (2 * System.Math.Tan(drillAngle * AngleConverter / 180))
                        drillCircle = 0
                    Else

                        If lastCircleAngle <> 90 Then
                            MinDrillDepth = lastCircleDepth + (lastCircleDia - drillDia) / (2 * System.Math.Tan(lastCircleAngle * AngleConverter / 180))
                            MaxDrillDepth = 0
                        Else
                            MinDrillDepth = lastCircleDepth
                            MaxDrillDepth = 0
                        End If

                        drillCircle = 12

                    End If

                End If
            End If

            ' Diameter and depth both point to the same step, e.g. "$STEP12".
            TextMSDia.Text = "$STEP" & drillCircle
            TextMSDepth.Text = "$STEP" & drillCircle
            ' Depths are shown rounded to three decimals.
            lblGr8Val.Text = System.Math.Round(MinDrillDepth, 3)
            lblLessValue.Text = System.Math.Round(MaxDrillDepth, 3)

        Else

            lblGr8Val.Text = "0.000"
            lblLessValue.Text = "0.000"
            ' Step 13 marks the case with no drill diameter, and the step references are cleared.
            drillCircle = 13
            TextMSDia.Text = ""
            TextMSDepth.Text = ""
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the tool picker, seeded with the current flat-bottom state and MaxDrillDia as the
    ''' diameter limit. ToolDia stays 0 when MaxDrillDia is 0.
    ''' </summary>
    Private Sub cmdDrillTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDrillTool.Click

        frmTool.SetResourceManager(resManager)
        Dim myDrillTool As frmTool = New frmTool(swApp, LengthUnit, 2)

        If CheckFlatBottomDrill.CheckState = 0 Then
            myDrillTool.optFlatBottom.Checked = False
        Else
            myDrillTool.optFlatBottom.Checked = True
        End If
        Dim ToolDia As Double
        Dim drillFeatureName As String
        If MaxDrillDia <> 0 Then
            ToolDia = MaxDrillDia
        End If
        drillFeatureName = TextDia.Text

        myDrillTool.showToolDialog(0, ToolDia, drillFeatureName)

        ' A non-blank name after the dialog is written back to TextDia. The checkbox is then
        ' synced to the picker's flat-bottom choice, which fires the recompute handler when the
        ' state changes.
        If Trim(drillFeatureName) <> "" Then
            TextDia.Text = drillFeatureName
            If myDrillTool.IsFlatBottomDrillSelected = True Then
                CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                CheckFlatBottomDrill.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If
        myDrillTool = Nothing
    End Sub
End Class
