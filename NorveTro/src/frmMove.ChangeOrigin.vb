' Lets the user redefine the working coordinate system while moving a cavity, and provides a
' cancel button that closes the form. The change-origin handler saves the current axes and origin,
' hides this form and the manipulator, and opens a second form without blocking, polling it until
' it reports OK or cancel. It then rebuilds the shared oCoordSystem from either the new or the
' saved axes, and redraws the triad and manipulator. Finally it re-expresses the cavity center in
' that system to refill the X/Y distance boxes and re-place the cavity.
Imports System.Math
Imports VESTReadCavityData975.Extensions
Imports VESTCavityGraphics975
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System
Imports VestLocalization.ResManager


Partial Public Class frmMove
    Inherits System.Windows.Forms.Form


    Private Sub cmdChangeOrigin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeOrigin.Click
        Dim frmChangeOrigin As frmChangeOrigin

        ' Snapshot of the current axes and origin, needed because oCoordSystem is cleaned up and
        ' cleared before the dialog runs; the Else branch below restores from it on cancel.
        Dim oldCoordSystem As CoordinateSystem = New CoordinateSystem(swApp, partDoc)
        oldCoordSystem.XAxis = oCoordSystem.XAxis()
        oldCoordSystem.YAxis = oCoordSystem.YAxis()
        oldCoordSystem.ZAxis = oCoordSystem.ZAxis()
        oldCoordSystem.Origin = oCoordSystem.Origin()

        Me.Hide()
        If swManip IsNot Nothing Then
            swManip.Visible = False
        End If

        frmChangeOrigin.SetResourceManager(resManager)

        ' The dialog receives the current system before oCoordSystem is cleaned up and set to
        ' Nothing on the following lines.
        frmChangeOrigin = New frmChangeOrigin(swApp, partDoc, oCoordSystem, oface, LengthUnit)
        If oCoordSystem IsNot Nothing Then oCoordSystem.CleanUP()

        oCoordSystem = Nothing

        frmChangeOrigin.Left = Me.Left
        frmChangeOrigin.Top = Me.Top
        frmChangeOrigin.Show(Me)


        ' DoEvents keeps the message pump running, so the dialog stays responsive until one of its
        ' two flags turns True.
        While frmChangeOrigin.IsOK = False And frmChangeOrigin.isCancel = False
            Application.DoEvents()
        End While


        ' A fresh object is built for both outcomes, since the previous one was cleared before the
        ' dialog opened.
        oCoordSystem = New CoordinateSystem(swApp, partDoc)

        If frmChangeOrigin.IsOK = True Then

            oCoordSystem.XAxis = frmChangeOrigin.oCoordinateSystem.XAxis
            oCoordSystem.YAxis = frmChangeOrigin.oCoordinateSystem.YAxis
            oCoordSystem.ZAxis = frmChangeOrigin.oCoordinateSystem.ZAxis
            oCoordSystem.Origin = frmChangeOrigin.oCoordinateSystem.Origin

            If frmChangeOrigin.oCoordinateSystem IsNot Nothing Then frmChangeOrigin.oCoordinateSystem.CleanUP()
            frmChangeOrigin.oCoordinateSystem = Nothing
            frmChangeOrigin.Close()

        Else
            ' On cancel, the axes are restored by copying their array data, while the origin is
            ' assigned directly.
            oCoordSystem.XAxis.ArrayData = oldCoordSystem.XAxis.ArrayData
            oCoordSystem.YAxis.ArrayData = oldCoordSystem.YAxis.ArrayData
            oCoordSystem.ZAxis.ArrayData = oldCoordSystem.ZAxis.ArrayData
            oCoordSystem.Origin = oldCoordSystem.Origin
        End If

        If oldCoordSystem IsNot Nothing Then oldCoordSystem.CleanUP()
        oldCoordSystem = Nothing

        If swManip IsNot Nothing Then
            swManip.Visible = True
        End If


        oCoordSystem.DoNotShow(1017)
        oCoordSystem.showTriad()
        UpdateManipulatorPosition(True)

        Me.Visible = True

        ' Checked after redisplay; when set, the form closes without updating the distance fields.
        If bInvalidFootprint Then
            Me.Close()
            Return
        End If

        If oCavityCenter Is Nothing Then Return

        ' Applying the inverse transformation moves the cavity center into the new local frame, so
        ' components 0 and 1 are its X and Y distances from the new origin.
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        ' Internal units are converted to the display length unit and rounded to four decimals.
        txtDistX.Text = Round(oUtil.GetValueFromInternalUnit((oNewCavityCenter.ArrayData)(0), LengthUnit), 4)
        txtDistY.Text = Round(oUtil.GetValueFromInternalUnit((oNewCavityCenter.ArrayData)(1), LengthUnit), 4)

        If oCavData.IsSunCavity Then
            offsetZfromFace = (oNewCavityCenter.ArrayData)(2)
        Else
            offsetZfromFace = (oNewCavityCenter.ArrayData)(2)
        End If

        txtDistX.Tag = txtDistX.Text
        txtDistY.Tag = txtDistY.Text

        ' The forward transformation returns the center to its previous frame, undoing the inverse
        ' applied above.
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(Me.oCoordSystem.GetTransformation)
        Me.Refresh()
        InitilizeScrolBars()
        Try
            ' Relocation runs only when both text boxes hold numbers; any exception it raises is
            ' caught and ignored.
            If IsNumeric(txtDistX.Text) And IsNumeric(txtDistY.Text) Then
                If changeCavityLocation(True, False, False, True) Then

                End If
            End If
        Catch ex As Exception
        End Try


    End Sub


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
