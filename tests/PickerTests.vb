Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

Public Class PickerTests
    ''' <summary>A block with a valve (V1) and a drill (S2) on top and a drill (D1) on the right face, mm.</summary>
    Private Shared Function Part(ByRef app As SldWorksClass) As PartDocClass
        ' NewPart fills the ByRef app, so callers get back both the host and the part. The hole
        ' centres are in metres, so 0.03, -0.02 is 30, -20 mm. V1 and S2 go on the +Z face and D1
        ' on the +X face.
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "S2", FaceWithNormal(doc, 0, 0, 1), 0.07, -0.05, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "D1", FaceWithNormal(doc, 1, 0, 0), 0.1, -0.03, -0.02))
        Return CType(doc, PartDocClass)
    End Function

    <Fact>
    Public Sub PickingAListedCavityAgainTakesItOffAndKeepsTheOthers()
        Dim app As SldWorksClass = Nothing
        Dim doc As PartDocClass = Part(app)
        ' The form is used without a modal loop. Each HostSelect wrapped in Messages feeds it a
        ' pick just as the host would.
        Dim frm As frmSelectMultipleCavities = frmSelectMultipleCavities.GetInstance(app, doc, "", 3)
        frm.showForm()
        ' S2 is picked twice. The second pick of a listed cavity removes it from the list and
        ' leaves the others in their order.
        For Each name As String In {"V1-CV", "S2-DH", "D1-DH", "S2-DH"}
            Messages(Sub() doc.HostSelect(doc.FindFeature(name).Faces(0)))
        Next
        Assert.Equal({"V1-CV", "D1-DH"}, frm.ListCavity.Items.Cast(Of String))
        ' Picking S2 once more after it was dropped adds it back at the end of the list and shows
        ' no message.
        Assert.Empty(Messages(Sub() doc.HostSelect(doc.FindFeature("S2-DH").Faces(0))))
        Assert.Equal({"V1-CV", "D1-DH", "S2-DH"}, frm.ListCavity.Items.Cast(Of String))
        frm.Close()
    End Sub

    <Fact>
    Public Sub SysaVoDeletePickerReturnsThePickedAdvancedHoles()
        Dim app As SldWorksClass = Nothing
        Dim doc As PartDocClass = Part(app)
        ' SelectObject blocks until its picker closes, so the picks are queued with Later. Each
        ' nested Later fires only after the previous step, which makes the order S2, then D1, then
        ' OK.
        Later(Sub()
                  doc.HostSelect(doc.FindFeature("S2-DH").Faces(0))
                  Later(Sub()
                            doc.HostSelect(doc.FindFeature("D1-DH").Faces(0))
                            Later(Sub() Application.OpenForms.OfType(Of SysaVo.frmSelectMultipleCavities)().Single().cmdOK.PerformClick())
                        End Sub)
              End Sub)
        Dim picked As Collection = New SysaVo.Utility(app, doc, swLengthUnit_e.swMM).SelectObject(SysaVo.Utility.SelectionObject.Cavity, Nothing, False, False, False, "", 3, Nothing, Nothing)
        ' The returned Collection keeps the pick order, so S2-DH comes before D1-DH.
        Assert.Equal({"S2-DH", "D1-DH"}, picked.Cast(Of Feature).Select(Function(f) f.Name))
    End Sub

    <Fact>
    Public Sub FacePickerKeepsThePlanarFaceWhenACurvedOneIsPickedAfterIt()
        Dim app As SldWorksClass = Nothing
        Dim doc As PartDocClass = Part(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Later(Sub()
                  ' The top face is picked first, at a point on it. The nested step then picks the
                  ' first non-planar face of S2.
                  doc.HostSelect(top, 0.05, -0.04, 0)
                  Later(Sub()
                            doc.HostSelect(doc.FindFeature("S2-DH").Faces.First(Function(f) Not f.IsPlanar))
                            Later(Sub() Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().Single().cmdOK.PerformClick())
                        End Sub)
              End Sub)
        Dim picked As Collection = New SysaVo.Utility(app, doc, swLengthUnit_e.swMM).SelectObject(SysaVo.Utility.SelectionObject.Face, Nothing, False, False, False, "", 0, Nothing, Nothing)
        ' Leftover pickers are disposed so that a later test's Single() finds exactly one open
        ' picker.
        For Each picker In Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().ToList() : picker.Dispose() : Next
        ' Collection indexes start at 1, so picked(1) is the first and only face kept: the planar
        ' one.
        Assert.Same(top, picked(1))
    End Sub

    <Fact>
    Public Sub FacePickerKeepsOkWhenTheUserComesBackToItAfterThePick()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        ' OnActivated is protected, so reflection is used to raise it. This stands in for the user
        ' switching back to the picker.
        Dim activated As Reflection.MethodInfo = GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim okOnReturn As Boolean
        Later(Sub()
                  Dim picker As SysaVo.frmSelectFace = Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().Single()
                  ' The picker is activated once before the pick and once after it. The second
                  ' activation must not disable OK again.
                  activated.Invoke(picker, {EventArgs.Empty})
                  CObj(doc).HostSelect(top, 0.05, -0.04, 0)
                  Later(Sub()
                            activated.Invoke(picker, {EventArgs.Empty})
                            okOnReturn = picker.cmdOK.Enabled
                            ' If OK was disabled, the picker is closed instead. SelectObject then
                            ' returns, and the assertion fails rather than leaving the test
                            ' waiting.
                            If okOnReturn Then picker.cmdOK.PerformClick() Else picker.Close()
                        End Sub)
              End Sub)
        Dim picked As Collection = New SysaVo.Utility(app, doc, swLengthUnit_e.swMM).SelectObject(SysaVo.Utility.SelectionObject.Face, Nothing, False, False, False, "", 0, Nothing, Nothing)
        For Each picker In Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().ToList() : picker.Dispose() : Next
        Assert.True(okOnReturn)
        Assert.Same(top, picked(1))
    End Sub

    <Fact>
    Public Sub FacePickerClosedByTheUserPutsTheTransparencyPreferenceBack()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' Closing the picker without OK makes SelectObject return an empty collection. After that
        ' the host's select-through-transparency toggle is expected to be off.
        Later(Sub() Application.OpenForms.OfType(Of SysaVo.frmSelectFace)().Single().Close())
        Dim picked As Collection = New SysaVo.Utility(app, doc, swLengthUnit_e.swMM).SelectObject(SysaVo.Utility.SelectionObject.Face, Nothing, False, False, False, "", 0, Nothing, Nothing)
        Assert.Equal(0, picked.Count)
        Assert.False(app.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThroughTransparent))
    End Sub
End Class
