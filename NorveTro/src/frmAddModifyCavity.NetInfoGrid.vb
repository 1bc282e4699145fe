' Keeps the net grid on the cavity form consistent and drives a pop-up net picker for its net
' cells. When a row's net name or connection type changes, the row is checked against the type the
' SolidWorks part reports for that net. If the part reports none, it is checked against
' CavityNetInfoColl, a form-level collection of net types keyed by net name. Error text on other
' rows with the same net is updated as well. Every handler that closes the popup also sets
' objPopup to Nothing, because later handlers test that field to see whether a popup is open. The
' file also holds DPI helpers, the undercut-aware cross-section redraw, and a reader for attached
' orifice XML.
Imports VESTManifold975
Imports SysaVo
Imports VESTMDToolsSettings975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTDatabaseUtility975
Imports VESTEmbossText975
Imports VESTCavityGraphics975
Imports System.Xml
Imports System.Windows.Forms.Integration
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports VestLocalization

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTCavityBrowser975


Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form


#Region "Datagridview Connection Events"
   Private Sub dataGridNetInfo_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridNetInfo.CellValueChanged
      ' IsFormLoaded is set only in the Shown handler, so values written into the grid while the
      ' form is being filled do not trigger validation.
      If IsFormLoaded Then
         If e.ColumnIndex = Column2.Index Then
            Dim curRowIndex As Integer
            curRowIndex = e.RowIndex
            Dim NetType As String
            NetType = dataGridNetInfo.Rows(e.RowIndex).Cells(clmConnType.Index).Value
            Dim NetName As String = dataGridNetInfo.Rows(e.RowIndex).Cells(Column2.Index).Value

            ' A row with either cell blank has no pair to check, so old error marks are cleared
            ' and nothing is added to the collection.
            If NetType Is Nothing Or NetName Is Nothing Or NetType = "" Or NetName = "" Then
               dataGridNetInfo.Rows(e.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
               dataGridNetInfo.Rows(e.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
               Exit Sub
            End If

            Dim oNetInfo As New VESTNetColor975.CNetColor
            Dim NetTypeMatch As String = String.Empty
            ' The part is asked for the net's type first. The collection below is used only when
            ' NetTypeMatch still holds the String.Empty it was given, which is taken to mean the
            ' part supplied no type.
            oNetInfo.GetNetType(swApp, NetName, NetTypeMatch, partDoc)

            If NetTypeMatch Is String.Empty Then
               ' CavityNetInfoColl is a VB Collection with the type as the item and the net name
               ' as the key. Replacing an entry therefore needs Remove before Add, because Add
               ' with an existing key throws.
               If CavityNetInfoColl.Contains(NetName) Then
                  Dim ConflictingNetTypeInModel As String = CavityNetInfoColl(NetName)
                  If CheckMisMatchInNet(NetType, ConflictingNetTypeInModel) Then
                     CavityNetInfoColl.Remove(NetName)
                     CavityNetInfoColl.Add(ConflictingNetTypeInModel, NetName)
                  End If

                  Dim NetWithConflict As Boolean = False
                  Dim ExistingNetTypeMatch As String = String.Empty
                  ' True means another row already carries this net without an error. The collection
                  ' is then left unchanged, and this row is still validated below.
                  If Me.OtherNetTypeExist(curRowIndex, NetName, NetWithConflict, ExistingNetTypeMatch, dataGridNetInfo) Then
                  ElseIf NetWithConflict Then
                     CavityNetInfoColl.Remove(NetName)
                     CavityNetInfoColl.Add(ExistingNetTypeMatch, NetName)
                  Else
                     CavityNetInfoColl.Remove(NetName)
                     CavityNetInfoColl.Add(NetType, NetName)
                  End If
               Else
                  ' This is the first time the net has been seen, so its type is recorded as
                  ' given.
                  CavityNetInfoColl.Add(NetType, NetName)
               End If

            End If


            Dim errorString As String = String.Empty
            dataGridNetInfo.Rows(e.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
            dataGridNetInfo.Rows(e.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
            ' When the part gave no type, the type now stored in the collection becomes the
            ' reference that this row is validated against.
            If NetTypeMatch Is String.Empty Then
               If CavityNetInfoColl.Contains(NetName) Then
                  NetTypeMatch = CavityNetInfoColl(NetName)
               End If
            End If

            ValidationForNetType(NetType, NetName, errorString, NetTypeMatch)
            ' e.ColumnIndex is the net-name column here, so any error from ValidationForNetType is
            ' shown on the name cell. The type cell stays clear.
            dataGridNetInfo.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = errorString
            dataGridNetInfo.CurrentCell = dataGridNetInfo.Rows(e.RowIndex).Cells(clmFlow.Index)
         End If
      End If
   End Sub

   Private Sub dataGridNetInfo_SelectionChanged(sender As Object, e As System.EventArgs) Handles dataGridNetInfo.SelectionChanged
      Try
         ' cavityUpdated is reset before PortDimUpdate receives the first cell of the selected
         ' row. Any exception is swallowed so that changing the selection never fails.
         cavityUpdated = False
         If dataGridNetInfo.SelectedRows.Count > 0 Then
            PortDimUpdate(dataGridNetInfo.SelectedRows(0).Cells(0).Value)
         End If
      Catch ex As Exception

      End Try
   End Sub

   Private Sub frmAddModifyCavity_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
      IsFormLoaded = True
   End Sub
#End Region

#Region "Net Popups"


   Dim WithEvents swMouse As Mouse

   Private Sub dataGridNetInfo_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dataGridNetInfo.CellLeave
      ' Column 5 is the column that opens the net popup. Leaving it closes any open popup.
      If e.ColumnIndex = 5 Then
         If Not objPopup Is Nothing Then
            objPopup.Close()
            objPopup = Nothing
         End If
      End If
   End Sub

   Private Sub dataGridNetInfo_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dataGridNetInfo.MouseClick
      If e.Button = Windows.Forms.MouseButtons.Left Then
         ' Uses the display rectangle of the last row. A left click below its bottom edge, in the
         ' empty part of the grid, closes the popup.
         Dim visibleRowRect = dataGridNetInfo.GetRowDisplayRectangle((sender.RowCount - 1), True)

         If e.Y > visibleRowRect.Bottom Then
            If Not objPopup Is Nothing Then
               objPopup.Close()
               objPopup = Nothing
            End If
         End If
      End If

   End Sub

   Private Sub NetSelected(ByVal NewNet As String) Handles objPopup.NetSelected
      ' An empty choice from the popup is ignored. The value is written only if the current cell
      ' is still in the popup column.
      If Not NewNet = String.Empty Then
         If dataGridNetInfo.CurrentCell.ColumnIndex = 5 Then
            ' Assigning Value raises the grid's CellValueChanged event. RefreshEdit then shows the
            ' new value in a cell that may be in edit mode.
            dataGridNetInfo.CurrentCell.Value = NewNet
            dataGridNetInfo.RefreshEdit()
            dataGridNetInfo.Focus()

            Try
               cavityXSectionControl.EraseDrawing()
               cavityXSectionControl.CavityToDraw = cavity
               Dim CurrentNetColl As VESTManifold975.Net() = getNets()
               cavityXSectionControl.Nets = CurrentNetColl
               ' Ports are numbered from 1 in the drawing control, so row index 0 dimensions port
               ' 1. The redraw is wrapped in Try so a drawing failure does not undo the chosen
               ' net.
               cavityXSectionControl.DimensionPort(dataGridNetInfo.CurrentCell.RowIndex + 1, True)
               DrawCavityPreviewWithUndercut()
            Catch ex As Exception

            End Try
         End If
      End If
   End Sub

   Private Sub dataGridNetInfo_CellMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dataGridNetInfo.CellMouseClick
      If e.RowIndex = -1 Then
         'Clicking on header rows
         If Not objPopup Is Nothing Then
            objPopup.Close()
            objPopup = Nothing
         End If
      ElseIf e.ColumnIndex = 5 And Not e.RowIndex = -1 Then

         ' Only one popup exists at a time. An old one is closed before a new one is created, and
         ' read-only rows get none.
         If Not objPopup Is Nothing Then
            objPopup.Close()
            objPopup = Nothing
         End If

         If dataGridNetInfo.Rows(e.RowIndex).ReadOnly Then
            Exit Sub
         End If

         Dim cellRect = dataGridNetInfo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
         ' The shared resource manager must be handed to frmPopup before it is constructed.
         frmPopup.SetResourceManager(resManager)
         objPopup = New frmPopup(swApp, partDoc)

         ' The offsets place the popup under the clicked cell, measured from the form's top-left
         ' corner. For example, frame Left 10, grid Left 5 and cell Left 200 give LocOffsetX 218,
         ' so a form at Left 100 puts the popup at 318. They are kept in fields so that
         ' Form_LocationChanged can move the popup with the form.
         LocOffsetX = framCartidgeValvePortDetail.Left + dataGridNetInfo.Left + cellRect.Left + 3
         LocOffsetY = framCartidgeValvePortDetail.Top + dataGridNetInfo.Top + cellRect.Top + 21 + cellRect.Height

         objPopup.Left = Me.Left + LocOffsetX
         objPopup.Top = Me.Top + LocOffsetY
         objPopup.Show(Me)
         dataGridNetInfo.Focus()

         ' Focus is returned to the grid and the clicked cell is reselected, so keyboard input and
         ' highlighting stay on the grid while the popup is shown.
         dataGridNetInfo.CurrentCell.Selected = True

      End If

   End Sub

   Private Sub Form_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
      If e.Button = Windows.Forms.MouseButtons.Left Then
         ' Only clicks on bare form surface, where no child control sits, close the popup.
         If Me.GetChildAtPoint(e.Location) Is Nothing Then
            If Not objPopup Is Nothing Then
               objPopup.Close()
               objPopup = Nothing
            End If
         Else

         End If
      End If
   End Sub

   ''' <summary>
   ''' A click on any of the listed group boxes closes the popup.
   ''' </summary>
   Private Sub GroupBox1_Click(sender As System.Object, e As System.EventArgs) Handles CavityDimensions.Click, sunCavityGroupBox.Click, CompoundAngle.Click, grpPreview.Click, PortPlugDetailGroupBox.Click, frmMachiningSequence.Click, GroupBox3.Click
      If Not objPopup Is Nothing Then
         objPopup.Close()
         objPopup = Nothing
      End If
   End Sub

   Private Sub Form_LocationChanged(sender As System.Object, e As System.EventArgs) Handles Me.LocationChanged
      Try
         If Not objPopup Is Nothing Then
            Try
               ' The popup is a separate window, so it is moved by the stored offsets whenever the
               ' form moves. Any error while moving it is ignored.
               objPopup.Left = Me.Left + LocOffsetX
               objPopup.Top = Me.Top + LocOffsetY
            Catch ex As Exception

            End Try
         End If
      Catch ex As Exception

      End Try
   End Sub

   Private Sub dataGridNetInfo_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles dataGridNetInfo.KeyDown
      ' Any key pressed in the grid closes the popup.
      If Not objPopup Is Nothing Then
         objPopup.Close()
         objPopup = Nothing
      End If
   End Sub

#End Region

   'Check other Net types if exist and Validate new net types
   Public Function OtherNetTypeExist(ByVal SelectedCellRowIndex As Integer, ByVal CurNetName As String, ByRef NetWithConflictexist As Boolean, _
                                     ByRef ExistingNetTypeMatch As String, ByRef SelectedDataGrid As DataGridView) As Boolean
      ' First pass: other rows with the same net name are compared case-insensitively, and only
      ' rows with both cells filled count. The first error-free match returns True at once and
      ' skips the second pass. Each match that has an error sets the conflict flag, and its type
      ' overwrites ExistingNetTypeMatch, so the last one wins. The flag is only ever set to True,
      ' so callers must pass it in as False.
      For Each CurRow As DataGridViewRow In SelectedDataGrid.Rows
         If Not CurRow.Index = SelectedCellRowIndex Then
            If Not CurRow.Cells(Column2.Index).Value Is Nothing And Not CurRow.Cells(clmConnType.Index).Value Is Nothing Then

               If CurRow.Cells(Column2.Index).Value.ToString.ToLowerInvariant = CurNetName.ToLowerInvariant Then
                  If CurRow.Cells(clmConnType.Index).ErrorText Is String.Empty And CurRow.Cells(Column2.Index).ErrorText Is String.Empty Then
                     Return True
                  Else

                     NetWithConflictexist = True
                     ExistingNetTypeMatch = CurRow.Cells(clmConnType.Index).Value
                  End If
               End If
            End If
         End If
      Next
      If NetWithConflictexist Then
         ' Second pass, which also includes the selected row. Rows of this net whose type equals
         ' the conflict type, or that CheckMisMatchInNet accepts against it, have their errors
         ' cleared. Any other row gets a message on its type cell.
         For Each CurRow As DataGridViewRow In SelectedDataGrid.Rows
            If Not CurRow.Cells(Column2.Index).Value Is Nothing And Not CurRow.Cells(clmConnType.Index).Value Is Nothing Then
               If CurRow.Cells(Column2.Index).Value.ToString.ToLowerInvariant = CurNetName.ToLowerInvariant Then
                  If CurRow.Cells(clmConnType.Index).Value.ToString.ToLowerInvariant = ExistingNetTypeMatch.ToLowerInvariant Or CheckMisMatchInNet(CurRow.Cells(clmConnType.Index).Value.ToString, ExistingNetTypeMatch) Then
                     If Not CurRow.Cells(clmConnType.Index).ErrorText Is String.Empty Then
                        CurRow.Cells(clmConnType.Index).ErrorText = String.Empty
                        CurRow.Cells(Column2.Index).ErrorText = String.Empty
                     End If
                  Else
                     ' For example, net P1 with conflict type "tank" gives "P1 contains Tank type
                     ' ports."
                     CurRow.Cells(clmConnType.Index).ErrorText = CurNetName & " contains " & StrConv(ExistingNetTypeMatch, VbStrConv.ProperCase) & " type ports."
                  End If
               End If
            End If
         Next
      End If

      Return False
   End Function


   ''' <summary>
   ''' The combo column only commits its value when the cell is left, so validation runs here as
   ''' soon as the selection changes. EditedFormattedValue holds the pending choice because Value is not
   ''' yet committed at this point.
   ''' </summary>
   Private Sub dataGridNetInfo_CurrentCellDirtyStateChanged(sender As System.Object, e As System.EventArgs) Handles dataGridNetInfo.CurrentCellDirtyStateChanged
      If dataGridNetInfo.CurrentCell IsNot Nothing Then

         If dataGridNetInfo.CurrentCell.ColumnIndex = clmConnType.Index Then
            Dim NetType As String
            ' This is the same flow as dataGridNetInfo_CellValueChanged, except the pending combo
            ' value is used and the error is shown on the type cell.
            NetType = dataGridNetInfo.CurrentCell.EditedFormattedValue
            Dim NetName As String = dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(Column2.Index).Value


            If NetType Is Nothing Or NetName Is Nothing Or NetType = "" Or NetName = "" Then
               dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
               dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
               Exit Sub
            End If

            Dim oNetInfo As New VESTNetColor975.CNetColor
            Dim NetType1 As String = String.Empty
            oNetInfo.GetNetType(swApp, NetName, NetType1, partDoc)

            If NetType1 Is String.Empty Then
               If CavityNetInfoColl.Contains(NetName) Then
                  Dim ConflictingNetTypeInModel As String = CavityNetInfoColl(NetName)
                  If CheckMisMatchInNet(NetType, ConflictingNetTypeInModel) Then
                     CavityNetInfoColl.Remove(NetName)
                     CavityNetInfoColl.Add(ConflictingNetTypeInModel, NetName)
                  End If

                  Dim NetWithConflict As Boolean = False
                  Dim ExistingNetTypeMatch As String = String.Empty
                  If Me.OtherNetTypeExist(dataGridNetInfo.CurrentCell.RowIndex, NetName, NetWithConflict, ExistingNetTypeMatch, dataGridNetInfo) Then
                  ElseIf NetWithConflict Then
                     CavityNetInfoColl.Remove(NetName)
                     CavityNetInfoColl.Add(ExistingNetTypeMatch, NetName)
                  Else
                     CavityNetInfoColl.Remove(NetName)
                     CavityNetInfoColl.Add(NetType, NetName)
                  End If
               Else
                  CavityNetInfoColl.Add(NetType, NetName)
               End If
            End If

            Dim errorString As String = String.Empty
            dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
            dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
            If NetType1 Is String.Empty Then
               If CavityNetInfoColl.Contains(NetName) Then
                  NetType1 = CavityNetInfoColl(NetName)
               End If
            End If
            ValidationForNetType(NetType, NetName, errorString, NetType1)
            dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(dataGridNetInfo.CurrentCell.ColumnIndex).ErrorText = errorString
            ' The commit writes the choice into Value. The CellValueChanged handler acts only on
            ' the net-name column, so it does not validate again. Clearing CurrentCell then ends
            ' editing of the combo.
            dataGridNetInfo.CommitEdit(DataGridViewDataErrorContexts.Commit)
            dataGridNetInfo.CurrentCell = Nothing
         End If
      End If
   End Sub

   Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
      ' Stores the resource manager in the shared field that frmPopup.SetResourceManager receives
      ' before each popup is built.
      resManager = oResourceManager
   End Sub

   ''' <summary>
   ''' Handling DataError, even with an empty body, stops the grid from showing its default error
   ''' dialog for values it cannot format or parse.
   ''' </summary>
   Private Sub dataGridNetInfo_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dataGridNetInfo.DataError

   End Sub

   Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
      ' The DPI conversion is delegated to CavityData, with this form passed as the surface whose
      ' DPI is used.
      Return CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
   End Function

   Public Function ChangeValueToBaseDPI(ByVal Value As Double) As Double
      Dim draw = Me.CreateGraphics()
      Dim ConvertedValue As Double
      ' Scales a value measured at the screen's horizontal DPI back to 96 DPI. For example, at 144
      ' DPI the value 30 becomes 30 × 96 / 144 = 20. The Graphics object is created only to read
      ' DpiX and is disposed straight away.
      ConvertedValue = Value * 96 / draw.DpiX
      draw.Dispose()
      Return ConvertedValue
   End Function

   Private Sub DrawCavityPreviewWithUndercut()
      Dim mUndercutsColl As New Collection
      If Not CavityDataToEdit Is Nothing Then
         ' Only undercuts flagged as built into the cavity are drawn. With no cavity being edited,
         ' an empty collection is passed and the preview shows no undercuts.
         Dim UndercutDataToIncludeColl As Collection = CavityDataToEdit.GetUndercutsAttachedWithThisCavity()
         For Each strUndercutData As mUndercutData In UndercutDataToIncludeColl
            If strUndercutData.IsBuiltInCavity Then
               Dim mUndercut As New CUnderCut
               PopulateUCData(mUndercut, strUndercutData)
               mUndercutsColl.Add(mUndercut)
            End If
         Next
      End If
      Try
         ' If drawing with undercuts throws, the plain drawing is used instead, so the preview
         ' still appears.
         cavityXSectionControl.DrawWithUndercuts(True, , mUndercutsColl)

      Catch ex As Exception
         cavityXSectionControl.Draw()
      End Try
   End Sub
   Private Sub PopulateUCData(ByRef mUndercut As CUnderCut, ByVal UndercutData As mUndercutData)
      ' Nothing is copied unless both objects exist. Each dimension passes through
      ' MOrificePlug.evaluateCircleDia before it is stored.
      If Not mUndercut Is Nothing And Not UndercutData Is Nothing Then
         mUndercut.Diameter = MOrificePlug.evaluateCircleDia(UndercutData.Diameter)
         mUndercut.Depth = MOrificePlug.evaluateCircleDia(UndercutData.Depth)
         mUndercut.Height = MOrificePlug.evaluateCircleDia(UndercutData.Height)
         mUndercut.OffsetDistance = MOrificePlug.evaluateCircleDia(UndercutData.Offset)
         mUndercut.IsBuiltInCavity = UndercutData.IsBuiltInCavity
         ' Free10 carries the parent port index as text.
         mUndercut.Free10 = CStr(UndercutData.ParentCavityPortIndex)
         ' The rotation is rounded to three decimals, so 12.34567 becomes 12.346. A non-numeric
         ' rotation makes CDbl throw, and DrawCavityPreviewWithUndercut does not catch that.
         mUndercut.Rotation = Math.Round(CDbl(UndercutData.Rotation), 3)
      End If
   End Sub
   Private Function ChangeValueAccordingToDPI(ByVal Value As Double) As Double
      Return CavityData.ChangeDimValueAccordingToDPI(Value, Me)
   End Function

   Private Function GetAttachedOrificeData(ByVal oCavityData As CavityData, ByRef OrificeCavityName As String) As Boolean
      ' Only cavities of type CV or Port can have orifice data. The type is trimmed and compared
      ' case-insensitively.
      If Not Trim(oCavityData.CavityType).ToLowerInvariant = "CV".ToLowerInvariant And Not Trim(oCavityData.CavityType).ToLowerInvariant = "Port".ToLowerInvariant Then
         Return False
      End If

      Dim blnRetValue As Boolean = False
      Try
         Dim objDummyXMLDoc As New Xml.XmlDocument
         Dim strXml As String = oCavityData.AddedOrificeData
         If strXml Is Nothing Then
            blnRetValue = False
            ' Exit Try jumps past the outer Try, so a missing or blank XML string returns False.
            Exit Try
         ElseIf strXml.Trim = String.Empty Then
            blnRetValue = False
            Exit Try
         End If

         Try
            objDummyXMLDoc.LoadXml(strXml)
            ' The XML must parse and its root must be named OrificeData, in any letter case.
            ' Otherwise the method returns False without touching OrificeCavityName.
            If Not objDummyXMLDoc.DocumentElement.Name.ToLowerInvariant = "OrificeData".ToLowerInvariant Then
               blnRetValue = False
               Exit Try
            Else

               blnRetValue = True
            End If
         Catch ex As Exception
            blnRetValue = False

            Exit Try

         End Try

         If blnRetValue Then

            ' Each child with a CavityName attribute overwrites OrificeCavityName, so the last one
            ' wins. The result is True whenever the root is valid, even if no child names a
            ' cavity.
            For Each objNode As Xml.XmlNode In objDummyXMLDoc.DocumentElement.ChildNodes

               If Not objNode.Attributes.GetNamedItem("CavityName") Is Nothing Then
                  OrificeCavityName = objNode.Attributes.GetNamedItem("CavityName").Value
               End If

            Next
         End If
      Catch ex As Exception

      End Try
      Return blnRetValue
   End Function

End Class
