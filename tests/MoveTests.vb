Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

''' <summary>
''' Tests of frmMove, which moves a placed cavity within the top face. Each test builds a fresh
''' block part with bolt holes and drives the form through its text boxes, its triad handles or its
''' change-origin button. It then checks the cavity centre read back through CavityData.
''' </summary>
Public Class MoveTests
    ''' <summary>A block part in the given unit (an inch part says so in its block attribute), the frame a window.</summary>
    Friend Shared Function Part(ByRef app As SldWorksClass, ByVal unit As swLengthUnit_e) As ModelDoc2
        ' NewPart fills the ByRef app, so callers pass an app variable that is still Nothing and
        ' use it afterwards.
        Dim doc As ModelDoc2 = NewPart(app)
        ' Gives the application frame the handle of a real window before any form is opened on it.
        CType(app.Frame(), FrameClass).Handle = New Form().Handle
        ' Only inch parts get the block attribute, so a millimetre part carries none and the unit
        ' shows in whether the attribute is there and holds "INCH".
        If unit = swLengthUnit_e.swINCHES Then
            Dim def As AttributeDef = app.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            def.AddParameter("UnitOfMeasurement", swParamType_e.swParamTypeString, 0, 0)
            def.Register()
            ' The instance is made on the part for all configurations, and its UnitOfMeasurement
            ' parameter is then set to "INCH".
            Dim att As SolidWorks.Interop.sldworks.Attribute = def.CreateInstance5(doc, Nothing, "VESTSWMDTOOLSBLOCKATTRIBUTESET", 0, swInConfigurationOpts_e.swAllConfiguration)
            CType(att.GetParameter("UnitOfMeasurement"), Parameter).SetStringValue2("INCH", swInConfigurationOpts_e.swAllConfiguration, "")
        End If
        Return doc
    End Function

    ''' <summary>A clearance bolt hole from the library at (x, y) on the top face, built by the engine.</summary>
    Private Shared Function Hole(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal id As String, ByVal x As Double, ByVal y As Double) As Feature
        ' Any unit other than millimetres takes the "Inch" library, the UNC group and the 5/16
        ' clearance hole.
        Dim mm As Boolean = unit = swLengthUnit_e.swMM
        Dim clib As New VESTDatabaseutility975.CavityLibrary(VESTReadCavityData975.Extensions.classes.LayoutVariables.LibraryPath, If(mm, "MM", "Inch"))
        Dim cav As VESTManifold975.Cavity = clib.GetSelectedCavity(If(mm, "Bolt Holes (Metric)", "Bolt Holes (UNC)"), If(mm, "M8 Clearance", "5/16 Clearance"), Nothing)
        ' x and y are model metres on the top face at z = 0; for example (0.03, -0.02) is (30,
        ' -20) mm.
        Dim pt As MathPoint = app.GetMathUtility().CreatePoint(New Double() {x, y, 0})
        ' The hole goes on the face whose normal is +Z, and building it must raise no message.
        Assert.Empty(Messages(Sub() Call New CavityByRevolution(app, doc, unit).CreateMountingHole(cav, FaceWithNormal(doc, 0, 0, 1), pt, id, 0, 0)))
        ' The engine names the feature with the ID plus "-BH", so H1 is found as "H1-BH".
        Return CObj(doc).FindFeature(id & "-BH")
    End Function

    ''' <summary>The cavity's centre read back through CavityData, in the top face's frame, in the unit.</summary>
    Private Shared Function Centre(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal name As String, ByVal unit As swLengthUnit_e) As Double()
        Dim cd As New VESTReadCavityData975.Extensions.classes.CavityData(app, CObj(doc).FindFeature(name), doc, unit)
        Assert.True(cd.PrepareCavityForRead)
        Dim c As MathPoint = Nothing
        ' CavityCenterModelCord fills c through its argument with the centre in model coordinates.
        cd.CavityCenterModelCord(c)
        Dim frame As New VESTCavityGraphics975.CoordinateSystem(app, doc)
        ' The top face's frame is built here so the centre can be taken into it through the
        ' inverse of its transformation.
        frame.GetCoordinateSystemFromFace(FaceWithNormal(doc, 0, 0, 1), Nothing, True)
        ' k is metres per unit: 0.001 for mm and 0.0254 for inch.
        Dim k As Double = If(unit = swLengthUnit_e.swMM, 0.001, 0.0254)
        Dim p As Double() = c.MultiplyTransform(frame.GetTransformation().Inverse()).ArrayData
        ' Rounding to four places lets inch values compare exactly; for example 0.07 m / 0.0254 =
        ' 2.75590... is read back as 2.7559.
        Return {Math.Round(p(0) / k, 4), Math.Round(p(1) / k, 4)}
    End Function

    ''' <summary>
    ''' Opens frmMove on either a picked Face2 or a Feature, and any other object fails the Feature
    ''' cast. The form is made and shown inside Messages, so showing it must raise no message.
    ''' </summary>
    Friend Shared Function Open(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal cavity As Object, ByVal unit As swLengthUnit_e) As frmMove
        Dim frm As frmMove = Nothing
        Assert.Empty(Messages(Sub()
                                  frm = If(TypeOf cavity Is Face2, New frmMove(CType(app, SldWorks), doc, CType(cavity, Face2), unit), New frmMove(CType(app, SldWorks), doc, CType(cavity, Feature), unit))
                                  frm.ShowForm()
                              End Sub))
        Return frm
    End Function

    <Fact>
    Public Sub OkMovesTheCavityToTheTypedDistancePlusIncrementInMmAndInch()
        ' The whole scenario runs once per unit, each time on a new part.
        For Each unit In {swLengthUnit_e.swMM, swLengthUnit_e.swINCHES}
            Dim app As SldWorksClass = Nothing
            Dim doc As ModelDoc2 = Part(app, unit)
            Dim feat As Feature = Hole(app, doc, unit, "H1", 0.03, -0.02)
            ' The second hole shows that OK moves only the cavity the form was opened on.
            Hole(app, doc, unit, "H2", 0.07, -0.05)
            Dim frm As frmMove = Open(app, doc, feat, unit)
            ' Each axis gets a distance and an increment, and the expected centre is their sum: mm
            ' 40 + 5 = 45 and -25 - 5 = -30, inch 1.5 + 0.25 = 1.75 and -1 - 0.5 = -1.5.
            Dim typed As Double() = If(unit = swLengthUnit_e.swMM, {40, 5, -25, -5}, {1.5, 0.25, -1, -0.5})
            frm.txtDistX.Text = CStr(typed(0)) : frm.txtIncDistX.Text = CStr(typed(1))
            frm.txtDistY.Text = CStr(typed(2)) : frm.txtIncDistY.Text = CStr(typed(3))
            Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
            Assert.Equal({typed(0) + typed(1), typed(2) + typed(3)}, Centre(app, doc, "H1-BH", unit))
            ' H2 must stay at (0.07, -0.05) m, which is 70, -50 mm or, rounded, 2.7559, -1.9685
            ' in.
            Assert.Equal(If(unit = swLengthUnit_e.swMM, {70.0, -50.0}, {2.7559, -1.9685}), Centre(app, doc, "H2-BH", unit))
        Next
    End Sub

    <Fact>
    Public Sub TheFormShowsTheCentreAndADragWritesThePointProjectedOnTheFaceAlongItsHandle()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = Part(app, swLengthUnit_e.swMM)
        Dim frm As frmMove = Open(app, doc, Hole(app, doc, swLengthUnit_e.swMM, "H1", 0.03, -0.02), swLengthUnit_e.swMM)
        ' The boxes open on the hole's centre, so 0.03, -0.02 m shows as 30 and -20 mm.
        Assert.Equal({"30", "-20"}, {frm.txtDistX.Text, frm.txtDistY.Text})
        ' The triad is the only manipulator in the view whose handler is
        ' swTriadManipHdlrMoveCavity.
        Dim triad As ManipulatorClass = CType(doc, PartDocClass).ViewManager.Manipulators.Single(Function(m) TypeOf m.Handler Is swTriadManipHdlrMoveCavity)
        ' Handle 0 takes both in-plane coordinates of the dragged point and drops its 0.01 off the
        ' face, giving 50, -30.
        triad.HostDrag(0, 0.05, -0.03, 0.01)
        Assert.Equal({"50", "-30"}, {frm.txtDistX.Text, frm.txtDistY.Text})
        ' Handle 1 changes only X: 0.06 becomes 60, and Y stays -30 although the drag point has
        ' -0.07.
        triad.HostDrag(1, 0.06, -0.07, 0)
        Assert.Equal({"60", "-30"}, {frm.txtDistX.Text, frm.txtDistY.Text})
        ' Handle 2 changes only Y: -0.04 becomes -40, and X stays 60.
        triad.HostDrag(2, 0.02, -0.04, 0)
        Assert.Equal({"60", "-40"}, {frm.txtDistX.Text, frm.txtDistY.Text})
        Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
        Assert.Equal({60.0, -40.0}, Centre(app, doc, "H1-BH", swLengthUnit_e.swMM))
    End Sub

    <Fact>
    Public Sub AfterChangeOriginTheDistancesAreFromTheNewOrigin()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = Part(app, swLengthUnit_e.swMM)
        Dim feat As Feature = Hole(app, doc, swLengthUnit_e.swMM, "H1", 0.03, -0.02)
        ' This time the form is opened on the hole's first face rather than on its feature.
        Dim frm As frmMove = Open(app, doc, CObj(feat).Faces(0), swLengthUnit_e.swMM)
        ' This is queued before the click so it can fill in and confirm the frmChangeOrigin form
        ' that the click opens, and that form must be the only one of its type open.
        Later(Sub()
                  Dim origin As frmChangeOrigin = Application.OpenForms.OfType(Of frmChangeOrigin)().Single()
                  origin.txtX.Text = "10" : origin.txtY.Text = "-5"
                  origin.cmdOK.PerformClick()
              End Sub)
        Assert.Empty(Messages(Sub() frm.cmdChangeOrigin.PerformClick()))
        ' Distances are now measured from the new origin: 30 - 10 = 20 and -20 - (-5) = -15.
        Assert.Equal({"20", "-15"}, {frm.txtDistX.Text, frm.txtDistY.Text})
        frm.txtDistX.Text = "30" : frm.txtDistY.Text = "-30"
        Assert.Empty(Messages(Sub() frm.cmdOk.PerformClick()))
        ' The typed values count from the new origin, so the centre lands at 10 + 30 = 40 and -5 -
        ' 30 = -35 in part terms.
        Assert.Equal({40.0, -35.0}, Centre(app, doc, "H1-BH", swLengthUnit_e.swMM))
    End Sub

    <Fact>
    Public Sub ANonNumericOrOffTheFaceDistanceIsRefusedAndTheCavityStays()
        ' Expected message texts are taken from the resource strings rather than written out.
        Dim res As New VestLocalization.ResManager()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = Part(app, swLengthUnit_e.swMM)
        Dim frm As frmMove = Open(app, doc, Hole(app, doc, swLengthUnit_e.swMM, "H1", 0.03, -0.02), swLengthUnit_e.swMM)
        ' One distance box and one increment box must each refuse a non-numeric entry. Each box is
        ' restored before the next, so only one value is bad at a time.
        For Each box In {frm.txtDistX, frm.txtIncDistY}
            Dim old As String = box.Text
            box.Text = "abc"
            Assert.Equal({res.GetString("PleaseEnterANumericValue")}, Messages(Sub() frm.cmdOk.PerformClick()))
            box.Text = old
        Next
        ' A Y distance of 25 mm puts the centre beyond the block face, so OK must refuse with
        ' exactly that message.
        frm.txtDistY.Text = "25"
        Assert.Equal({res.GetString("TheCavityCouldNotBeMovedBeyondTheBlockFace")}, Messages(Sub() frm.cmdOk.PerformClick()))
        ' After both kinds of refusal the hole is still at its original 30, -20.
        Assert.Equal({30.0, -20.0}, Centre(app, doc, "H1-BH", swLengthUnit_e.swMM))
    End Sub
End Class
