Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class FootprintMoveTests
    ''' <summary>
    ''' Member suffixes in the order Centres returns them, so index 0 is always the parent P.
    ''' </summary>
    Private Shared ReadOnly Ports As String() = {"P", "A", "T", "BHGroup1"}

    ''' <summary>A user's insert of the D03 footprint (metric or SAE by the unit) with the ID on the face at the point (m).</summary>
    Private Shared Sub Insert(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, id As String, face As Face2, x As Double, y As Double, z As Double)
        Dim mm As Boolean = unit = swLengthUnit_e.swMM
        Dim frm As New frmInsertCavity(app, doc, unit)
        ' The unit picks the SAE or metric library and footprint. OK on this form must open
        ' exactly one location form, which Single checks.
        Assert.Empty(Messages(Sub() frm.ShowForm()))
        frm.lstLibraryName.SelectedItem = If(mm, "Cartridge Valves (Metric)", "Cartridge Valves (SAE)")
        frm.lstCavityName.SelectedItem = If(mm, "D03 Footprint", "D03 Footprint (SAE)")
        frm.txtComponentID.Text = id
        Assert.Empty(Messages(Sub() frm.cmdOK.PerformClick()))
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().Single()
        ' The face pick at (x, y, z) in metres has to come before the location form's OK.
        Assert.Empty(Messages(Sub() CObj(doc).HostSelect(face, x, y, z)))
        Assert.Empty(Messages(Sub() loc.cmdOK.PerformClick()))
    End Sub

    ''' <summary>A part in the unit with footprint F1 on the top face at (50, -40) mm and F2 on face A.</summary>
    Private Shared Function TwoFootprints(ByRef app As SldWorksClass, unit As swLengthUnit_e) As ModelDoc2
        Dim doc As ModelDoc2 = MoveTests.Part(app, unit)
        Insert(app, doc, unit, "F1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)
        Insert(app, doc, unit, "F2", FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03)
        Return doc
    End Function

    ''' <summary>Model centres (in the unit) of the footprint's members, read back through CavityData.</summary>
    Private Shared Function Centres(app As SldWorksClass, doc As ModelDoc2, id As String, unit As swLengthUnit_e) As Double()()
        ' k is metres per unit. For example, 0.05 m reads as 50 in mm or 1.9685 in inches (0.05 /
        ' 0.0254, rounded to 4 decimals).
        Dim k As Double = If(unit = swLengthUnit_e.swMM, 0.001, 0.0254)
        Return Ports.Select(Function(port)
                                Dim cd As New CavityData(app, CObj(doc).FindFeature(id & "-" & port), doc, unit)
                                ' PrepareCavityForRead must succeed before the centre is read.
                                Assert.True(cd.PrepareCavityForRead)
                                Dim c As MathPoint = Nothing
                                Assert.True(cd.CavityCenterModelCord(c))
                                Return CType(c.ArrayData, Double()).Select(Function(v) Math.Round(v / k, 4)).ToArray()
                            End Function).ToArray()
    End Function

    ''' <summary>The centres shifted by (dx, dy) in the unit.</summary>
    Private Shared Function Shifted(c As Double()(), dx As Double, dy As Double) As Double()()
        ' Shifts x and y only and keeps z. The rounding to 4 decimals matches Centres, so equal
        ' positions compare equal.
        Return c.Select(Function(p) New Double() {Math.Round(p(0) + dx, 4), Math.Round(p(1) + dy, 4), p(2)}).ToArray()
    End Function

    <Fact>
    Public Sub OkOnTheParentMovesTheWholeFootprintInMmAndInch()
        For Each unit In {swLengthUnit_e.swMM, swLengthUnit_e.swINCHES}
            Dim app As SldWorksClass = Nothing
            Dim doc As ModelDoc2 = TwoFootprints(app, unit)
            Dim f1 = Centres(app, doc, "F1", unit), f2 = Centres(app, doc, "F2", unit)
            Dim frm As frmMove = MoveTests.Open(app, doc, CObj(doc).FindFeature("F1-P"), unit)
            ' The increments are in the part unit: (10, -5) mm, or (0.25, 0.5) inches.
            Dim d As Double() = If(unit = swLengthUnit_e.swMM, {10.0, -5.0}, {0.25, 0.5})
            frm.txtIncDistX.Text = CStr(d(0)) : frm.txtIncDistY.Text = CStr(d(1))
            Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
            Assert.Equal(Shifted(f1, d(0), d(1)), Centres(app, doc, "F1", unit))
            Assert.Equal(f2, Centres(app, doc, "F2", unit))
        Next
    End Sub

    <Fact>
    Public Sub TypingAMembersPlaceOnItsFaceMovesItsParentAndAllMembersByTheSameOffset()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app, swLengthUnit_e.swMM)
        Dim f1 = Centres(app, doc, "F1", swLengthUnit_e.swMM), f2 = Centres(app, doc, "F2", swLengthUnit_e.swMM)
        Dim frm As frmMove = MoveTests.Open(app, doc, CObj(CObj(doc).FindFeature("F1-A")).Faces(0), swLengthUnit_e.swMM)
        ' The form shows A's place on its face as (43.7, -28.9) mm. Typing (60, -20) is an offset
        ' of (60 - 43.7, -20 + 28.9) = (16.3, 8.9), which every F1 member takes.
        Assert.Equal({"43.7", "-28.9"}, {frm.txtDistX.Text, frm.txtDistY.Text})
        frm.txtDistX.Text = "60" : frm.txtDistY.Text = "-20"
        Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
        Assert.Equal(Shifted(f1, 16.3, 8.9), Centres(app, doc, "F1", swLengthUnit_e.swMM))
        Assert.Equal(f2, Centres(app, doc, "F2", swLengthUnit_e.swMM))
    End Sub

    <Fact>
    Public Sub AMemberWhoseParentWouldLeaveTheFaceClosesTheFormAndTheFootprintStays()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app, swLengthUnit_e.swMM)
        Dim f1 = Centres(app, doc, "F1", swLengthUnit_e.swMM)
        Dim frm As frmMove = MoveTests.Open(app, doc, CObj(doc).FindFeature("F1-A"), swLengthUnit_e.swMM)
        ' A -75 mm place would push the parent off its face. OK raises no message, disposes the
        ' form and leaves F1 where it was.
        frm.txtDistY.Text = "-75"
        Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
        Assert.True(frm.IsDisposed)
        Assert.Equal(f1, Centres(app, doc, "F1", swLengthUnit_e.swMM))
    End Sub

    <Fact>
    Public Sub ASuppressedMemberMovesWithItsFootprintAndStaysSuppressed()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = TwoFootprints(app, swLengthUnit_e.swMM)
        Dim f1 = Centres(app, doc, "F1", swLengthUnit_e.swMM)
        Dim t As Feature = CObj(doc).FindFeature("F1-T")
        ' F1-T is suppressed before the move.
        Assert.True(New LayoutVariables(app, doc).SuppressUnSuppressCavityOrFP(app, t, False))
        Dim frm As frmMove = MoveTests.Open(app, doc, CObj(doc).FindFeature("F1-P"), swLengthUnit_e.swMM)
        frm.txtIncDistX.Text = "-20"
        Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
        Assert.Equal(Shifted(f1, -20, 0), Centres(app, doc, "F1", swLengthUnit_e.swMM))
        ' After the whole footprint moves -20 mm in x, F1-T is still suppressed in the
        ' configuration.
        Assert.True(CBool(t.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, doc.GetConfigurationNames())(0)))
    End Sub
End Class
