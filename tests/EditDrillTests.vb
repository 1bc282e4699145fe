Imports NorveTro
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports Xunit

''' <summary>Jobs 2 and 3: edit a cavity (the tool picker and the step stretch behind the edit form) and add a drill.</summary>
Public Class EditDrillTests
    Private Shared ReadOnly Res As New ResManager()

    ''' <summary>The diameters frmTool lists, top to bottom.</summary>
    Private Shared Function Listed(ByVal tool As frmTool) As String()
        Return tool.dataGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
    End Function

    <Fact>
    Public Sub TheToolPickerListsDrillsBelowTheLimitAndReturnsThePickedOne()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim tool As New frmTool(app, swLengthUnit_e.swMM, 2)
        Dim shown() As String = Nothing
        Later(Sub()
                  shown = Listed(tool)
                  tool.dataGridView.ClearSelection()
                  tool.dataGridView.Rows(2).Selected = True
                  tool.cmdOK.PerformClick()
              End Sub)
        Dim dia As String = "8"
        tool.showToolDialog(0, 10, dia)
        Assert.Equal({"5", "6", "6.8", "8", "8.5"}, shown)
        Assert.Equal("6.8", dia)
    End Sub
    <Fact>
    Public Sub APresetFlatBottomChoiceListsFlatBottomDrillsInInch()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim tool As New frmTool(app, swLengthUnit_e.swINCHES, 2)
        tool.optFlatBottom.Checked = True
        Dim shown() As String = Nothing
        Later(Sub()
                  shown = Listed(tool)
                  tool.dataGridView.ClearSelection()
                  tool.dataGridView.Rows(1).Selected = True
                  tool.cmdOK.PerformClick()
              End Sub)
        Dim dia As String = ""
        tool.showToolDialog(0, 0.5, dia)
        Assert.Equal({"0.25", "0.3125", "0.375"}, shown)
        Assert.Equal("0.3125", dia)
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
                  tool.cmdOK.PerformClick()
              End Sub)
        Dim dia As String = "1.25"
        tool.showToolDialog(0.75, 0, dia)
        Assert.Equal({"1", "1.25", "1.375"}, shown)
        Assert.Equal("1.25", dia)
    End Sub

    <Fact>
    Public Sub NoToolInRangeOrNoRowPickedIsSaidAndNothingComesBack()
        Dim app As SldWorksClass = Nothing
        NewPart(app)
        Dim dia As String = "3"
        Dim shown As List(Of String) = Messages(Sub() Call New frmTool(app, swLengthUnit_e.swMM, 2).showToolDialog(0, 4, dia))
        Assert.Equal({Res.GetString("DrillToolDataIsNotAvailable")}, shown)
        Assert.Equal("", dia)

        Dim tool As New frmTool(app, swLengthUnit_e.swMM, 2)
        Later(Sub()
                  tool.dataGridView.ClearSelection()
                  tool.cmdOK.PerformClick()
                  tool.cmdCancel.PerformClick()
              End Sub)
        dia = ""
        shown = Messages(Sub() tool.showToolDialog(0, 10, dia))
        Assert.Equal({Res.GetString("SelectATool")}, shown)
        Assert.Equal("", dia)
    End Sub
End Class
