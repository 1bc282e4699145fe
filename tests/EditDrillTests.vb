Imports NorveTro
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes
Imports VestLocalization
Imports Xunit

''' <summary>Jobs 2 and 3: edit a cavity (the tool picker and the step stretch behind the edit form) and add a drill.</summary>
Public Class EditDrillTests
    ''' <summary>
    ''' Localised texts for the expected messages.
    ''' </summary>
    Private Shared ReadOnly Res As New ResManager()

    ''' <summary>The Add Drill dialog on the cavity, as the select-cavity command opens it, with the user's input; returns the messages shown.</summary>
    Private Shared Function AddDrill(app As SldWorksClass, doc As ModelDoc2, name As String, unit As swLengthUnit_e, dia As String, depth As String,
                                     Optional tool As String = "DR", Optional ByRef form As frmAddDrill = Nothing) As List(Of String)
        ' The dialog is built directly on the feature, as the command does, and the messages from
        ' ShowForm are kept.
        Dim frm As New frmAddDrill(app, doc, CObj(doc).FindFeature(name), unit)
        ' The dialog is handed back through the ByRef argument, so a test can check or close a
        ' dialog that stayed open.
        form = frm
        Dim shown As List(Of String) = Messages(Sub() frm.ShowForm())
        shown.AddRange(Messages(Sub()
                                    frm.TextDia.Text = dia
                                    frm.TextDepth.Text = depth
                                    ' The typed tool name becomes the added operation's machine
                                    ' tool.
                                    frm.TextMSToolName.Text = tool
                                    frm.cmdOK.PerformClick()
                                End Sub))
        Return shown
    End Function

    Private Shared Function TipLength(dia As Double, angle As Double) As Double
        ' This is the cone length of a drill point: the radius over the tangent of the angle,
        ' rounded to 4 places. For example, 10 at 59° gives 5 / 1.6643 = 3.0043.
        Return Math.Round(dia / 2 / Math.Tan(angle * Math.PI / 180), 4)
    End Function

    ''' <summary>The diameters frmTool lists, top to bottom.</summary>
    Private Shared Function Listed(ByVal tool As frmTool) As String()
        ' Column 1 holds the diameter text.
        Return tool.dataGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
    End Function

    <Fact>
    Public Sub TheToolPickerListsDrillsBelowTheLimitAndReturnsThePickedOne()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim tool As New frmTool(app, swLengthUnit_e.swMM, 2)
        Dim shown() As String = Nothing
        ' The action is queued with Later because showToolDialog blocks until the dialog closes.
        ' Once it runs, it reads the rows, selects one and presses OK.
        Later(Sub()
                  shown = Listed(tool)
                  tool.dataGridView.ClearSelection()
                  ' Row 2 of the list 5, 6, 6.8, 8, 8.5 is 6.8.
                  tool.dataGridView.Rows(2).Selected = True
                  tool.cmdOK.PerformClick()
              End Sub)
        Dim dia As String = "8"
        ' All five listed diameters lie between the bounds 0 and 10. dia goes in as 8 and comes
        ' back as the picked row's diameter.
        tool.showToolDialog(0, 10, dia)
        Assert.Equal({"5", "6", "6.8", "8", "8.5"}, shown)
        Assert.Equal("6.8", dia)
    End Sub
    <Fact>
    Public Sub APresetFlatBottomChoiceListsFlatBottomDrillsInInch()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim tool As New frmTool(app, swLengthUnit_e.swINCHES, 2)
        ' This is set before the dialog opens, so the list shows flat-bottom drills.
        tool.optFlatBottom.Checked = True
        Dim shown() As String = Nothing
        Later(Sub()
                  shown = Listed(tool)
                  tool.dataGridView.ClearSelection()
                  tool.dataGridView.Rows(1).Selected = True
                  tool.cmdOK.PerformClick()
              End Sub)
        Dim dia As String = ""
        ' Inch sizes are listed up to 0.5, and row 1 is 0.3125.
        tool.showToolDialog(0, 0.5, dia)
        Assert.Equal({"0.25", "0.3125", "0.375"}, shown)
        Assert.Equal("0.3125", dia)
        ' The dialog still reports the flat-bottom choice after it has closed.
        Assert.True(tool.IsFlatBottomDrillSelected)
    End Sub

    <Fact>
    Public Sub SpotCuttersMustBeWiderThanTheStepAndTheIncomingDiameterIsPreselected()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim tool As New frmTool(app, swLengthUnit_e.swINCHES, 1)
        Dim shown() As String = Nothing
        Later(Sub()
                  shown = Listed(tool)
                  ' The test selects no row and presses OK; the incoming 1.25 is preselected, so
                  ' it is what comes back.
                  tool.cmdOK.PerformClick()
              End Sub)
        Dim dia As String = "1.25"
        ' The lower bound 0.75 is the step's diameter, and only cutters wider than it are listed.
        tool.showToolDialog(0.75, 0, dia)
        Assert.Equal({"1", "1.25", "1.375"}, shown)
        Assert.Equal("1.25", dia)
    End Sub

    <Fact>
    Public Sub NoToolInRangeOrNoRowPickedIsSaidAndNothingComesBack()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim dia As String = "3"
        ' No drill lies below 4 mm, so a message is shown instead of the dialog, and dia is
        ' cleared.
        Dim shown As List(Of String) = Messages(Sub() Call New frmTool(app, swLengthUnit_e.swMM, 2).showToolDialog(0, 4, dia))
        Assert.Equal({Res.GetString("DrillToolDataIsNotAvailable")}, shown)
        Assert.Equal("", dia)

        Dim tool As New frmTool(app, swLengthUnit_e.swMM, 2)
        Later(Sub()
                  tool.dataGridView.ClearSelection()
                  ' OK with no row selected is refused with a message; Cancel then closes the
                  ' dialog, and dia stays empty.
                  tool.cmdOK.PerformClick()
                  tool.cmdCancel.PerformClick()
              End Sub)
        dia = ""
        shown = Messages(Sub() tool.showToolDialog(0, 10, dia))
        Assert.Equal({Res.GetString("SelectATool")}, shown)
        Assert.Equal("", dia)
    End Sub

    <Fact>
    Public Sub TheStretchDialogTakesTheNewStepDepthAndRefusesANonNumberOrAShallowerOne()
        ' MinStepDepth 20 is the floor; changeDepthVal 25 is the starting value and is overwritten
        ' on OK.
        Dim dialog As New StretchStep With {.StepIndex = 2, .MinStepDepth = 20, .changeDepthVal = 25, .DialogCaption = "Stretch"}
        Dim result As DialogResult
        Later(Sub()
                  ' "abc" is not a number and 15 is not above 20, so both are refused; 32.5 is
                  ' accepted and closes the dialog.
                  For Each typed As String In {"abc", "15", "32.5"}
                      dialog.txtDelta.Text = typed
                      dialog.btnOK.PerformClick()
                  Next
              End Sub)
        Dim shown As List(Of String) = Messages(Sub() result = dialog.ShowDialog())
        ' The floor is appended to the message as " 20.".
        Assert.Equal({Res.GetString("PleaseEnterANumericValue"), Res.GetString("ValueShouldBeGreaterThan") & " 20."}, shown)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(32.5, dialog.changeDepthVal)
    End Sub

    <Fact>
    Public Sub TheStretchFindsTheCavitysPortsAndItsBottomPortFromTheStepsCopy()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5", "V3", FaceWithNormal(doc, 0, 0, 1), 0.05, -0.04, 0))
        Dim data As CavityData = Read(app, doc, "V3-CV", swLengthUnit_e.swMM)
        ' The copy StretchStep works on: type, steps and port sizes, as it takes them from the edit form.
        Dim copy As New VESTManifold975.Cavity With {.CavityType = data.CavityType}
        ' Steps 0 to 12 (step 12 being the drill) and ports 1 to 3 are copied, so the port search
        ' reads the same values the cavity holds.
        For i As Short = 0 To 12
            copy.SetCircleDia(i, data.GetCircleDia(i)) : copy.SetCircleDepth(i, data.GetCircleDepth(i)) : copy.SetCircleAngle(i, data.GetCircleAngle(i))
        Next
        For i As Short = 1 To 3
            copy.SetPortDia(i, data.GetPortDiameter(i)) : copy.SetPortDepth(i, data.GetPortDepth(i))
        Next
        Dim ports As Collection = Nothing
        Dim stretch As New StretchStepFunctions With {.CavityDataToStretch = data}
        ' GetCavityPorts fills ports through its argument; each port records the steps it spans
        ' and whether it is the bottom port.
        stretch.GetCavityPorts(copy, ports)
        Dim found = ports.Cast(Of StretchStepFunctions.CavityPort)().Select(Function(p) $"{p.Index}:{p.StartStepIndex}-{p.EndStepIndex}:{p.isBottomPort}")
        ' Port 1 has no diameter: it is the bottom one (at 45, in the drill, step 12), listed last; port 3
        ' (8 at 21), the top port, lies in step 2 and port 2 (10 at 31) in step 3.
        Assert.Equal({"3:2-2:False", "2:3-3:False", "1:12-12:True"}, found)
    End Sub
    <Fact>
    Public Sub ADrillIsAddedToTwoCavitiesInMmAndInch()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swINCHES, "Drill Holes", "DH 5/16", "D2", FaceWithNormal(doc, 0, 1, 0), 0.05, 0, -0.03))

        ' V1 in mm and D2 in inches each take a drill with no message.
        Assert.Empty(AddDrill(app, doc, "V1-CV", swLengthUnit_e.swMM, "10", "45", "DR10"))
        Assert.Empty(AddDrill(app, doc, "D2-DH", swLengthUnit_e.swINCHES, "0.25", "1.5", "DR1/4"))

        ' A drill narrower than the bottom one becomes the new bottom step (12), its depth given to the tip.
        Dim cv As CavityData = Read(app, doc, "V1-CV", swLengthUnit_e.swMM)
        ' 45 − 3.0043 = 41.9957: the step's depth is the given depth less the tip.
        Assert.Equal({"10", CStr(45 - TipLength(10, 59))}, {cv.GetCircleDia(12), cv.GetCircleDepth(12)})
        ' The drill becomes operation 1, with its diameter referring to step 12. The existing
        ' operations move down one place, so Tap ends up at 5.
        Assert.Equal({"DRILL", "DR10", "$STEP12"}, {cv.GetMachineOperation(1), cv.GetMachineTool(1), cv.GetMachineDia(1)})
        Assert.Equal("Tap", cv.GetMachineOperation(5))
        Assert.Equal(12, cv.GetAddedOperation(1).StepIndex)
        Dim dh As CavityData = Read(app, doc, "D2-DH", swLengthUnit_e.swINCHES)
        ' 0.25 in at 59° gives 0.125 / 1.6643 = 0.0751, so the step is 1.4249 deep.
        Assert.Equal({"0.25", CStr(1.5 - TipLength(0.25, 59))}, {dh.GetCircleDia(12), dh.GetCircleDepth(12)})
        Assert.Equal("DR1/4", dh.GetMachineTool(1))
        ' The holes in the part end in the new drills.
        Assert.Equal(0.01, CType(CObj(doc).FindFeature("V1-CV"), AdvancedHoleFeatureClass).Elements.Last().Diameter, 6)
        ' 0.25 in is 0.00635 m.
        Assert.Equal(0.00635, CType(CObj(doc).FindFeature("D2-DH"), AdvancedHoleFeatureClass).Elements.Last().Diameter, 6)
    End Sub
    <Fact>
    Public Sub AWiderDrillBecomesAMiddleStepAndTheBottomDrillKeepsItsDepth()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Assert.Empty(AddDrill(app, doc, "V1-CV", swLengthUnit_e.swMM, "13", "33"))
        Dim cv As CavityData = Read(app, doc, "V1-CV", swLengthUnit_e.swMM)
        ' 13 lies between the bottom drill (12) and step 2 (17): it becomes step 3, its depth counted
        ' from step 0 (1 deep) and given to its own tip; the bottom drill stays 35 deep.
        Assert.Equal({"13", CStr(33 - 1 - TipLength(13, 59))}, {cv.GetCircleDia(3), cv.GetCircleDepth(3)})
        Assert.Equal({"12", "35"}, {cv.GetCircleDia(12), cv.GetCircleDepth(12)})
        ' The operation's diameter refers to the step the drill landed on.
        Assert.Equal("$STEP3", cv.GetMachineDia(1))
        Assert.Equal(3, cv.GetAddedOperation(1).StepIndex)
    End Sub

    <Fact>
    Public Sub ADrillAddedToSixOperationsKeepsTheSixthAsTheSeventh()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Dim cv As CavityData = Read(app, doc, "V1-CV", swLengthUnit_e.swMM)
        ' Operations 5 and 6 are set and written back with Update(False) before the drill is
        ' added.
        For Each i As Short In {5, 6}
            cv.SetMachineOperation(i, "Ream" & i) : cv.SetMachineTool(i, "RM") : cv.SetMachineDia(i, "20") : cv.SetMachineDepth(i, "10")
        Next
        cv.Update(False)
        Assert.Empty(AddDrill(app, doc, "V1-CV", swLengthUnit_e.swMM, "10", "45"))
        cv = Read(app, doc, "V1-CV", swLengthUnit_e.swMM)
        ' Everything moves down one place: Spot Face goes to 2, and the sixth operation, Ream6,
        ' goes to 7.
        Assert.Equal({"DRILL", "Spot Face", "Ream5", "Ream6"}, {cv.GetMachineOperation(1), cv.GetMachineOperation(2), cv.GetMachineOperation(6), cv.GetMachineOperation(7)})
    End Sub

    <Fact>
    Public Sub ADrillIsAddedToACavityWithAnUndercut()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 3-Way M22x1.5", "V3", FaceWithNormal(doc, 0, 0, 1), 0.04, -0.04, 0))
        ' Inserting this cartridge also adds an undercut feature.
        Assert.NotNull(CObj(doc).FindFeature("V3_UC_1-UC"))
        Dim frm As frmAddDrill = Nothing
        Assert.Empty(AddDrill(app, doc, "V3-CV", swLengthUnit_e.swMM, "13", "42", form:=frm))
        ' The dialog closes after a successful OK.
        Assert.False(frm.Visible)
        ' In V3 the 13 mm drill lands at step 4.
        Assert.Equal("13", Read(app, doc, "V3-CV", swLengthUnit_e.swMM).GetCircleDia(4))
    End Sub

    <Fact>
    Public Sub ANonNumericDepthOrADrillWiderThanAllowedIsRefused()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Cartridge Valves (Metric)", "CV 2-Way M20x1.5", "V1", FaceWithNormal(doc, 0, 0, 1), 0.03, -0.02, 0))
        Dim before As Integer = CType(CObj(doc).FindFeature("V1-CV"), AdvancedHoleFeatureClass).Elements.Count
        Dim frm As frmAddDrill = Nothing
        ' "4x" is not a number; the dialog stays open and is reused below.
        Dim shown As List(Of String) = AddDrill(app, doc, "V1-CV", swLengthUnit_e.swMM, "10", "4x", form:=frm)
        Assert.Contains(Res.GetString("DrillDepthShouldBeNumeric"), shown)
        shown = Messages(Sub()
                             frm.TextDia.Text = "15"
                             frm.TextDepth.Text = "30"
                             frm.cmdOK.PerformClick()
                         End Sub)
        ' 14 is the largest diameter allowed for V1, and it is placed between the two texts of the
        ' message.
        Assert.Equal({Res.GetString("DrillDiameterShouldBeLessThan") & "14" & Res.GetString("AS4")}, shown)
        ' Both refusals leave the dialog open and the hole unchanged.
        Assert.True(frm.Visible)
        frm.Close()
        Assert.Equal(before, CType(CObj(doc).FindFeature("V1-CV"), AdvancedHoleFeatureClass).Elements.Count)
        ' Operation 1 is still the spot face, so no operation was added.
        Assert.Equal("Spot Face", Read(app, doc, "V1-CV", swLengthUnit_e.swMM).GetMachineOperation(1))
    End Sub

    <Fact>
    Public Sub ABoltHoleIsRefusedAndFlaggedForTheCaller()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Assert.Empty(InsertCavity(app, doc, swLengthUnit_e.swMM, "Bolt Holes (Metric)", "M8 Tapped", "B1", FaceWithNormal(doc, 0, 0, 1), 0.08, -0.06, 0))
        ' The bolt hole's feature is found by the B1 prefix among all features, so no suffix has
        ' to be assumed.
        Dim name As String = CType(CObj(doc).AllFeatures(), IEnumerable(Of Object)).Select(Function(f) CStr(f.Name)).First(Function(n) n.StartsWith("B1"))
        Dim frm As New frmAddDrill(app, doc, CObj(doc).FindFeature(name), swLengthUnit_e.swMM)
        ' The refusal comes as soon as the dialog is shown.
        Assert.Equal({Res.GetString("CannotAddADrillToABoltHoleAndALocatingPin")}, Messages(Sub() frm.ShowForm()))
        ' The flag the select-cavity command reads to close the refused dialog.
        Assert.True(EnumAndConst.isCancel)
        frm.Close()
    End Sub
End Class
