''' <summary>
''' Manage add/modify cavity command.
''' </summary>
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports VestLocalization
Imports VPDCrossSection
Imports SolidWorksTools.FileDirectory
Imports SW_FILE_SYSTEM
Imports SysaVo
Imports VESTUtilityv4975
Imports VESTManifold975
Imports VESTCreateSlot975
Imports VESTMDToolsSettings975
Imports VESTColorCavity975
Imports VESTNetColor975
Imports VESTAddtoAssy975

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the form modally, owned by the SolidWorks main frame window through its handle, so the
    ''' call blocks until the dialog closes; unlike DisplayForm it neither checks nor sets
    ''' myInstance.
    ''' </summary>
    Public Sub ShowForm()

        'Displays the form
        If Not isInitialised Then
            ' An uninitialised form is silently not shown, and the caller gets no signal of it.
            Return
        End If

        'Show Activate
        Me.ShowDialog(New SolidWorksWindow(swApp.Frame().GetHWnd()))

    End Sub

    ''' <summary>
    ''' Shows the form modelessly over the SolidWorks main window. It returns without showing
    ''' anything when another edit dialog is open or the form was never initialised.
    ''' </summary>
    Public Sub DisplayForm()

        ' The resource manager is set on every call, before the guards below, so it runs even when
        ' the form ends up not shown.
        SetResourceManager(resManager)

        'Displays the form
        If myInstance Is Nothing Then myInstance = Me
        ' The first form to call this while myInstance is Nothing claims it; any other form that
        ' calls later finds a different instance stored and returns here.
        If myInstance IsNot Me OrElse Not isInitialised Then
            Return
        End If

        'Show Activate
        Me.Show(New SolidWorksWindow(swApp.Frame().GetHWnd()))

    End Sub

    ''' <summary>
    ''' Gives the axial length over which the diameter changes from the upper step to the lower one
    ''' along the upper step's cone angle, in degrees. For example, diameters 10 and 6 at 45 degrees
    ''' give dx 2 and tan 1, so 2; at 60 degrees the result is 2 / 1.732, about 1.155. A lower step
    ''' wider than the upper gives a negative result.
    ''' </summary>
    Friend Function GetConecompensation(UpperStep As Integer, LowerStep As Integer) As Double

        Dim UStepDia As Double, UStepDepth As Double, UStepAngle As Double
        Dim LStepDia As Double, LStepDepth As Double, LStepAngle As Double
        ' The locals start at 0, and PopulateStepValue leaves them unchanged for an index outside
        ' 0 to 12. So an out-of-range upper step gives angle 0 and a result of 0, while an
        ' out-of-range lower step gives dx = UStepDia / 2.
        PopulateStepValue(UpperStep, UStepDia, UStepDepth, UStepAngle)
        PopulateStepValue(LowerStep, LStepDia, LStepDepth, LStepAngle)
        ' Rounding to five decimals makes near values such as 89.999999 count as exactly 90, so
        ' the check is not defeated by floating-point noise.
        If Math.Round(UStepAngle, 5) = 90 Then
            Return 0
        ElseIf Math.Round(UStepAngle, 5) = 0 Then
            ' A zero angle would make tan 0 and the division below infinite, so the result is
            ' forced to 0 instead.
            Return 0
        End If
        Dim dx As Double = (UStepDia - LStepDia) / 2
        ' The angle is converted from degrees to radians because Math.Tan works in radians.
        Dim tanAngle As Double = Math.Tan((UStepAngle * Math.PI) / 180)
        Return dx / tanAngle

    End Function

    ''' <summary>
    ''' Fills the three ByRef outputs from the cavity's numbered Circle fields, passing each value
    ''' through oUtility.EvaluateCircleDia. Index 0 reads the Circle0 fields, index 12 reads the
    ''' Circle12 fields, and so on.
    ''' </summary>
    Private Sub PopulateStepValue(ByVal stepIndex As Integer, ByRef stepDia As Double, ByRef stepDepth As Double, ByRef stepAngle As Double)
        ' Only indexes 0 to 12 are handled. Any other index matches no case, so the outputs keep
        ' whatever the caller passed in.
        Select Case stepIndex
            Case 0
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle0Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle0Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle0Angle)
            Case 1
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle1Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle1Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle1Angle)
            Case 2
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle2Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle2Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle2Angle)
            Case 3
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle3Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle3Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle3Angle)
            Case 4
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle4Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle4Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle4Angle)
            Case 5
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle5Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle5Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle5Angle)
            Case 6
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle6Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle6Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle6Angle)
            Case 7
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle7Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle7Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle7Angle)
            Case 8
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle8Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle8Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle8Angle)
            Case 9
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle9Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle9Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle9Angle)
            Case 10
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle10Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle10Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle10Angle)
            Case 11
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle11Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle11Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle11Angle)
            Case 12
                stepDia = oUtility.EvaluateCircleDia(cavity.Circle12Dia)
                stepDepth = oUtility.EvaluateCircleDia(cavity.Circle12Depth)
                stepAngle = oUtility.EvaluateCircleDia(cavity.Circle12Angle)
        End Select
    End Sub


End Class
