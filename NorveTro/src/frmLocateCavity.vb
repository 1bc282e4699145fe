' Lists the model's active cavities in a grid and highlights the SolidWorks feature of whichever
' row the user clicks, together with any built-in cavity linked to it. Load reads the cavity
' collections through objLayoutVariable, filters and orders them through a SortedList, and fills
' the grid with one tagged row per cavity. Each highlighted feature is recorded in
' SelectedFeaturesColl so that Clear, or closing the form, can remove the highlights together.
' Only one form exists at a time: GetInstance creates it, and FormClosed releases it.
' SetResourceManager must be called before construction.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTCavityStructure975
Imports VESTCavityGraphics975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975.Extensions.Functions
Imports VESTLocalization


Partial Public Class frmLocateCavity

    ''' <summary>
    ''' Row payload kept in each grid row's Tag. ToString returns DisplayText so the item shows its
    ''' label wherever it is rendered as text.
    ''' </summary>
    Private Class MDToolsCavity
        Public DisplayText As String
        Public DisplayMachiningID As String
        Public oCavityData As CavityData
        Public ChildCavityData As CavityData
        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    ''' <summary>
    ''' Orders keys by their "-" separated segments, one segment at a time, using
    ''' IsGreaterInPosition.
    ''' </summary>
    Private Class ListSorter
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) As Integer _
                                Implements System.Collections.IComparer.Compare
            ' Stays 1 when no shared segment differs or when an exception is swallowed, so Compare
            ' never returns 0.
            Dim iResult As Integer = 1
            Dim strData1() As String
            Dim strData2() As String
            Dim ii As Integer
            Dim item As Integer
            Try
                strData1 = Split(x.ToString, "-")
                strData2 = Split(y.ToString, "-")
                ' Only segments present in both keys are compared. For "V1-2" against "V1", ii is
                ' 0, only "V1" is checked, and the result stays 1.
                ii = UBound(strData1)
                If UBound(strData2) < ii Then
                    ii = UBound(strData2)
                End If
                For item = LBound(strData1) To ii
                    If IsGreaterInPosition(strData2(item), strData1(item)) Then
                        iResult = -1
                        Exit For
                    ElseIf IsGreaterInPosition(strData1(item), strData2(item)) Then
                        iResult = 1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            return iResult
        End Function
    End Class

    ''' <summary>
    ''' Holds the single open form. GetInstance reads it, and FormClosed resets it.
    ''' </summary>
    Private Shared myInstance As frmLocateCavity
    Private swApp As SldWorks
    Dim model As ModelDoc2
    ''' <summary>
    ''' Features highlighted since the last clear. The grid click adds to it, and ClearHighlight
    ''' empties it.
    ''' </summary>
    Private SelectedFeaturesColl As Collection
    Private objSortedList As SortedList

    ''' <summary>
    ''' Shared across instances and set to Nothing on close, so SetResourceManager must run again
    ''' before the next New, because the constructor dereferences it.
    ''' </summary>
    Private Shared resManager As VESTLocalization.ResManager

    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Applies the localized text to the controls right after they are created.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        'Add any initialization after the InitializeComponent() call.
        swApp = value
        model = oDocument
        ' Built per form from the same application and document, and used by Load and by the
        ' highlighting calls.
        objLayoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, model)
    End Sub

    ''' <summary>
    ''' Returns Nothing while a form is already open, so callers must check the result before
    ''' calling showForm.
    ''' </summary>
    Public Shared Function GetInstance(ByVal Value As SldWorks, _
                                        ByVal oDocument As ModelDoc2) _
                                        As frmLocateCavity
        If (myInstance Is Nothing) Then
            myInstance = New frmLocateCavity(Value, oDocument)
            return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub showForm()
        ' Shows the form modelessly, owned by the SolidWorks main window through its handle.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        ClearHighlight()
        GridCavName.ClearSelection()
        cmdClear.Enabled = False
    End Sub

    Private Sub ClearHighlight()
        Try
            If SelectedFeaturesColl IsNot Nothing Then
                If SelectedFeaturesColl.Count > 0 Then
                    ' Graphics updates are switched off while the highlights are removed. The
                    ' Catch turns them back on, so the view is not left frozen if the removal
                    ' throws.
                    model.ActiveView.EnableGraphicsUpdate = False
                    RemoveHighLightFromCavities(SelectedFeaturesColl)
                    model.ActiveView.EnableGraphicsUpdate = True
                    SelectedFeaturesColl.Clear()
                End If
            End If
        Catch ex As Exception
            model.ActiveView.EnableGraphicsUpdate = True
        End Try
    End Sub
    ''' <summary>
    ''' Runs for both OK and Cancel. It removes the highlights and drops every reference, including
    ''' the shared instance, so GetInstance can create a new form.
    ''' </summary>
    Private Sub frmLocateCavity_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ClearHighlight()
        objSortedList = Nothing
        swApp = Nothing
        model = Nothing
        resManager = Nothing
        objLayoutVariable = Nothing
        myInstance.Dispose()
        myInstance = Nothing
    End Sub

    Private Sub frmLocateCavity_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oCavColl As Collection
        Dim oSubBulitInCavColl As Collection
        Dim oUserColors As Collection
        Dim oUserTM As Collection
        Dim oCavData As CavityData
        Dim oMDToolsCavity As MDToolsCavity
        Dim oBulitInCavity As CavityData

        Try
            SetDialogPosition(Me, swApp)
        Catch ex As Exception

        End Try

        Try
            SelectedFeaturesColl = New Collection
            oCavColl = New Collection
            oSubBulitInCavColl = New Collection
            oUserColors = New Collection
            oUserTM = New Collection

            ' The filled collections come back from objLayoutVariable. The empty collections
            ' created above are replaced, or filled through the ByRef arguments.
            oCavColl = objLayoutVariable.GetAllCavityDataCollection(swApp, model)
            objLayoutVariable.GetMiscCavityDataCollections(swApp, model, oSubBulitInCavColl, oUserColors, oUserTM)
            objSortedList = New SortedList(New ListSorter)
            ' Capacity starts at zero and grows by one for each accepted cavity, so the list ends
            ' up sized to the rows added.
            objSortedList.Capacity = 0

            If oCavColl.Count > 0 Then
                For Each oCavData In oCavColl
                    ' Keeps only active cavities that are neither of type Oring nor built-in. The
                    ' type test applies UCaseN to both sides.
                    If Not UCaseN(oCavData.CavityType) = UCaseN("Oring") And Not oCavData.IsBulitInUC And oCavData.IsActiveCavity Then
                        oMDToolsCavity = New MDToolsCavity
                        If oCavData.IsFootPrint Then
                            ' Footprint cavities are labelled ComponentID-PortApplicationName,
                            ' which gives ListSorter an extra segment to compare.
                            oMDToolsCavity.DisplayText = oCavData.ComponentID & "-" & oCavData.PortApplicationName
                            oMDToolsCavity.DisplayMachiningID = oCavData.CavityIDMachining
                        Else
                            oMDToolsCavity.DisplayText = oCavData.ComponentID
                            oMDToolsCavity.DisplayMachiningID = oCavData.CavityIDMachining
                        End If
                        oMDToolsCavity.oCavityData = oCavData
                        objSortedList.Capacity += 1

                        If oSubBulitInCavColl.Count > 0 Then
                            For Each oBulitInCavity In oSubBulitInCavColl
                                If oBulitInCavity.IsBulitInUC Then
                                    ' Links a built-in cavity whose trimmed Free1 equals this
                                    ' cavity's trimmed CavityID. If several match, the last one
                                    ' wins.
                                    If Trim(oCavData.CavityID) = Trim(oBulitInCavity.Free1) Then
                                        oMDToolsCavity.ChildCavityData = oBulitInCavity
                                    End If
                                End If
                                oBulitInCavity = Nothing
                            Next
                        End If

                        ' The key joins the label and the machining ID with a comma. ListSorter
                        ' splits only on "-", so the comma part stays inside the last segment.
                        objSortedList.Add(oMDToolsCavity.DisplayText & "," & oMDToolsCavity.DisplayMachiningID, oMDToolsCavity)
                        oMDToolsCavity = Nothing

                    End If
                Next

                For Each oMDToolsCavity In objSortedList.Values
                    Dim IntNewRow As Integer = GridCavName.Rows.Add(oMDToolsCavity.DisplayText, oMDToolsCavity.DisplayMachiningID)
                    GridCavName.Rows(IntNewRow).Tag = oMDToolsCavity
                Next

                ' Re-sorts the grid through the SortCompare handler and leaves no row selected, so
                ' nothing is highlighted until the user clicks.
                Me.GridCavName.Sort(Me.GridCavName.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                Me.GridCavName.ClearSelection()


            Else
                ' With no cavities, the grid is disabled rather than left empty and clickable.
                Me.GridCavName.Enabled = False
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
        Exit Sub
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Exit Sub
    End Sub


    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Acts on the key that KeyDown recorded. Enter acts as OK, Escape acts as Cancel, and Tab
        ' moves focus backward when Shift is held.
        If KeyPressKeyCode = Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Stores the key and the Shift state for the KeyPress handler that follows.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VESTLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub GridCavName_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridCavName.CellMouseClick
        Dim oMDToolsCavity As MDToolsCavity

        Try
            ' Clicks on the header row have a negative index and are ignored.
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            ' Reads the row payload from CurrentRow, not from e.RowIndex.
            oMDToolsCavity = CType(GridCavName.CurrentRow.Tag, MDToolsCavity)
            If oMDToolsCavity IsNot Nothing Then
                ' Features whose name contains "BHGroup" are highlighted as a group from the whole
                ' cavity data. All others are highlighted by their single feature.
                If oMDToolsCavity.oCavityData.swFeature.Name.Contains("BHGroup") Then
                    objLayoutVariable.HighLightCavityBHGroup(swApp, oMDToolsCavity.oCavityData, True)
                Else
                    objLayoutVariable.HighLightCavity(swApp, oMDToolsCavity.oCavityData.swFeature, True)
                End If
            End If
            If Not oMDToolsCavity.ChildCavityData Is Nothing Then
                objLayoutVariable.HighLightCavity(swApp, oMDToolsCavity.ChildCavityData.swFeature, True)
                ' The child feature is recorded as well, so Clear removes its highlight. Earlier
                ' highlights are kept, so successive clicks add up until cleared.
                SelectedFeaturesColl.Add(oMDToolsCavity.ChildCavityData.swFeature)
            End If
            SelectedFeaturesColl.Add(oMDToolsCavity.oCavityData.swFeature)
            cmdClear.Enabled = True
            model.GraphicsRedraw2()
            ' Redraws the model and pumps messages so the highlight appears at once.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GridCavName_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles GridCavName.SortCompare
        ' IsGreaterInPosition is applied in both directions, so cells that rank equal in both give
        ' 0. Setting Handled replaces the grid's default text comparison.
        If IsGreaterInPosition(e.CellValue1.ToString, e.CellValue2.ToString) Then
            e.SortResult = 1
        ElseIf IsGreaterInPosition(e.CellValue2.ToString, e.CellValue1.ToString) Then
            e.SortResult = -1
        Else
            e.SortResult = 0
        End If
        e.Handled = True
        GridCavName.ClearSelection()
    End Sub

End Class
