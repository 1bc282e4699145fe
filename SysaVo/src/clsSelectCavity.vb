''' <summary>
''' Lets the user pick cavity features or a face in an open SolidWorks document through helper
''' forms, and returns what was picked as a Collection. The constructor caches the application,
''' document, selection manager and length unit, and both pick methods rely on them. PickCavity and
''' PickFace use CommandIndex to choose which form to show and how to label it. Each pick shows the
''' form, then spins on Application.DoEvents until the form sets a flag or the selection manager
''' reports a pick. User preference toggle 204 is saved before each pick and restored afterwards.
''' PickFace also stores the clicked point, which PickedPoint exposes.
''' </summary>
Friend Class clsSelectCavity


    Private oApp As SolidWorks.Interop.sldworks.SldWorks

    ''' <summary>
    ''' The document passed to the constructor; every form and every CavityData reader created here
    ''' works on it.
    ''' </summary>
    Private Model As SolidWorks.Interop.sldworks.ModelDoc2
    ''' <summary>
    ''' Selection manager of Model, read once in the constructor; the single-pick loops poll its
    ''' count and take their result from it.
    ''' </summary>
    Private swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr

    Private oFrame As SolidWorks.Interop.sldworks.Frame


    ''' <summary>
    ''' Set only by a PickFace call that is not cancelled, so it keeps its old value, or Nothing,
    ''' after a cancel.
    ''' </summary>
    Private PointPicked As SolidWorks.Interop.sldworks.MathPoint

    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e

    ''' <summary>
    ''' A single instance is given to each form class through SetResourceManager before an instance
    ''' of that form is built, and PickFace also reads its title strings from it.
    ''' </summary>
    Private oResManager As New VestLocalization.ResManager
    ''' <summary>
    ''' Returns the point stored by the most recent PickFace call that was not cancelled.
    ''' </summary>
    Public ReadOnly Property PickedPoint() As SolidWorks.Interop.sldworks.MathPoint
        Get
            PickedPoint = PointPicked
        End Get
    End Property

    ''' <summary>
    ''' Returns the cavities the user picked for the command chosen by CommandIndex. Indexes 0–2 and
    ''' 6–10 take one feature, index 3 and 5 take several, and index 4 also waits for a rotation
    ''' angle. A cancel, or an index outside 0–10, returns an empty collection. Toggle 204 is still
    ''' restored in those cases.
    ''' </summary>
    Public Function PickCavity() As Collection
        Dim OldReAttachPref As Boolean
        Dim pn As Short
        Dim qn As Short
        Dim blnRequiredGeom As Boolean
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oCavityData1 As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oCol As New Collection

        Dim oCav As SolidWorks.Interop.sldworks.Feature


        Dim oFrmSelectCavity As frmSelectCavity
        Dim oFrmSelectMultipleCavities As frmSelectMultipleCavities
        Dim oGraphics As Graphics



        ' The previous value of toggle 204 is saved here and restored just before returning, so
        ' this method leaves that preference as it found it.
        OldReAttachPref = oApp.GetUserPreferenceToggle(204)
        oApp.SetUserPreferenceToggle(204, True)
        ' Clears any earlier selection. Without this, an object already selected would end the
        ' polling loops below at once.
        Model.ClearSelection2(True)
        Select Case CommandIndex
            Case 0
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("MDTools")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                ' Ticking the check box happens after ShowForm, once the form is on screen.
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                ' Polls until at least one object is selected or the form reports cancel. DoEvents
                ' keeps the form and SolidWorks responding to input while this method waits.
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                ' GetSelectedObject5 takes a 1-based index, so passing the count returns the most
                ' recently selected object. With three objects selected, index 3 is used.
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                ' Close is called only while the form still reports IsLoaded.
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing

            Case 1
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Edit Cavity")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing


            Case 2
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Move Cavity")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing
            Case 3
                frmSelectMultipleCavities.SetResourceManager(oResManager)
                oFrmSelectMultipleCavities = New frmSelectMultipleCavities(oApp, Model, LengthUnit)
                oFrmSelectMultipleCavities.SelectCavity("Delete Cavity", oApp)
                oFrmSelectMultipleCavities.showForm()
                oFrmSelectMultipleCavities.chkCavity.CheckState = CheckState.Checked
                Do While Not oFrmSelectMultipleCavities.IsCancel And Not oFrmSelectMultipleCavities.IsOK
                    Application.DoEvents()
                Loop
                ' Walks the cavities the form gathered. When CheckBoxChecked is set, a cavity is
                ' added only if its data can be read and its FootPrintID does not match any cavity
                ' already in oCol. For example, footprints A, A and B give one A and one B. An
                ' empty FootPrintID never counts as a match. A cavity whose data cannot be read is
                ' left out.
                For pn = 1 To CShort(oFrmSelectMultipleCavities.oCavityCollection.Count)
                    oCav = oFrmSelectMultipleCavities.oCavityCollection.Item(pn)
                    If CheckBoxChecked Then
                        oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(oApp, oCav, Model, LengthUnit)
                        If oCavityData.PrepareCavityForRead Then
                            blnRequiredGeom = True
                            ' Each cavity already collected is read again on every pass, so the
                            ' comparisons grow with the square of the selection size. A collected
                            ' cavity whose data cannot be read is ignored in the comparison.
                            For qn = 1 To CShort(oCol.Count)
                                oCavityData1 = New VESTReadCavityData975.Extensions.classes.CavityData(oApp, oCol.Item(qn), Model, LengthUnit)
                                If oCavityData1.PrepareCavityForRead Then
                                    If oCavityData.FootPrintID = oCavityData1.FootPrintID And oCavityData.FootPrintID <> "" Then blnRequiredGeom = False
                                End If
                                oCavityData1 = Nothing
                            Next

                            If blnRequiredGeom Then
                                oCol.Add(oCav)
                            End If

                        End If
                        oCavityData = Nothing
                    Else
                        oCol.Add(oCav)
                    End If
                    oCav = Nothing
                Next
                ' The form is closed here only when exactly one of IsCancel and IsOK is set, and
                ' both are set to True before Close is called. If both were already True, the form
                ' is not closed here.
                If oFrmSelectMultipleCavities.IsCancel <> oFrmSelectMultipleCavities.IsOK Then
                    oFrmSelectMultipleCavities.IsOK = True
                    oFrmSelectMultipleCavities.IsCancel = True
                    oFrmSelectMultipleCavities.Close()
                End If
                oFrmSelectMultipleCavities = Nothing

            Case 4
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Rotate Footprint")
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                ' strRotationAngle is reset first, so a value left over from an earlier run cannot
                ' end the wait loop below straight away.
                strRotationAngle = ""
                oFrmSelectCavity.LblRotationAngle.Visible = True
                oFrmSelectCavity.TxtRotationAngle.Visible = True
                oFrmSelectCavity.lblDeg.Visible = True
                ' The sizes below are in twips (1440 per inch) and are converted to pixels with
                ' the form's vertical DPI. At 96 DPI, 1485 becomes 99, 1770 becomes 118 and 2745
                ' becomes 183 pixels. This enlarges the form so the rotation-angle controls fit.
                oGraphics = oFrmSelectCavity.CreateGraphics
                oFrmSelectCavity.frameShowPorts.Height = CInt(1485 * oGraphics.DpiY / 1440)
                oFrmSelectCavity.cmdCancel.Top = CInt(1770 * oGraphics.DpiY / 1440)
                oFrmSelectCavity.cmdOK.Top = CInt(1770 * oGraphics.DpiY / 1440)
                oFrmSelectCavity.Height = CInt(2745 * oGraphics.DpiY / 1440)
                ' The Graphics object is needed only to read DpiY, so it is disposed as soon as
                ' the sizes are set.
                oGraphics.Dispose()
                oGraphics = Nothing
                oFrmSelectCavity.IsRotateFPCommand = True
                oFrmSelectCavity.ShowForm()
                If showTextBox Then oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                ' Unlike the other single-pick cases, this loop waits for a rotation angle to be
                ' entered, not for a selection.
                Do While strRotationAngle = "" And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                ' The selection is taken only on IsOK, not on "not cancelled" as in the other
                ' cases, so closing the form without OK returns an empty collection.
                If oFrmSelectCavity.IsOK Then
                    oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                End If
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If
                oFrmSelectCavity = Nothing
            Case 5
                frmSelectMultipleCavities.SetResourceManager(oResManager)
                oFrmSelectMultipleCavities = New frmSelectMultipleCavities(oApp, Model, LengthUnit)
                oFrmSelectMultipleCavities.SelectCavity("Suppress/Un-Suppress Cavity", oApp)
                oFrmSelectMultipleCavities.showForm()
                oFrmSelectMultipleCavities.chkCavity.CheckState = CheckState.Checked
                Do While Not oFrmSelectMultipleCavities.IsCancel And Not oFrmSelectMultipleCavities.IsOK
                    Application.DoEvents()
                Loop
                ' Uses the same footprint filter as the multiple-delete case: when CheckBoxChecked
                ' is set, a readable cavity is added only if no collected cavity has the same
                ' non-empty FootPrintID.
                For pn = 1 To CShort(oFrmSelectMultipleCavities.oCavityCollection.Count)
                    oCav = oFrmSelectMultipleCavities.oCavityCollection.Item(pn)
                    If CheckBoxChecked Then
                        oCavityData = New VESTReadCavityData975.Extensions.classes.CavityData(oApp, oCav, Model, LengthUnit)
                        If oCavityData.PrepareCavityForRead Then
                            blnRequiredGeom = True
                            For qn = 1 To CShort(oCol.Count)
                                oCavityData1 = New VESTReadCavityData975.Extensions.classes.CavityData(oApp, oCol.Item(qn), Model, LengthUnit)
                                If oCavityData1.PrepareCavityForRead Then
                                    If oCavityData.FootPrintID = oCavityData1.FootPrintID And oCavityData.FootPrintID <> "" Then blnRequiredGeom = False
                                End If
                                oCavityData1 = Nothing
                            Next

                            If blnRequiredGeom Then
                                oCol.Add(oCav)
                            End If

                        End If
                        oCavityData = Nothing
                    Else
                        oCol.Add(oCav)
                    End If
                    oCav = Nothing
                Next
                ' As in the delete case, the form is closed only when exactly one of its two flags
                ' is set, after both are set to True.
                If oFrmSelectMultipleCavities.IsCancel <> oFrmSelectMultipleCavities.IsOK Then
                    oFrmSelectMultipleCavities.IsOK = True
                    oFrmSelectMultipleCavities.IsCancel = True
                    oFrmSelectMultipleCavities.Close()
                End If
                oFrmSelectMultipleCavities = Nothing


            Case 6
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Insert Orifice Plug")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing
            Case 7
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Insert Offset Hole")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing
            Case 8
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Add Drill")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing
            Case 9
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Replace Cavity")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing
            Case 10
                frmSelectCavity.SetResourceManager(oResManager)
                oFrmSelectCavity = New frmSelectCavity(oApp, Model, LengthUnit)
                oFrmSelectCavity.SelectCavity("Add Counter Bore")
                oFrmSelectCavity.IsRotateFPCommand = False
                oFrmSelectCavity.IsCancel = False
                oFrmSelectCavity.IsLoaded = True
                oFrmSelectCavity.IsOK = False
                oFrmSelectCavity.ShowForm()
                oFrmSelectCavity.chkCavity.CheckState = CheckState.Checked
                Do While swSelMgr.GetSelectedObjectCount = 0 And Not oFrmSelectCavity.IsCancel
                    Application.DoEvents()
                Loop
                If Not oFrmSelectCavity.IsCancel Then oCol.Add(swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount))
                If oFrmSelectCavity.IsLoaded Then
                    oFrmSelectCavity.Close()
                End If

                oFrmSelectCavity = Nothing

        End Select

        ' The result is assigned before oCol is set to Nothing. Clearing the local variable does
        ' not affect the reference already returned to the caller.
        PickCavity = oCol
        oApp.SetUserPreferenceToggle(204, OldReAttachPref)
        oCol = Nothing
        oCav = Nothing
        oCavityData = Nothing
        oCavityData1 = Nothing
    End Function
    ''' <summary>
    ''' Shows the face picker with a title and prompt chosen by CommandIndex. It waits until the
    ''' user picks a face or cancels. It returns a collection holding oSelFace, or an empty
    ''' collection on cancel. A non-cancelled pick also stores oSelPt in PointPicked.
    ''' </summary>
    Public Function PickFace() As Collection
        Dim oCol As New Collection
        Dim OldReAttachPref As Boolean
        Dim oFrmSelectFace As frmSelectFace
        frmSelectFace.SetResourceManager(oResManager)
        oFrmSelectFace = New frmSelectFace(oApp, Model, LengthUnit)
        ' An index outside 0–4 leaves the form's own title and label text unchanged.
        Select Case CommandIndex
            Case 0
                oFrmSelectFace.Text = oResManager.GetString("InsertCavity")
                oFrmSelectFace.lblFace.Text = oResManager.GetString("FaceForCavityInsertion")
            Case 1
                oFrmSelectFace.Text = oResManager.GetString("EmbossText")
                oFrmSelectFace.lblFace.Text = oResManager.GetString("FaceForTextEmbossing")
            Case 2
                oFrmSelectFace.Text = oResManager.GetString("FlushXDrill")
                oFrmSelectFace.lblFace.Text = oResManager.GetString("FaceForFlushXDrills")
            Case 3
                oFrmSelectFace.Text = oResManager.GetString("CopyCavity")
                oFrmSelectFace.lblFace.Text = oResManager.GetString("FaceForCavityInsertion")
            Case 4
                oFrmSelectFace.Text = oResManager.GetString("CutPasteCavity")
                oFrmSelectFace.lblFace.Text = oResManager.GetString("FaceForCavityInsertion")

        End Select
        ' Unlike PickCavity, this sets toggle 204 to False while the face is picked. The saved
        ' value is restored as soon as the wait ends.
        OldReAttachPref = oApp.GetUserPreferenceToggle(204)
        oApp.SetUserPreferenceToggle(204, False)
        oFrmSelectFace.IsCancel = False
        oFrmSelectFace.IsSelected = False

        oFrmSelectFace.showForm()
        oFrmSelectFace.chkFace.CheckState = CheckState.Checked
        ' Polls until the form sets IsSelected or IsCancel, using DoEvents so the form and the
        ' model view keep handling input.
        Do While Not oFrmSelectFace.IsCancel And Not oFrmSelectFace.IsSelected
            Application.DoEvents()
        Loop
        oApp.SetUserPreferenceToggle(204, OldReAttachPref)

        ' oSelFace and oSelPt are read only when the pick was not cancelled. On cancel, the
        ' collection stays empty and PointPicked keeps its earlier value.
        If Not oFrmSelectFace.IsCancel Then
            oCol.Add(oSelFace)
            PointPicked = oSelPt
        End If
        If oFrmSelectFace.IsLoaded Then
            oFrmSelectFace.Close()
        End If

        PickFace = oCol
        oFrmSelectFace = Nothing
        oCol = Nothing

    End Function

    ''' <summary>
    ''' Stores the application and document. The frame and selection manager are read from them
    ''' once, so a later change of document needs a new instance. nLengthUnit is passed on to every
    ''' form and CavityData reader.
    ''' </summary>
    Public Sub New(ByRef value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        oApp = value
        oFrame = oApp.Frame
        Model = oDocument
        swSelMgr = Model.SelectionManager
        LengthUnit = nLengthUnit

    End Sub

End Class
