Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTDatabaseutility975
Imports VESTReadCavityData975.Extensions.classes
Imports Xunit

''' <summary>The rules of the maker's libraries that the jobs rest on.</summary>
Public Class MakerLibraryTests
    ''' <summary>
    ''' The path is read once from the settings, so every test uses the same library folder.
    ''' </summary>
    Private Shared ReadOnly LibraryPath As String = VESTMDToolsSettings975.Settings.LibraryPath

    <Fact>
    Public Sub ACavityStructureWrittenToItsStringReadsBackEqual()
        Dim written As New CCavityStructure With {.CavityName = "CV 2-Way", .ComponentID = "V1", .CavityType = "CV", .Port1NetName = "P"}
        written.SetCircleDia(0, "28")
        written.SetCircleDepth(3, "41.5")
        written.SetAddedOperation(2, New CCavityStructure.AddedOperation With {.StepIndex = 4, .OperationType = CCavityStructure.OpType.sDrill})
        Dim read As New CCavityStructure()
        ' SetFromString must accept what GetString wrote. The second GetString must match the
        ' first exactly, so every field survives the round trip, including the depth at index 3
        ' and operation slot 2's step index.
        Assert.True(read.SetFromString(written.GetString()))
        Assert.Equal(written.GetString(), read.GetString())
        Assert.Equal("41.5", read.GetCircleDepth(3))
        Assert.Equal(4, read.GetAddedOperation(2).StepIndex)
    End Sub

    <Fact>
    Public Sub TheLibraryListsItsLibrariesAndCavitiesInMmAndInch()
        For Each unit As String In {"MM", "Inch"}
            Dim library As New CavityLibrary(LibraryPath, unit)
            Dim names() As String = Nothing
            library.PopulateLibraryName(names)
            Assert.Contains("Drill Holes", names)
            Assert.Contains("Orifice Plugs", names)
            Dim cavities() As String = Nothing
            library.PopulateCavityList("Drill Holes", cavities)
            ' Drill Holes must hold at least three cavities in each unit.
            Assert.True(cavities.Length >= 3)
            Dim related() As VESTManifold975.Cavity = Nothing
            Dim drill As VESTManifold975.Cavity = library.GetSelectedCavity("Drill Holes", cavities(0), related)
            Assert.Equal(cavities(0), drill.CavityName)
            ' The first drill's step 0 diameter must convert to a positive number in both units.
            Assert.True(CDbl(drill.GetCircleDia(0)) > 0)
            ' The connection is closed on each pass before the library is opened in the next unit.
            library.CloseConn()
        Next
    End Sub

    <Fact>
    Public Sub LibrariesAndCavitiesAreFilteredByPortsAndFootprints()
        Dim library As New CavityLibrary(LibraryPath, "MM")
        ' A port count of 3 leaves only the 3-way valve in the metric cartridge library.
        Dim threePorts() As String = library.GetCavitiesInALibrary("Cartridge Valves (Metric)", False, 3, True, "")
        Assert.Equal({"CV 3-Way M22x1.5"}, threePorts)
        Assert.DoesNotContain("D03 Footprint", library.GetCavitiesInALibrary("Cartridge Valves (Metric)", False, 0, True, ""))
        ' The second argument decides whether footprints appear: False hides D03 and True lists
        ' it.
        Assert.Contains("D03 Footprint", library.GetCavitiesInALibrary("Cartridge Valves (Metric)", True, 0, True, ""))
        ' Drill Holes is expected to hold no cavity besides BH and DH kinds.
        Assert.False(library.IfLibraryContainsCavityExceptBHAndDH("Drill Holes", False, False))
    End Sub

    <Fact>
    Public Sub TheToolListHoldsToolsOfOneTypeWithinTheRangeInDiameterOrder()
        Dim tools As New ToolLibrary(LibraryPath, "MM")
        Dim list() As String = Nothing
        ' Only mill cutters between 15 and 35 mm are asked for.
        tools.GetToolsList(ToolLibrary.VestToolType.VestMillCutter, 15, 35, list)
        ' Each entry splits on ';' with the diameter first.
        Dim diameters = list.Select(Function(t) CDbl(t.Split(";"c)(0))).ToList()
        ' The diameters come back in ascending order.
        Assert.Equal({20.0, 25.0, 32.0, 34.0}, diameters)
        tools.GetToolsList(ToolLibrary.VestToolType.VestMillCutter, 1000, 2000, list)
        ' With no tool in range the list is set to Nothing rather than to an empty array.
        Assert.Null(list)
    End Sub

    <Fact>
    Public Sub LengthsAndAnglesConvertBetweenTheUserUnitAndTheInternalUnit()
        Dim util As New Utility()
        ' 12.5 mm becomes 0.0125 m.
        Assert.Equal(0.0125, util.ChangeValueInInternalUnit("12.5", swLengthUnit_e.swMM), 9)
        ' The fraction "3/8" becomes 0.375 × 0.0254 = 0.009525 m.
        Assert.Equal(0.009525, util.ChangeValueInInternalUnit("3/8", swLengthUnit_e.swINCHES), 9)
        ' The mixed number "1-3/4" is 1.75 in, and converting there and back returns 1.75.
        Assert.Equal(1.75, util.GetValueFromInternalUnit(util.ChangeValueInInternalUnit("1-3/4", swLengthUnit_e.swINCHES), swLengthUnit_e.swINCHES), 9)
        ' 90 deg becomes π/2 rad, and π/4 rad reads back as 45 deg.
        Assert.Equal(Math.PI / 2, util.ChangeValueInInternalUnitAngle(90, swAngleUnit_e.swDEGREES), 9)
        Assert.Equal(45.0, util.GetValueFromInternalUnitAngle(Math.PI / 4, swAngleUnit_e.swDEGREES), 9)
    End Sub
End Class
