' Shows a modal tool-picker dialog over the SolidWorks window and hands the chosen tool diameter
' back to the caller. The constructor resolves the library path and length unit and opens the tool
' library; showToolDialog then sets the diameter bounds and the current diameter and shows the
' form. On load, toolOption picks the list: 1 gives mill cutters, and 2 gives standard or
' flat-bottom drills. populateDataGridView sorts that list, filters it and preselects the current
' diameter. OK stores the chosen diameter for showToolDialog to return, and closing the form
' releases the library connection.
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class frmTool

	''' <summary>
	''' Only swMM maps to the "MM" unit string passed to the tool library; every other unit maps to
	''' "Inch".
	''' </summary>
	Private lengthUnit As swLengthUnit_e


	Private Const strDataBaseName As String = "ToolingAndManufacturing.mdb"
	''' <summary>
	''' 1 means mill cutters, with the drill options hidden and rows filtered by minDia; 2 means
	''' drills, with rows filtered by maxDia. Any other value loads no list.
	''' </summary>
	Public toolOption As Short
	''' <summary>
	''' Zero means no upper limit and is replaced by 99999 before any lookup.
	''' </summary>
	Public maxDia As Double
	Public minDia As Double

	''' <summary>
	''' Stays Nothing when the constructor fails. Load, showForm and the option handlers then do
	''' nothing.
	''' </summary>
	Private toolLibrary As VESTDatabaseUtility975.ToolLibrary
	''' <summary>
	''' Each entry has the form "diameter;length".
	''' </summary>
	Private toolList() As String

	Public swAppObj As SldWorks
	Private diaSelected As Boolean
	''' <summary>
	''' Result returned by showToolDialog. It stays empty unless OK is pressed with a row selected.
	''' </summary>
	Private selectedToolDiaLocal As String
	''' <summary>
	''' Incoming diameter, used only to preselect and scroll to the matching row.
	''' </summary>
	Private CurrentlySelectedToolDia As String

	Public ParentFormObj As System.Windows.Forms.Form
	''' <summary>
	''' Shared by all instances. The constructor creates it only if SetResourceManager has not
	''' already supplied one.
	''' </summary>
	Private Shared resManager As VestLocalization.ResManager

	Public IsFlatBottomDrillSelected As Boolean

	''Form initialization code entry point.
	Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks, ByVal lengthUnit_ As SolidWorks.Interop.swconst.swLengthUnit_e, ByVal toolOption_ As Short)

		' Each failure below shows a message and leaves the constructor early, so toolLibrary
		' stays Nothing.
		Dim layoutVar As VESTReadCavityData975.Extensions.classes.LayoutVariables, libraryPath As String, lengthUnitStr As String

		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
		If resManager Is Nothing Then resManager = New VestLocalization.ResManager
		resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
		resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

		swAppObj = Value
		lengthUnit = lengthUnit_

		utility = New VESTReadCavityData975.Extensions.classes.Utility

		'get library path
		layoutVar = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swAppObj, Nothing)
		Try
			' A failure to read the library path is reported as an invalid path. An empty path is
			' reported separately below.
			libraryPath = UnqualifyPath(layoutVar.LibraryPath)
		Catch ex As Exception
			MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
			Exit Sub
		End Try

		layoutVar = Nothing

		lengthUnitStr = ""
		If lengthUnit = swLengthUnit_e.swMM Then
			lengthUnitStr = "MM"
		Else
			lengthUnitStr = "Inch"
		End If

		If libraryPath = "" Then
			MsgBox(resManager.GetString("LibraryPathCouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
			Exit Sub
		End If

		'initialize tool library
		toolOption = toolOption_
		If toolOption = 1 Then
			' Mill-cutter mode sizes the form to the grid plus the OK button plus a 60-unit margin
			' scaled for DPI.
			Me.Height = CInt(dataGridView.Height + cmdOK.Height + ChangeValAccToDPI(60))
		End If

		Try
			toolLibrary = New VESTDatabaseUtility975.ToolLibrary(libraryPath, lengthUnitStr)
		Catch ex As Exception
			MsgBox(resManager.GetString("DatabaseFileCouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
			Exit Sub
		End Try
	End Sub

	Sub showForm()
		' Shows the form only if the library opened, so a failed constructor leads to no dialog.
		If toolLibrary IsNot Nothing Then
			'UPGRADE_WARNING: Couldn't resolve default property of object swAppObj.Frame. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Me.ShowDialog(New SolidWorksWindow(swAppObj.Frame.GetHWnd))
		Else
			Exit Sub
		End If
	End Sub

	Private Sub frmTool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Errors are swallowed so that closing the form is never blocked by the connection.
		Try
			If toolLibrary IsNot Nothing Then
				toolLibrary.CloseConn()
				toolLibrary = Nothing
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub frmTool_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		If toolLibrary Is Nothing Then Exit Sub

		Try
			If ParentFormObj IsNot Nothing Then
				Me.Left = ParentFormObj.Left
				Me.Top = ParentFormObj.Top
			Else
				' Without a parent form, SetDialogPosition places the dialog relative to
				' SolidWorks.
				SetDialogPosition(Me, swAppObj, False, False)
			End If
		Catch ex As Exception
		End Try

		If toolOption = 1 Then
			optStandard.Visible = False
			optFlatBottom.Visible = False
		End If

		' Repeats the no-limit rule for callers that set maxDia directly and then use showForm.
		If maxDia = 0 Then maxDia = 99999

		'fill the data grid
		Try
			' In drill mode the flat-bottom option decides which list is fetched. A lookup failure
			' closes the form.
			If toolOption = 1 Then
				chkFltBtmDrill.Visible = False
				toolLibrary.GetToolsList(VESTDatabaseUtility975.ToolLibrary.VestToolType.VestMillCutter, minDia, maxDia, toolList)
			ElseIf toolOption = 2 And optFlatBottom.Checked Then
				toolLibrary.GetToolsList(VESTDatabaseUtility975.ToolLibrary.VestToolType.VestFlatBottomDrill, minDia, maxDia, toolList)
			ElseIf toolOption = 2 Then
				toolLibrary.GetToolsList(VESTDatabaseUtility975.ToolLibrary.VestToolType.VestDrill, minDia, maxDia, toolList)
			End If

		Catch ex As Exception
			MsgBox(resManager.GetString("DrillToolDataIsNotAvailable"), MsgBoxStyle.Critical, "MDTools")
			Me.Close()
			Exit Sub
		End Try

		' A missing list and an empty list both end in the same message and close the form.
		If Not toolList Is Nothing Then
			If toolList.Length <> 0 Then
				populateDataGridView(toolList)
			Else
				MsgBox(resManager.GetString("DrillToolDataIsNotAvailable"), MsgBoxStyle.Critical, "MDTools")
				Me.Close()
			End If
		Else
			MsgBox(resManager.GetString("DrillToolDataIsNotAvailable"), MsgBoxStyle.Critical, "MDTools")
			Me.Close()
			Exit Sub
		End If

	End Sub
    Private Sub optFlatBottom_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFlatBottom.CheckedChanged
        If toolLibrary Is Nothing Then Exit Sub

        ' Switching to flat-bottom reloads the list with the same bounds and refills the grid.
        If CBool(eventSender.Checked) Then
            IsFlatBottomDrillSelected = True
            FlatBottomDrill = True
            toolList = Nothing
            toolLibrary.GetToolsList(VESTDatabaseUtility975.ToolLibrary.VestToolType.VestFlatBottomDrill, minDia, maxDia, toolList)
            toolOption = 2
            populateDataGridView(toolList)
        End If
    End Sub

    Private Sub optStandard_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStandard.CheckedChanged
        If toolLibrary Is Nothing Then Exit Sub

        ' Switching back to standard drills reloads the list with the same bounds.
        If CBool(eventSender.Checked) Then
            IsFlatBottomDrillSelected = False
            FlatBottomDrill = False
            toolList = Nothing
            toolLibrary.GetToolsList(VESTDatabaseUtility975.ToolLibrary.VestToolType.VestDrill, minDia, maxDia, toolList)
            toolOption = 2
            populateDataGridView(toolList)
        End If
    End Sub

    Private Sub populateDataGridView(ByVal toolList() As String)

        If toolList Is Nothing Then Exit Sub

        'clean up
        Dim i As Integer


        ' RowCount is read once when the loop starts, and each pass removes row 0, so the loop
        ' empties the grid.
        For i = 0 To dataGridView.RowCount - 1
            dataGridView.Rows.RemoveAt(0)
        Next i

		Try
			' If sorting fails, the rows are shown in their original order.
			SortByDiaAscending(toolList)
		Catch ex As Exception

		End Try


		Dim rowIndex As Integer
		' Holds the grid row to preselect; -1 means there is no match.
		Dim j As Integer = -1

		For i = LBound(toolList) To UBound(toolList)

			Dim tempStringArray() As String = Split(toolList(i), ";")
			' Entries whose diameter evaluates to zero are skipped.
			Dim tempDoubleDiaArray As Double = utility.EvaluateCircleDia(tempStringArray(0))

			If tempDoubleDiaArray <> 0 Then
				If toolOption = 1 Then
					If minDia <> 0 Then
						' Strictly greater than minDia. For example, with minDia 10, the diameters
						' 8, 10 and 12 give one row, 12.
						If tempDoubleDiaArray > minDia Then
							dataGridView.Rows.Add()
							dataGridView.Rows(rowIndex).Cells(0).Value = CStr(rowIndex + 1)
							dataGridView.Rows(rowIndex).Cells(1).Value = tempStringArray(0)
							dataGridView.Rows(rowIndex).Cells(2).Value = tempStringArray(1)

							Try
								' The comparison is numeric, so "10" matches "10.0". A current
								' diameter that cannot be parsed, such as an empty one, simply
								' never matches.
								If CDouble(tempStringArray(0)) = CDouble(CurrentlySelectedToolDia) Then
									j = rowIndex
								End If
							Catch
							End Try
							rowIndex = rowIndex + 1
						End If
					Else
						dataGridView.Rows.Add()
						dataGridView.Rows(rowIndex).Cells(0).Value = CStr(rowIndex + 1)
						dataGridView.Rows(rowIndex).Cells(1).Value = tempStringArray(0)
						dataGridView.Rows(rowIndex).Cells(2).Value = tempStringArray(1)

						Try
							If CDouble(tempStringArray(0)) = CDouble(CurrentlySelectedToolDia) Then
								j = rowIndex
							End If
						Catch
						End Try
						rowIndex = rowIndex + 1
					End If
				ElseIf toolOption = 2 Then
					If maxDia <> 0 Then
						' In VB, And binds tighter than Or. With maxDia 10, diameter 9 is listed,
						' and 10 is listed only when IsEqualIncluded is true.
						If tempDoubleDiaArray < maxDia Or tempDoubleDiaArray = maxDia And IsEqualIncluded Then
							dataGridView.Rows.Add()
							dataGridView.Rows(rowIndex).Cells(0).Value = CStr(rowIndex + 1)
							dataGridView.Rows(rowIndex).Cells(1).Value = tempStringArray(0)
							dataGridView.Rows(rowIndex).Cells(2).Value = tempStringArray(1)

							Try
								If CDouble(tempStringArray(0)) = CDouble(CurrentlySelectedToolDia) Then
									j = rowIndex
								End If
							Catch
							End Try
							rowIndex = rowIndex + 1
						End If
					Else
						dataGridView.Rows.Add()
						dataGridView.Rows(rowIndex).Cells(0).Value = CStr(rowIndex + 1)
						dataGridView.Rows(rowIndex).Cells(1).Value = tempStringArray(0)
						dataGridView.Rows(rowIndex).Cells(2).Value = tempStringArray(1)

						Try
							If CDouble(tempStringArray(0)) = CDouble(CurrentlySelectedToolDia) Then
								j = rowIndex
							End If
						Catch
                        End Try
                        rowIndex = rowIndex + 1
                    End If
                End If
            End If

        Next i

        ' Selects the matched row and scrolls it into view. Otherwise nothing is left selected.
        If j <> -1 And CurrentlySelectedToolDia <> String.Empty Then
            dataGridView.ClearSelection()
            dataGridView.Rows(j).Selected = True
			Dim rowToScroll As Integer
			Try
				If toolOption = 2 Then     ' incase of MOP launched from the profile masking tool, disply the current plug in the last row . 
					' Drill mode puts the match on the last visible row. For example, j = 20 with
					' 8 displayed rows gives 13, so rows 13 to 20 are visible. Negative results
					' are clamped to 0.
					rowToScroll = j - dataGridView.DisplayedRowCount(False) + 1
				Else
					rowToScroll = j
				End If
				dataGridView.FirstDisplayedScrollingRowIndex = IIf(rowToScroll >= 0, rowToScroll, 0)

			Catch
			End Try

		Else
			dataGridView.ClearSelection()
		End If

	End Sub


	''' <summary>
	''' Splits each entry into parallel diameter and length arrays. An exchange sort compares
	''' evaluated diameters, and the array is then rebuilt. Because the array is ByRef, the caller's
	''' array is replaced. For example, "12;50","6;40" becomes "6;40","12;50".
	''' </summary>
	Sub SortByDiaAscending(ByRef toolList() As String)

		If toolList Is Nothing Then Exit Sub
		Dim diaValues() As String, lengthValues() As String
		Dim i As Integer
		For i = LBound(toolList) To UBound(toolList)
			Dim temp2() As String = Split(toolList(i), ";")

			ReDim Preserve diaValues(i)
			diaValues(i) = temp2(0)

			ReDim Preserve lengthValues(i)
			lengthValues(i) = temp2(1)
		Next i

		Dim count As Short = UBound(toolList)

		Dim j As Integer
		For i = 0 To count
			For j = i + 1 To count
				' Numeric evaluation rather than a string comparison keeps "6" before "12".
				If evaluateCircleDia(diaValues(i)) > evaluateCircleDia(diaValues(j)) Then
					Dim t1, t2 As String
					t1 = diaValues(i)
					t2 = lengthValues(i)
					diaValues(i) = diaValues(j)
					lengthValues(i) = lengthValues(j)
					diaValues(j) = t1
					lengthValues(j) = t2
				End If
			Next j
		Next i

		ReDim toolList(0)
		For i = LBound(diaValues) To UBound(diaValues)
			ReDim Preserve toolList(i)
			toolList(i) = diaValues(i) & ";" & lengthValues(i)
		Next i
    End Sub

    Sub showToolDialog(ByVal minDia_ As Double, ByVal maxDia_ As Double, ByRef selectedToolDia As String)
		Try
			' Bounds must be set before showing the form, because Load and the grid filters read
			' them.
			minDia = minDia_

			If maxDia_ = 0 Then
				maxDia = 99999
			Else
				maxDia = maxDia_
            End If

            selectedToolDiaLocal = ""
            CurrentlySelectedToolDia = selectedToolDia

            'UPGRADE_WARNING: Couldn't resolve default property of object swAppObj.Frame. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Me.ShowDialog(New SolidWorksWindow(swAppObj.Frame.GetHWnd))


            ' Writes the result back through the ByRef argument. Cancel and plain close both give
            ' an empty string.
            selectedToolDia = selectedToolDiaLocal

            utility = Nothing
            toolLibrary = Nothing
            ' The form is disposed once the dialog is over, so an instance can be shown only once.
            Me.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        selectedToolDiaLocal = ""
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Returns the text in column 1, the diameter, from the first selected row.
        If dataGridView.SelectedRows.Count > 0 Then
            diaSelected = True
            selectedToolDiaLocal = dataGridView.SelectedRows(0).Cells(1).Value.ToString
            Me.Close()
        Else
            MsgBox(resManager.GetString("SelectATool"), MsgBoxStyle.Information, "MDTools")
        End If
    End Sub

    Private Sub frmTool_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            'UPGRADE_WARNING: Couldn't resolve default property of object swAppObj.Frame. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            SetForegroundWindow(swAppObj.Frame.GetHwnd())
        Catch ex As Exception
        End Try

        Try
            System.GC.Collect()
		Catch ex As Exception

		End Try

	End Sub

	Private Sub dataGridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridView.CellDoubleClick
		' A double-click on a data row acts as OK. Header clicks have row index -1 and are
		' ignored.
		If e.RowIndex >= 0 Then
			If dataGridView.SelectedRows(0).Cells(1).Value IsNot Nothing Then
				cmdOK.PerformClick()
			End If
		End If
	End Sub

	''' <summary>
	''' Lets a caller share one localization manager across all instances. Call it before
	''' construction so that the constructor does not create its own.
	''' </summary>
	Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
		resManager = oResourceManager
	End Sub

    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        ' Scales a pixel value for the current DPI, relative to this form.
        Return VESTReadCavityData975.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function


End Class
