' Lets the user pick a planar face in an open SolidWorks document and previews cavity graphics on
' it, inside a form parented to the SolidWorks main window. The constructor stores the
' application, document and current selection filters, and creates the preview object. Checking
' the face box runs a modal-like wait loop that pumps events until OK or Cancel sets IsSelected or
' IsCancel. Each accepted pick is kept in oSelFace and oSelPt. Closing the form restores the
' transparency preference and selection filters that were saved at start.
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityGraphics975
Friend Class frmSelectFace
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only when the constructor gets a non-null application and document whose GetType is 1;
    ''' showForm and Load do nothing otherwise.
    ''' </summary>
    Private isInitialised As Boolean = False
    ''' <summary>
    ''' Raised by Cancel and on close, and checked inside the selection loop so that loop can end.
    ''' </summary>
    Public IsCancel As Boolean = False
    Public IsSelected As Boolean = False
    Public IsLoaded As Boolean = False

    Private oApp As SolidWorks.Interop.sldworks.SldWorks

    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
    Private Model As SolidWorks.Interop.sldworks.ModelDoc2
    Private swMathUtil As SolidWorks.Interop.sldworks.MathUtility
    Private oFrame As SolidWorks.Interop.sldworks.Frame
    Private oPreviewBody As VESTCavityGraphics975.CreateGraphics
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    ''' <summary>
    ''' Holds the select-through-transparency preference as read in Load, so FormClosed can put it
    ''' back after the checkbox turns it on.
    ''' </summary>
    Private bEnableSelectionThruTransparency As Boolean
    ''' <summary>
    ''' Shared by all instances: SetResourceManager must run before New, which uses it at once, and
    ''' FormClosed sets it to Nothing, so it has to be set again before the next form is built.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()
        InitializeComponent()
        ' Applies localized text and tooltips before any SolidWorks objects are bound, so the form
        ' is translated even when initialisation is skipped.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        If value IsNot Nothing And oDocument IsNot Nothing Then
            If oDocument.GetType = 1 Then
                oApp = value
                swMathUtil = oApp.GetMathUtility
                oFrame = oApp.Frame
                Model = oDocument

                swSelMgr = Model.SelectionManager
                ' Saves the user's selection filters and whether they are applied, for FormClosed
                ' to restore.
                vCurrentSelectionFilter = oApp.GetSelectionFilters
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter
                LengthUnit = nLengthUnit
                oPreviewBody = New CreateGraphics(oApp, Model, LengthUnit)
                isInitialised = True
            End If
        End If
    End Sub


    Private Sub chkFace_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFace.CheckStateChanged
        ' Any COM error in the loop is skipped and then cleared at the end, so the handler never
        ' raises.
        On Error Resume Next
        If chkFace.CheckState = System.Windows.Forms.CheckState.Checked Then
            oApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThroughTransparent, True)
            oApp.SetSelectionFilter(swSelectType_e.swSelFACES, True)

            IsSelected = False
            ' Each pass clears the selection and waits for a new one, so after a planar pick the
            ' user can pick again and the preview is redrawn, until OK or Cancel.
            While Not IsSelected And Not IsCancel
                Model.ClearSelection2(True)
                Model.SetPickMode()

                While swSelMgr.GetSelectedObjectCount = 0 And Not IsCancel And Not IsSelected
                    ' Lets OK, Cancel and SolidWorks picks run while waiting; those clicks set the
                    ' flags that end this loop.
                    Application.DoEvents()
                    If swSelMgr Is Nothing Then Exit Sub
                End While
                If IsCancel = True Then Exit Sub

                If swSelMgr.GetSelectedObjectCount > 0 Then
                    ' The selection count is used as the 1-based index of the last selected item;
                    ' with one item selected it reads index 1. Only a face whose surface is a
                    ' plane is taken.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES AndAlso swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount).GetSurface.IsPlane Then
                        oSelFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        oSelPt = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount))
                    End If

                    ' A non-planar pick leaves oSelFace as it was, so an earlier planar face is
                    ' drawn again.
                    If oSelFace IsNot Nothing Then
                        If oSelFace.GetSurface.IsPlane Then
                            cmdOK.Enabled = True
                            ' Clearing here brings the count back to 0, so the inner loop waits
                            ' for the next pick.
                            Model.ClearSelection2(True)
                            Call oPreviewBody.CreateGraphicsFromData(Nothing, oCavityS, oFPS, oSelPt, oSelFace, False, False)
                            oPreviewBody.showGraphics()
                        End If
                    End If
                End If
            End While
            oApp.SetApplySelectionFilter(False)
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Unchecking first makes the checkbox handler return without starting another loop.
        chkFace.CheckState = System.Windows.Forms.CheckState.Unchecked
        If oPreviewBody IsNot Nothing Then
            oPreviewBody.CleanUP()
        End If
        oPreviewBody = Nothing
        oSelFace = Nothing
        oSelPt = Nothing
        ' Setting IsCancel makes the pending wait loop exit on its next pass.
        IsCancel = True
        If oApp IsNot Nothing Then oApp.SetApplySelectionFilter(False)
    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' IsSelected is set before unchecking so the running loop ends while oSelFace and oSelPt
        ' stay set for the caller.
        IsSelected = True
        chkFace.CheckState = System.Windows.Forms.CheckState.Unchecked

        If oPreviewBody IsNot Nothing Then
            oPreviewBody.CleanUP()
        End If
        oPreviewBody = Nothing

        If oApp IsNot Nothing Then
            oApp.SetApplySelectionFilter(False)
        End If
    End Sub

    Private Sub frmSelectFace_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Only the first activation resets the form, so coming back to it after a pick in the
        ' model keeps OK as the pick left it.
        If IsLoaded Then Exit Sub
        IsLoaded = True
        cmdOK.Enabled = False
        IsCancel = False
    End Sub

    Public Sub showForm()
        If isInitialised Then Show()
    End Sub

    Private Sub frmSelectFace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        If isInitialised Then
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThroughTransparent)
            ' Makes the form a child of the SolidWorks frame window, using the handle of the form
            ' and of the frame.
            SetParent(Me.Handle.ToInt32, oApp.Frame.gethwnd)
        End If
    End Sub


    Private Sub frmSelectFace_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            IsCancel = True
            IsLoaded = False
            If Model IsNot Nothing Then Model.ClearSelection2(True)
            If oPreviewBody IsNot Nothing Then oPreviewBody.CleanUP()
            oPreviewBody = Nothing
            If oApp IsNot Nothing Then
                oApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThroughTransparent, bEnableSelectionThruTransparency)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, bCurrentSelectionFilterStatus)
            End If
            oApp = Nothing
            oFrame = Nothing
            resManager = Nothing
            ' Runs even after an error, so released COM references are collected either way.
            GC.Collect()
        Catch ex As Exception
            GC.Collect()
        End Try

    End Sub


    Private Sub lblFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFace.Click
        chkFace.Checked = Not chkFace.Checked
    End Sub

    Private Sub frmSelectFace_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close from the title bar is turned into a Cancel; the FormClosed cleanup and
            ' Dispose then run for every close reason.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                cmdCancel_Click(sender, Nothing)
            End If
            frmSelectFace_FormClosed(sender, Nothing)
            Dispose()
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class
