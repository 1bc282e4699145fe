Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports NorveTro
Imports Xunit

Public Class ConnectCavitiesTests
    ''' <summary>
    ''' These are localised texts, so the expected messages match whatever strings the resource
    ''' manager returns.
    ''' </summary>
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>Puts a library cavity into the part through the insert dialogs: the face pick at the point (metres).</summary>
    Friend Shared Function Insert(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal libName As String, ByVal cavName As String,
                                  ByVal id As String, ByVal face As Face2, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Feature
        ' The returned messages are dropped. The result is whatever feature the document added
        ' last, so callers depend on the insert actually adding one.
        InsertCavity(app, doc, unit, libName, cavName, id, face, x, y, z)
        Return CType(doc.Extension.GetLastFeatureAdded, Feature)
    End Function

    ''' <summary>The cavity as read back through CavityData.</summary>
    Friend Shared Function Data(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal f As Feature, Optional ByVal unit As swLengthUnit_e = swLengthUnit_e.swMM) As CavityData
        ' The getters are only read after PrepareCavityForRead returns True, and the assertion
        ' makes that a precondition of every use.
        Dim d As New CavityData(app, f, doc, unit)
        Assert.True(d.PrepareCavityForRead)
        Return d
    End Function

    Friend Shared Function Center(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal f As Feature) As Double()
        Dim p As MathPoint = Nothing
        ' CavityCenterModelCord fills p through its argument. Its ArrayData is x, y, z in model
        ' coordinates, in metres as the SolidWorks API uses them.
        Assert.True(Data(app, doc, f).CavityCenterModelCord(p))
        Return CType(p.ArrayData, Double())
    End Function

    ''' <summary>The command's dialog with the connecting cavity picked in the part.</summary>
    Private Shared Function Open(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal connecting As Feature, ByVal shown As List(Of String)) As frmConnectCavities
        ' The form must be shown before the selection, so that the pick reaches it as the
        ' connecting cavity. Both run inside Messages, so any prompt is collected into shown.
        Dim frm As frmConnectCavities = frmConnectCavities.GetInstance(app, doc, unit)
        shown.AddRange(Messages(Sub()
                                    frm.showForm()
                                    CObj(doc).HostSelect(connecting, 0, 0, 0)
                                End Sub))
        Return frm
    End Function

    Private Shared Sub Pick(ByVal doc As ModelDoc2, ByVal cavity As Feature, ByVal shown As List(Of String))
        ' Which slot the pick fills, cavity 1 or cavity 2, follows from the form's state. The
        ' tests tick chkConnectingCavity2 before picking cavity 2.
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(cavity, 0, 0, 0)))
    End Sub

    Private Shared Sub Done(ByVal frm As frmConnectCavities)
        ' A successful OK closes the form, so Cancel is pressed only when the form is still open,
        ' and any prompt from it is dropped.
        If Application.OpenForms.OfType(Of frmConnectCavities).Any() Then Messages(Sub() frm.cmdCancel.PerformClick())
    End Sub

    <Fact>
    Public Sub OkMovesAndDeepensTheCavityToMeetTheChosenPortOfCavity1()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim v1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)
        ' H1 is drilled from the +Y face (face A) at y = 0, toward V1, whose centre lies at y =
        ' −0.04.
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", FaceWithNormal(doc, 0, 1, 0), 0.045, 0, -0.025)
        Dim shown As New List(Of String)
        Dim frm As frmConnectCavities = Open(app, doc, swLengthUnit_e.swMM, h1, shown)
        Pick(doc, v1, shown)
        ' Choosing the port makes the form recompute the target position and the drill diameter
        ' shown below.
        shown.AddRange(Messages(Sub() frm.ComboConnectingCavity1Port.SelectedItem = "2"))
        ' The form aims at port 2 of V1: on V1's axis, 20 mm below the 1 mm spot face, port diameter 10.
        Assert.Equal({"50", "21", "10"}, {frm.txtXVal.Text, frm.txtYVal.Text, frm.txtDrillDiameter.Text})
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))

        Assert.Empty(shown)
        Assert.False(Application.OpenForms.OfType(Of frmConnectCavities).Any())
        Dim c As Double() = Center(app, doc, h1), v As Double() = Center(app, doc, v1)
        ' On face A the form's Y runs down the model Z axis. V1 is drilled from z = 0, so Y 21
        ' puts H1 at z = v(2) − 0.021, and y stays 0 on the face.
        Assert.Equal({v(0), 0, v(2) - 0.021}, c, New Tolerance)
        ' Deep enough to reach V1's axis from face A.
        Assert.Equal({"10", "40"}, {Data(app, doc, h1).GetDrillDia, Data(app, doc, h1).GetDrillDepth})
        ' The last undo record is named after the command.
        Assert.Equal("Connect to Cavity", CStr(CObj(doc).UndoRecords(CObj(doc).UndoRecords.Count - 1)))
    End Sub

    <Fact>
    Public Sub OkRedefinesTheHoleInThePartToTheDrillItRecords()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5", "V3", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 6", "H1", FaceWithNormal(doc, 0, 1, 0), 0.045, 0, -0.025)
        Dim shown As New List(Of String)
        Dim frm As frmConnectCavities = Open(app, doc, swLengthUnit_e.swMM, h1, shown)
        ' The cavity is found by its feature name, which is its ID plus the -CV suffix.
        Pick(doc, CType(doc.FeatureByName("V3-CV"), Feature), shown)
        shown.AddRange(Messages(Sub() frm.ComboConnectingCavity1Port.SelectedItem = "3"))
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))

        Assert.Empty(shown)
        ' Port 3 (8 mm) on V3's axis, 40 mm from face A: the data and the hole agree.
        Assert.Equal({"8", "40"}, {Data(app, doc, h1).GetDrillDia, Data(app, doc, h1).GetDrillDepth})
        Dim el As AdvancedHoleElementDataClass = CType(h1, AdvancedHoleFeatureClass).Elements.Single()
        ' The feature's single element holds the same 8 and 40 mm, given in metres.
        Assert.Equal({0.008, 0.04}, {el.Diameter, el.BlindDepth}, New Tolerance)
    End Sub

    <Fact>
    Public Sub WithTwoCavitiesInInchesTheHoleReachesBothAndCavity2IsDeepenedToMeetIt()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        ' Metres per inch: the insert points are given in metres, while the form's values are in
        ' inches.
        Const inch As Double = 0.0254
        Dim v1 As Feature = Insert(app, doc, swLengthUnit_e.swINCHES, "Cartridge Valves (SAE)", "CV 2-Way 7/8-14 UNF", "V1", FaceWithNormal(doc, 0, 0, 1), 1.2 * inch, -1.6 * inch, 0)
        ' V2 is drilled from the −X face at x = 0, at y = −2.4 in, so it crosses H1's path.
        Dim v2 As Feature = Insert(app, doc, swLengthUnit_e.swINCHES, "Drill Holes", "DH 5/16", "V2", FaceWithNormal(doc, -1, 0, 0), 0, -2.4 * inch, -0.83 * inch)
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swINCHES, "Drill Holes", "DH 5/16", "H1", FaceWithNormal(doc, 0, 1, 0), 1.1 * inch, 0, -0.5 * inch)
        Dim shown As New List(Of String)
        Dim frm As frmConnectCavities = Open(app, doc, swLengthUnit_e.swINCHES, h1, shown)
        Pick(doc, v1, shown)
        shown.AddRange(Messages(Sub() frm.ComboConnectingCavity1Port.SelectedItem = "2"))
        ' Ticking the second box makes the next pick fill cavity 2.
        frm.chkConnectingCavity2.Checked = True
        Pick(doc, v2, shown)
        ' The form's values, in inches, are read before OK so they can be compared with where H1
        ' ends up.
        Dim x As Double = CDbl(frm.txtXVal.Text), y As Double = CDbl(frm.txtYVal.Text)
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))

        Assert.Empty(shown)
        Dim c As Double() = Center(app, doc, h1), c1 As Double() = Center(app, doc, v1), c2 As Double() = Center(app, doc, v2)
        ' The centre is the one the form showed (face A: X along X, Y down), on V1's axis.
        Assert.Equal({x * inch, 0, -y * inch}, c, New Tolerance)
        Assert.Equal(c1(0), c(0), 6)
        ' H1 runs past V2's axis; V2 now runs past H1's axis.
        Dim h1Depth As Double = CDbl(Data(app, doc, h1, swLengthUnit_e.swINCHES).GetDrillDepth) * inch
        Dim v2Depth As Double = CDbl(Data(app, doc, v2, swLengthUnit_e.swINCHES).GetDrillDepth) * inch
        ' H1 runs from y = 0 toward −y, so V2's axis lies −c2(1) deep; up to 3 mm beyond that is
        ' allowed.
        Assert.InRange(h1Depth, -c2(1), -c2(1) + 0.003)
        ' V2 runs from x = 0 along +x, so H1's axis lies c(0) deep.
        Assert.InRange(v2Depth, c(0), c(0) + 0.003)
    End Sub

    <Fact>
    Public Sub Cavity2AloneIsWrittenBackLikeCavity1()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim v2 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "V2", FaceWithNormal(doc, -1, 0, 0), 0, -0.06, -0.021)
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", FaceWithNormal(doc, 0, 1, 0), 0.025, 0, -0.03)
        ' Handed over as the command does with a cavity chosen beforehand.
        Dim frm As frmConnectCavities = frmConnectCavities.GetInstance(app, doc, swLengthUnit_e.swMM)
        Dim shown As List(Of String) = Messages(Sub()
                                                    frm.showForm()
                                                    frm.ConnectingCavity = h1
                                                    frm.ProcessSelectedCavity()
                                                End Sub)
        frm.chkConnectingCavity2.Checked = True
        Pick(doc, v2, shown)
        ' With no cavity 1 chosen, cavity 2's port combo shows port 1, and OK is enabled by cavity
        ' 2 alone.
        Assert.Equal("1", frm.ComboConnectingCavity2Port.Text)
        Assert.True(frm.cmdOK.Enabled)
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))

        Assert.Empty(shown)
        ' H1 moves to z = −0.021, the height of V2's axis.
        Assert.Equal(-0.021, Center(app, doc, h1)(2), 6)
        ' The rank from cavity 2's port (a drill hole without rank: 3) is stored on the moved cavity.
        Assert.Equal(3, Data(app, doc, h1).GetPortRank(1))
    End Sub

    <Fact>
    Public Sub OkWithoutDrillDiameterOrPortSaysSoAndMovesNothing()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim v1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)
        Dim v3 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5", "V3", FaceWithNormal(doc, 0, 0, 1), 0.02, -0.04, 0)
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", FaceWithNormal(doc, 0, 1, 0), 0.045, 0, -0.025)
        Dim shown As New List(Of String)
        Dim frm As frmConnectCavities = Open(app, doc, swLengthUnit_e.swMM, h1, shown)
        Pick(doc, v1, shown)
        shown.AddRange(Messages(Sub() frm.ComboConnectingCavity1Port.SelectedItem = "2"))
        frm.txtDrillDiameter.Text = ""
        ' An empty drill diameter is refused before anything moves.
        Assert.Equal({Res.GetString("InvalidDrillDiameterPleaseEnterAValidDiameter")}, Messages(Sub() frm.cmdOK.PerformClick()))
        ' Another cavity 1 is picked: its port list starts without a choice.
        frm.txtDrillDiameter.Text = "8"
        ' Re-ticking cavity 1 makes the next pick replace it.
        frm.chkConnectingCavity1.Checked = True
        Pick(doc, v3, shown)
        ' A new cavity 1 leaves its port combo without a choice.
        Assert.Equal("", frm.ComboConnectingCavity1Port.Text)
        Assert.Equal({Res.GetString("NoPortSelectedSelectTheConnectingPortOnTheCavity")}, Messages(Sub() frm.cmdOK.PerformClick()))

        Assert.Empty(shown)
        ' H1 is still at the point where it was inserted.
        Assert.Equal({0.045, 0, -0.025}, Center(app, doc, h1), New Tolerance)
        ' The form is still open after the refused OKs, so Done cancels it.
        Done(frm)
    End Sub

    <Fact>
    Public Sub DiameterAtADepthBelowTheCavityIsZero()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim cv As CavityData = Data(app, doc, Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        ' Depths are in the unit the data was read in (mm). Depth 1 lies in the spot face, and 55
        ' lies below the cavity's bottom, where the diameter is 0.
        Assert.True(EnumAndConst.GetCavityDiaAtDepth(cv, 1) > 0)
        Assert.Equal(0.0, EnumAndConst.GetCavityDiaAtDepth(cv, 55))
    End Sub

    <Fact>
    Public Sub PicksOfTheSameCavityTwiceOrAParallelOneAreRefused()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim v1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0)
        Dim v4 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "V4", FaceWithNormal(doc, 0, -1, 0), 0.02, -0.08, -0.03)
        Dim h1 As Feature = Insert(app, doc, swLengthUnit_e.swMM, "Drill Holes", "DH 8", "H1", FaceWithNormal(doc, 0, 1, 0), 0.045, 0, -0.025)
        Dim shown As New List(Of String)
        Dim frm As frmConnectCavities = Open(app, doc, swLengthUnit_e.swMM, h1, shown)
        Pick(doc, v1, shown)
        Assert.Empty(shown)
        ' V1 again as cavity 2.
        frm.chkConnectingCavity2.Checked = True
        ' Picking V1 again, this time as cavity 2, is refused with exactly one message.
        Pick(doc, v1, shown)
        Assert.Single(shown)
        ' Only the start of the message is compared.
        Assert.StartsWith(Res.GetString("SelectedCavityIsSameAsCavity"), shown(0))
        ' A refused pick fills no ports.
        Assert.Empty(frm.ComboConnectingCavity2Port.Items)
        ' V4 is drilled from the opposite face, along H1's axis.
        shown.Clear()
        ' Cavity 2 is ticked again before the next pick.
        frm.chkConnectingCavity2.Checked = True
        ' V4 runs along y like H1, from the −Y face at y = −0.08, so the two axes are parallel.
        Pick(doc, v4, shown)
        Assert.Equal({Res.GetString("CannotConnectParallelCavities") & " " & Res.GetString("SelectAnotherCavity")}, shown)
        Done(frm)
    End Sub

    ''' <summary>Compares coordinates to a micrometre.</summary>
    Friend Class Tolerance
        Implements IEqualityComparer(Of Double)
        ''' <summary>
        ''' Differences under 1e-6 m count as equal.
        ''' </summary>
        Public Overloads Function Equals(a As Double, b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(a - b) < 0.000001
        End Function
        ''' <summary>
        ''' Every value hashes to 0, so values within the tolerance never land in different buckets
        ''' and Equals alone decides.
        ''' </summary>
        Public Overloads Function GetHashCode(o As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class
End Class
