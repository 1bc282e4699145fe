' Keeps a group of selection check boxes mutually exclusive and ties each one to a
' selection-filter mode in the session held by swApp, plus a Cancel button. Each of the five
' check-box handlers clears the other boxes and chkSlectface, installs feature filters (cavity and
' wall boxes) or face/edge filters (X and Y reference boxes), and puts the active document into
' pick mode; unchecking resets the filters. Clearing another box shown here runs that box's own
' handler, whose unchecked branch resets filters, so each handler clears the others first and
' installs its own filters last. Cancel tears down oGraphics and raises the isCancel and
' StopSelection flags before closing the form.
Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form
    Private Sub chkConnectingCavity1_CheckedChanged( _
ByVal sender As System.Object, _
ByVal e As System.EventArgs) _
Handles chkConnectingCavity1.CheckedChanged
        ' Restyling runs on every change, checked or unchecked, before any mode logic.
        ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity1)
        Try
            ' sender is an Object read late-bound, so this relies on the event coming from a
            ' CheckBox; any exception while clearing chkSlectface here is discarded, and the same
            ' clear is repeated below.
            If sender.Checked And chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
        Catch ex As Exception
        End Try

        ' The other boxes are cleared before the filters are set, because clearing one fires its
        ' handler and its unchecked branch calls ResetSelectionFilters. Example: with
        ' chkSelectReferenceX checked, checking this box unchecks X, X's handler resets the
        ' filters, and only then are the feature filters installed here.
        If sender.Checked Then
            If chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
            If chkConnectingCavity2.Checked = True Then
                chkConnectingCavity2.Checked = False
            End If
            If chkSelectReferenceX.Checked = True Then
                chkSelectReferenceX.Checked = False
            End If
            If chkSelectReferenceY.Checked = True Then
                chkSelectReferenceY.Checked = False
            End If
            If chkWallThciknessCavity1.Checked = True Then
                chkWallThciknessCavity1.Checked = False
            End If
            Call SetFeatureSelectionFilters(swApp)
            ' Pick mode is entered only after the filters are in place, so picking starts under
            ' the new filters.
            swApp.ActiveDoc.SetPickMode()
        Else
            ' This branch also runs when another handler clears this box, which is why that
            ' handler must set its own filters afterwards.
            Call ResetSelectionFilters(swApp)
        End If
    End Sub
    Private Sub chkConnectingCavity2_CheckedChanged( _
ByVal sender As System.Object, _
ByVal e As System.EventArgs) _
Handles chkConnectingCavity2.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkConnectingCavity2)
        Try
        Catch ex As Exception

        End Try
        ' Same mutual-exclusion rule as the first cavity box, here clearing chkConnectingCavity1
        ' instead of this box.
        If sender.Checked Then
            If chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
            If chkConnectingCavity1.Checked = True Then
                chkConnectingCavity1.Checked = False
            End If
            If chkSelectReferenceX.Checked = True Then
                chkSelectReferenceX.Checked = False
            End If
            If chkSelectReferenceY.Checked = True Then
                chkSelectReferenceY.Checked = False
            End If
            If chkWallThciknessCavity1.Checked = True Then
                chkWallThciknessCavity1.Checked = False
            End If
            Call SetFeatureSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            Call ResetSelectionFilters(swApp)
        End If
    End Sub
    Private Sub chkWallThciknessCavity1_CheckedChanged( _
ByVal sender As System.Object, _
ByVal e As System.EventArgs) _
Handles chkWallThciknessCavity1.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkWallThciknessCavity1)
        Try
            If sender.Checked And chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
        Catch ex As Exception
        End Try

        ' Same order as the cavity boxes: every other box is cleared before the feature filters
        ' are applied.
        If sender.Checked Then
            If chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
            If chkConnectingCavity1.Checked = True Then
                chkConnectingCavity1.Checked = False
            End If
            If chkConnectingCavity2.Checked = True Then
                chkConnectingCavity2.Checked = False
            End If
            If chkSelectReferenceX.Checked = True Then
                chkSelectReferenceX.Checked = False
            End If
            If chkSelectReferenceY.Checked = True Then
                chkSelectReferenceY.Checked = False
            End If

            Call SetFeatureSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            Call ResetSelectionFilters(swApp)
        End If
    End Sub
    Private Sub chkSelectReferenceX_CheckedChanged( _
       ByVal sender As System.Object, _
       ByVal e As System.EventArgs) _
       Handles chkSelectReferenceX.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSelectReferenceX)
        If sender.Checked Then
            If chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
            If chkConnectingCavity1.Checked = True Then
                chkConnectingCavity1.Checked = False
            End If
            If chkConnectingCavity2.Checked = True Then
                chkConnectingCavity2.Checked = False
            End If
            If chkSelectReferenceY.Checked = True Then
                chkSelectReferenceY.Checked = False
            End If
            If chkWallThciknessCavity1.Checked = True Then
                chkWallThciknessCavity1.Checked = False
            End If
            ' Unlike the cavity and wall boxes, the reference boxes install face/edge filters
            ' rather than feature filters.
            Call SetFaceEdgeSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            Call ResetSelectionFilters(swApp)
        End If
    End Sub
    Private Sub chkSelectReferenceY_CheckedChanged( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles chkSelectReferenceY.CheckedChanged
        ChangeAppearanceOfCheckBoxForWin11(chkSelectReferenceY)
        If sender.Checked Then
            If chkSlectface.Checked = True Then
                chkSlectface.Checked = False
            End If
            If chkConnectingCavity1.Checked = True Then
                chkConnectingCavity1.Checked = False
            End If
            If chkConnectingCavity2.Checked = True Then
                chkConnectingCavity2.Checked = False
            End If
            If chkSelectReferenceX.Checked = True Then
                chkSelectReferenceX.Checked = False
            End If
            If chkWallThciknessCavity1.Checked = True Then
                chkWallThciknessCavity1.Checked = False
            End If
            ' The Y reference box shares the X box's face/edge filters; only which box stays
            ' checked tells the two modes apart.
            Call SetFaceEdgeSelectionFilters(swApp)
            swApp.ActiveDoc.SetPickMode()
        Else
            Call ResetSelectionFilters(swApp)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' CleanUP is called only when a graphics object exists; the reference is then dropped in
        ' either case so later code sees Nothing.
        If Not (oGraphics Is Nothing) Then
            oGraphics.CleanUP()
        End If
        oGraphics = Nothing
        ' Both flags are set before Close, so they already hold when the form's closing events
        ' run.
        isCancel = True
        StopSelection = True
        Me.Close()
    End Sub
End Class
