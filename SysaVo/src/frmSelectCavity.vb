' Runs a single modeless dialog over a SolidWorks part, used to pick a cavity or, for the
' footprint rotation command, to enter a rotation angle. A caller gets the form from GetInstance,
' sets the command with SelectCavity and calls ShowForm, then reads the public IsOK, IsCancel and
' IsLoaded flags. The constructor and Load handler save the application's selection filters and
' the transparency toggle, and FormClosed puts them back. SetResourceManager must be called before
' SelectCavity or Load runs, because both read the shared resManager.
Option Strict Off
Option Explicit On 

Imports VESTReadCavityData975.Extensions.classes
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization

Friend Class frmSelectCavity
    ''' <summary>
    ''' Set only when both the application and the document are given and the document is a part;
    ''' ShowForm and Load do nothing while it is False.
    ''' </summary>
    Private isInitialised As Boolean = False

    ''' <summary>
    ''' Read by the caller: when set, OK validates the angle in TxtRotationAngle.
    ''' </summary>
    Public IsRotateFPCommand As Boolean = False
    Public IsCancel As Boolean = False
    Public IsLoaded As Boolean = False
    Public IsOK As Boolean = False

    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private swSelMgr As SelectionMgr

    Private oCavdata As CavityData

    Private oSelectedCavity As Feature
    Private LengthUnit As swLengthUnit_e
    Private bEnableSelectionThruTransparency As Boolean
    Private strSelectedCommand As String

    ''' <summary>
    ''' Holds the one open form, and FormClosed clears it so GetInstance can build another.
    ''' </summary>
    Private Shared myInstance As frmSelectCavity
    ''' <summary>
    ''' FormClosed sets this to Nothing, so SetResourceManager must be called again before the next
    ''' instance is used.
    ''' </summary>
    Private Shared resManager As ResManager

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        Me.InitializeComponent()

        Dim ctl As Collection
        Dim oResWriter As ResWriter = New ResWriter()
        ctl = New Collection()
        ctl.Add(Me.ToolTip1)
        oResWriter.SaveToResourceFile(Me.Controls, Me.Text, ctl)
        oResWriter = Nothing

        If Not (value Is Nothing) And Not (oDocument Is Nothing) Then
            If (oDocument.GetType = swDocumentTypes_e.swDocPART) Then
                oApp = value
                Model = oDocument
                swSelMgr = Model.SelectionManager
                ' The filters are captured here so that FormClosed can restore them however the
                ' form is closed.
                vCurrentSelectionFilter = oApp.GetSelectionFilters
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter
                LengthUnit = nLengthUnit
                isInitialised = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing, not the open form, while an instance exists, so the caller must check the
    ''' result.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmSelectCavity

        If myInstance Is Nothing Then
            myInstance = New frmSelectCavity(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub ShowForm()
        If isInitialised = False Then Exit Sub

        Me.Show(New SolidWorksWindow(CLng(oApp.Frame().GetHWnd)))
        SetDialogPosition(Me, oApp, False, False)
    End Sub

    Public Sub SelectCavity(ByRef strCommandName As String)
        strSelectedCommand = strCommandName
        ' For any command other than the rotate command, the title becomes the localized prefix, a
        ' colon and the command name, e.g. "Shell" gives prefix & ":Shell".
        If strSelectedCommand <> resManager.GetString("Rotate_Footprint") Then
            Me.Text = resManager.GetString("SelectCavity") & ":" & strSelectedCommand
        Else
            Me.Text = strSelectedCommand
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        IsCancel = True
        ' Only turns off filter application; the form stays open until closed, and IsCancel is
        ' what the caller sees.
        oApp.SetApplySelectionFilter(False)

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Without the rotate flag, OK just turns off the selection filter and leaves IsOK
        ' unchanged.
        If IsRotateFPCommand Then

            If TxtRotationAngle.Text = "" Then
                MsgBox(resManager.GetString("RotationAngleCannotBeNull"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            If Not IsNumeric(TxtRotationAngle.Text) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            ' The accepted range is -360 to 360 inclusive: "360" passes, while "360.5" and "-361"
            ' are rejected.
            If CDbl(TxtRotationAngle.Text) > 360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeGreaterThan360Degrees"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            If CDbl(TxtRotationAngle.Text) < -360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeLessThan360Degrees"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If

            ' The caller reads the angle from strRotationAngle; IsCancel is set as well as IsOK.
            strRotationAngle = TxtRotationAngle.Text
            IsOK = True
            IsCancel = True
        End If
        oApp.SetApplySelectionFilter(False)

    End Sub

    Private Sub frmSelectCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If isInitialised = False Then Exit Sub

        ' Saved so FormClosed can restore the user's setting afterwards.
        bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectPartLevelEntitiesThroughTransparent)
        IsLoaded = True
        IsOK = False
        IsCancel = False

        ' OK starts disabled unless this is the rotate command without showTextBox; after this
        ' block chkCavity is disabled in every branch.
        If strSelectedCommand <> resManager.GetString("Rotate_Footprint") Then
            Me.cmdOK.Enabled = False
        Else
            If showTextBox Then
                Me.cmdOK.Enabled = False
            Else
                Me.chkCavity.Enabled = False
                Me.cmdOK.Enabled = True
            End If
        End If
        Me.chkCavity.Enabled = False

        ' Makes the SolidWorks main frame the parent window of the dialog.
        Call SetParent(Me.Handle.ToInt32, oApp.Frame().gethwnd)

    End Sub

    Private Sub frmSelectCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            ' Marks the form as cancelled for the caller even after a validated OK.
            IsCancel = True
            IsLoaded = False

            If Not Model Is Nothing Then
                Model.ClearSelection2(True)
            End If

            ' Restores the transparency toggle and the selection filters saved on load and
            ' construction, then turns off filter application.
            If Not oApp Is Nothing Then
                SetForegroundWindow(oApp.Frame.GetHwnd())
                oApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectPartLevelEntitiesThroughTransparent, bEnableSelectionThruTransparency)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, bCurrentSelectionFilterStatus)
                oApp.SetApplySelectionFilter(False)
            End If

            oApp = Nothing
            Model = Nothing
            swSelMgr = Nothing
            oSelectedCavity = Nothing
            oCavdata = Nothing
            myInstance = Nothing
            resManager = Nothing

            GC.Collect()
        Catch ex As Exception
            ' Clearing the instance even after a failure lets GetInstance create a new form.
            myInstance = Nothing
            GC.Collect()
        End Try
    End Sub

    Private Sub TxtRotationAngle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtRotationAngle.TextChanged
        ' Non-numeric text, including empty text, turns red.
        If Not IsNumeric(TxtRotationAngle.Text) Then
            TxtRotationAngle.ForeColor = Color.Red
        Else
            TxtRotationAngle.ForeColor = Color.Black
        End If
    End Sub

    Private Sub lblCavity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        ' Lets a click on the label toggle the check box.
        chkCavity.Checked = Not chkCavity.Checked
    End Sub

    Private Sub frmSelectCavity_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only a close by the user runs the cancel handler; every close reason then disposes
            ' the form, and any exception is swallowed.
            If e.CloseReason = CloseReason.UserClosing Then
                cmdCancel_Click(sender, Nothing)
            End If

            Dispose()

        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
End Class
