Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

Public Class MountingHoleTests
    ''' <summary>The holes of the part: name, position (mm) and its elements' diameter and depth (mm).</summary>
    Private Shared Function Holes(ByVal doc As ModelDoc2) As List(Of String)
        ' One string is made per advanced hole, in feature order: the name, the position in mm
        ' rounded to 2 places, and the elements as diameter x depth in mm joined by ';'. For
        ' example "MBolt1-BH 10,-10,0 9x60".
        Return CType(doc, PartDocClass).AllFeatures().OfType(Of AdvancedHoleFeatureClass)().Select(
            Function(h) h.Name & " " & String.Join(",", h.Position.Select(Function(v) Math.Round(v * 1000, 2))) & " " &
                        String.Join(";", h.Elements.Select(Function(e) Math.Round(e.Diameter * 1000, 2) & "x" & Math.Round(e.BlindDepth * 1000, 2)))).ToList()
    End Function

    ''' <summary>The new dialog as EditCavity.InsertMountingHoles opens it, with the library's cavity chosen.</summary>
    Private Shared Function NewDialog(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal cavity As String) As frmInsetMHnew
        Dim frm As frmInsetMHnew = Nothing
        Assert.Empty(Messages(Sub()
                                  ' Every step runs inside Messages and must show nothing. The
                                  ' resource manager is set before GetInstance.
                                  frmInsetMHnew.SetResourceManager(New VestLocalization.ResManager())
                                  frm = frmInsetMHnew.GetInstance(app, doc, swLengthUnit_e.swMM)
                                  frm.DisplayForm()
                                  frm.cmbLibrary.SelectedItem = "Bolt Holes (Metric)"
                                  frm.cmbCavity.SelectedItem = cavity
                                  frm.txtComponentID.Text = "MBolt"
                                  ' Four holes are chosen; the tests switch to two where needed.
                                  frm.rdMHcount4.Checked = True
                              End Sub))
        Return frm
    End Function

    <Fact>
    Public Sub NewDialogPutsOneThroughHolePerCornerOfThePickedFaceNumberedFromTheId()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As frmInsetMHnew = NewDialog(app, doc, "M8 Clearance")
        frm.chkThrough.Checked = True
        ' Face selection is on by default and the default distance is 7.5.
        Assert.True(frm.chkSlectface.Checked)
        Assert.Equal("7.5", frm.txtDist.Text)
        Assert.Empty(Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)))
        frm.txtDist.Text = "10"
        Assert.Empty(Messages(Sub() frm.btnOK.PerformClick()))
        ' The holes are 10 mm in from each corner of the 100 x 80 mm top face: x at 10 and 90, y
        ' at -10 and -70. They are through holes 9 mm wide and 60 mm long, numbered by x, then y.
        Assert.Equal({"MBolt1-BH 10,-10,0 9x60", "MBolt2-BH 10,-70,0 9x60", "MBolt3-BH 90,-10,0 9x60", "MBolt4-BH 90,-70,0 9x60"}, Holes(doc))
    End Sub

    <Fact>
    Public Sub TwoHolesTakeOneDiagonalAndFlipTheOtherAThreadedHoleIsBlind()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As frmInsetMHnew = NewDialog(app, doc, "M8 Tapped")
        ' A tapped cavity leaves Through unchecked and disabled.
        Assert.False(frm.chkThrough.Checked Or frm.chkThrough.Enabled)
        Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 1, 0, 0), 0.1, -0.04, -0.03))
        frm.rdMHcount2.Checked = True
        frm.txtDist.Text = "12"
        Assert.Empty(Messages(Sub() frm.btnOK.PerformClick()))
        ' On the +X face (y from 0 to -80, z from 0 to -60) two holes 12 mm in take one diagonal.
        ' Tapped holes are blind: 8 x 16 followed by 6.8 x 4.
        Assert.Equal({"MBolt1-BH 100,-12,-12 8x16;6.8x4", "MBolt2-BH 100,-68,-48 8x16;6.8x4"}, Holes(doc))

        frm = NewDialog(app, doc, "M8 Tapped")
        ' The new ID MB keeps the second batch from clashing with MBolt.
        frm.txtComponentID.Text = "MB"
        Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 1, 0, 0), 0.1, -0.04, -0.03))
        frm.rdMHcount2.Checked = True
        ' Flip moves the pair to the other diagonal: -68, -12 and -12, -48.
        frm.btnFlipMH.PerformClick()
        frm.txtDist.Text = "12"
        Assert.Empty(Messages(Sub() frm.btnOK.PerformClick()))
        ' Skip(2) leaves out the first dialog's holes.
        Assert.Equal({"MB1-BH 100,-68,-12 8x16;6.8x4", "MB2-BH 100,-12,-48 8x16;6.8x4"}, Holes(doc).Skip(2))
    End Sub

    <Fact>
    Public Sub NewDialogAsksForAFaceANumericDistanceHolesOnTheFaceAndAFreeId()
        Dim res As New VestLocalization.ResManager()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As frmInsetMHnew = NewDialog(app, doc, "M8 Clearance")
        ' OK with no face picked gives the face message.
        Assert.Equal({res.GetString("SelectAFaceToInsertMountingHoles")}, Messages(Sub() frm.btnOK.PerformClick()))
        Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0))
        ' "1O" holds a letter O, so it is not numeric.
        frm.txtDist.Text = "1O"
        Assert.Equal({res.GetString("EnterANumericValueForDistanceFromEdges")}, Messages(Sub() frm.btnOK.PerformClick()))
        frm.txtDist.Text = "78"
        ' 78 mm from the edges puts the holes off the face.
        Assert.Equal({res.GetString("HolesAreOutsideOfTheManifoldFace")}, Messages(Sub() frm.btnOK.PerformClick()))
        frm.txtDist.Text = "10"
        ' 10 mm is accepted and gives four holes.
        Messages(Sub() frm.btnOK.PerformClick())
        Assert.Equal(4, Holes(doc).Count)

        frm = NewDialog(app, doc, "M8 Clearance")
        ' The bottom face is picked, but the ID is still MBolt.
        Messages(Sub() CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, -1), 0.05, -0.04, -0.06))
        ' The duplicate ID is refused with two resource strings joined, and no hole is added.
        Assert.Equal({res.GetString("CavityIdAlreadyExists") & res.GetString("EnterADifferentCavityId")}, Messages(Sub() frm.btnOK.PerformClick()))
        frm.Close()
        Assert.Equal(4, Holes(doc).Count)
    End Sub

    <Fact>
    Public Sub SchematicPresetsOpenTheDialogWithTheirCavityHoleCountDepthAndDistance()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim clib As New VESTDatabaseutility975.CavityLibrary(VESTReadCavityData975.Extensions.classes.LayoutVariables.LibraryPath, "MM")
        Dim frm As frmInsetMHnew = Nothing
        Assert.Empty(Messages(Sub()
                                  ' As EditCavity.InsertMountingHolesHyDrawInterface sets them before DisplayForm.
                                  frmInsetMHnew.SetResourceManager(New VestLocalization.ResManager())
                                  frm = frmInsetMHnew.GetInstance(app, doc, swLengthUnit_e.swMM)
                                  ' These presets are set before DisplayForm, so the dialog opens
                                  ' with them.
                                  frm.oMHoleCavity = clib.GetSelectedCavity("Bolt Holes (Metric)", "M8 Clearance", Nothing)
                                  frm.NumberofMH = 2
                                  frm.chkThrough.Checked = False
                                  frm.PopulateDataFromLibrary = True
                                  frm.txtDist.Text = CStr(12.5)
                                  frm.DisplayForm()
                                  CObj(doc).HostSelect(FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)
                                  frm.txtComponentID.Text = "MH"
                                  frm.btnOK.PerformClick()
                              End Sub))
        ' The two holes sit 12.5 mm from the corners on one diagonal. They are not through, so
        ' their size, 9 x 30, comes from the library row.
        Assert.Equal({"MH1-BH 12.5,-12.5,0 9x30", "MH2-BH 87.5,-67.5,0 9x30"}, Holes(doc))
    End Sub

    ''' <summary>The old dialog from its GetInstance: library cavity, edge distance, OK, then the face in SysaVo's face picker.</summary>
    Private Shared Function OldDialog(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal cavity As String, ByVal dist As String, ByVal face As Face2) As List(Of String)
        Dim frm As frmInsertMountingHole = frmInsertMountingHole.GetInstance(app, doc, unit)
        Return Messages(Sub()
                            frm.ShowForm()
                            frm.lstCavityName.SelectedItem = cavity
                            frm.TextDistEdge.Text = dist
                            If face IsNot Nothing Then
                                ' The face pick and the picker's OK are nested in Later calls so
                                ' that the OK follows the pick.
                                Later(Sub()
                                          CObj(doc).HostSelect(face, 0.05, 0, -0.03)
                                          Later(Sub() Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().Single().cmdOK.PerformClick())
                                      End Sub)
                            End If
                            frm.cmdOK.PerformClick()
                            ' A refused input leaves the dialog visible, so its distance is
                            ' cleared and it is closed before returning.
                            If frm.Visible Then frm.TextDistEdge.Text = "" : frm.Close()
                            ' Without a window manager the picker is never activated, so it does not close itself.
                            For Each picker In Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().ToList() : picker.Dispose() : Next
                        End Sub)
    End Function

    <Fact>
    Public Sub OldDialogPutsFourHolesAtTheTypedEdgeDistanceFromThePickedFacesCornersInMmAndInch()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' The host frame is given a real window handle before the old dialog runs.
        CType(app.Frame(), FrameClass).Handle = New Form().Handle
        Assert.Empty(OldDialog(app, doc, swLengthUnit_e.swMM, "M8 Clearance", "10", FaceWithNormal(doc, 0, 1, 0)))
        ' On the +Y face at y = 0, which is 100 x 60 mm, the holes sit at x 10 and 90 and z -10
        ' and -50. They are blind, 9 x 30.
        Assert.Equal({"MBolt1-BH 10,0,-10 9x30", "MBolt2-BH 10,0,-50 9x30", "MBolt3-BH 90,0,-10 9x30", "MBolt4-BH 90,0,-50 9x30"}, Holes(doc))

        ' An inch part is built so the same dialog can be checked in inch.
        doc = MoveTests.Part(app, swLengthUnit_e.swINCHES)
        Assert.Empty(OldDialog(app, doc, swLengthUnit_e.swINCHES, "5/16 Clearance", "0.5", FaceWithNormal(doc, 0, 1, 0)))
        ' 0.5 in is 12.7 mm, and the far corners give 100 - 12.7 = 87.3 and 60 - 12.7 = 47.3.
        ' Positions are shown in mm.
        Assert.Equal({"MBolt1-BH 12.7,0,-12.7 9x30", "MBolt2-BH 12.7,0,-47.3 9x30", "MBolt3-BH 87.3,0,-12.7 9x30", "MBolt4-BH 87.3,0,-47.3 9x30"}, Holes(doc))
    End Sub

    <Fact>
    Public Sub OldDialogAsksForANumericDistanceAndAFace()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        CType(app.Frame(), FrameClass).Handle = New Form().Handle
        ' An empty distance is refused before any face is asked for.
        Assert.Equal({"Enter the distance from edge."}, OldDialog(app, doc, swLengthUnit_e.swMM, "M8 Clearance", "", Nothing))
        ' A non-numeric distance gets its own message.
        Assert.Equal({"Enter a numeric value greater then zero."}, OldDialog(app, doc, swLengthUnit_e.swMM, "M8 Clearance", "ten", Nothing))
        Dim frm As frmInsertMountingHole = frmInsertMountingHole.GetInstance(app, doc, swLengthUnit_e.swMM)
        Messages(Sub()
                     frm.ShowForm()
                     frm.lstCavityName.SelectedItem = "M8 Clearance"
                     frm.TextDistEdge.Text = "10"
                     ' The picker is cancelled instead of confirmed.
                     Later(Sub() Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().Single().cmdCancel.PerformClick())
                     frm.cmdOK.PerformClick()
                     For Each picker In Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().ToList() : picker.Dispose() : Next
                 End Sub)
        ' After the cancel the dialog stays open and no hole has been made.
        Assert.True(frm.Visible)
        frm.Close()
        Assert.Empty(Holes(doc))
    End Sub
End Class
