' Provides cavity-editing commands for a SolidWorks part document through a COM-creatable class.
' The constructor validates the application and document, runs the access check, and fills the
' shared fields the commands rely on: swApp, model, LengthUnit, oLayoutVariables and the resource
' manager. Every command except GetCavityAngularHoleCavityData returns at once unless construction
' set IsInitialised. Most commands refuse to run while the model reports a blocking state, then
' open a form obtained through GetInstance and optionally pass it a preselected cavity. Delete,
' suppress and rotate change the model directly, wrapping their work in one undo object with the
' feature tree and graphics paused.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports System.Runtime.InteropServices
Imports VESTCavityBrowser975
Imports VESTORingGroove975
Imports VESTCreateSlot975
Imports VESTVirtualFeature975
Imports CyvaVex
Imports VESTDatabaseutility975
Imports VESTReadCavityData975.Extensions.classes
Imports VestLocalization
Imports System.Windows.Forms

<ProgId("EditCavity_NET.EditCavity")>
Partial Public Class EditCavity
	Const CavityLimitMsgTitle = "MDTools (Eval) Version"
	''' <summary>
	''' These hold the user's InputDimValOnCreate and ShowSketchOnReconstruct settings from before
	''' InsertNewCavity turns them off, so that only settings that were on get switched back on.
	''' </summary>
	Dim ToggleInputDimnValueOnCreate As Boolean
	Dim ToggleShowSketch As Boolean
	''' <summary>
	''' Holds the cavity features for delete, suppress and rotate, and keeps the last collection
	''' passed to any of them. A later call without a collection reuses it, and a new instance gets
	''' this empty one.
	''' </summary>
	Dim oCollection As New Collection
	Dim FaccessCode As String
	''' <summary>
	''' Stays False when either constructor argument is Nothing, when the document is not a part, or
	''' when the access check refuses.
	''' </summary>
	Dim IsInitialised As Boolean = False
	Dim objResManager As ResManager

' 	Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal strAccessCode As String, Optional ByVal isDeleteFromBrowser As Boolean = False)
' 		' Both arguments must be set and the document must be a part. Otherwise IsInitialised
' 		' stays False and every command below exits at once.
' 		If Not Value Is Nothing And Not oDocument Is Nothing Then
' 			' Check that the current document is a part document.
' 			If oDocument.GetType() = swDocumentTypes_e.swDocPART Then
' 				objResManager = New ResManager
' 				swApp = Value
' 				model = oDocument
' 				FaccessCode = strAccessCode
' 				IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, model, False)
' 				' A delete started from the browser skips IsOperationAllowed, so deleting
' 				' still works when the access check would refuse other commands.
' 				If isDeleteFromBrowser Then
' 					oLayoutVariables = New LayoutVariables(swApp, model)
' 					LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
' 					IsInitialised = True
' 				Else
' 					If IsOperationAllowed(swApp, strAccessCode) Then
' 						oLayoutVariables = New LayoutVariables(swApp, model)
' 						LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
' 						IsInitialised = True
' 					Else
' 						IsInitialised = False
' 					End If
' 				End If
' 			Else
' 				IsInitialised = False
' 			End If
' 		End If
' 	End Sub

	Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal strAccessCode As String, Optional ByVal isDeleteFromBrowser As Boolean = False, Optional ByVal CheckLessThanAllowedCavitiesCount As Boolean = False)
		' If either argument is Nothing, no field is assigned and IsInitialised keeps its default
		' of False.
		If Not Value Is Nothing And Not oDocument Is Nothing Then
			' Check that the current document is a part document.
			If oDocument.GetType() = swDocumentTypes_e.swDocPART Then
				objResManager = New ResManager
				' The same ResManager is also stored in resManager, so one localizing instance is
				' reachable under both names.
				resManager = objResManager
				swApp = Value
				model = oDocument
				FaccessCode = strAccessCode
				' Virtual mode is read once here. ShowHideCavityID reads it again when it is
				' called.
				IsVirtualCavity = LayoutVariables.IsVirtualMode(swApp, model, False)
				' A delete started from the browser skips IsOperationAllowed, so deletion still
				' works when the access check would refuse other commands. Apart from that, both
				' branches set up the same layout helper and length unit.
				If isDeleteFromBrowser Then '''Code for delete must be same as earlier
					oLayoutVariables = New LayoutVariables(swApp, model)
					' LengthUnit is passed to the forms and helpers below. The CavityData objects
					' built in this class use meters instead.
					LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
					IsInitialised = True
				Else
					' If the check refuses, the layout helper and unit are never created, and the
					' IsInitialised guard keeps every command away from them.
					If IsOperationAllowed(swApp, strAccessCode, CheckLessThanAllowedCavitiesCount) Then
						oLayoutVariables = New LayoutVariables(swApp, model)
						LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(swApp, model, True)
						IsInitialised = True
					Else
						IsInitialised = False
					End If
				End If
			Else
				IsInitialised = False
			End If
		End If
	End Sub

	WriteOnly Property SelectedFaceForSchmatic As Face2
		Set(ByVal value As Face2)
			SelectedFaceSch = value
		End Set
	End Property
	WriteOnly Property SelectedPointForSchmatic As MathPoint
		Set(ByVal value As MathPoint)
			SelectedPointSch = value
		End Set
	End Property
	''' <summary>
	''' The browser set here is the one deleteCavityFromFlyout pauses and refreshes. If it is never
	''' set, those steps are skipped.
	''' </summary>
	WriteOnly Property MDToolsBrowser As CavityBrowser
		Set(ByVal Value As CavityBrowser)
			objMDToolsBrowser = Value
		End Set
	End Property

	Public Sub ConnectToCavity(Optional ByVal SelectedCav As SolidWorks.Interop.sldworks.Feature = Nothing)
		If IsInitialised = False Then Exit Sub
		Dim oform As frmConnectCavities
		' GetBlockingState False means no other command holds the model. Otherwise the user is
		' told to wait and no form opens.
		If model.GetBlockingState = False Then
			oform = frmConnectCavities.GetInstance(swApp, model, LengthUnit)
			oform.showForm()
			If Not SelectedCav Is Nothing Then
				oform.ConnectingCavity = SelectedCav
				oform.ProcessSelectedCavity()
			End If
			' Setting oform to Nothing only drops this method's reference and does not close the
			' form.
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub
	Public Sub Copy(Optional ByVal SelectedCav As SolidWorks.Interop.sldworks.Feature = Nothing, Optional ByVal ShowAtMousePosition As Boolean = False, Optional ByVal xLoc As Integer = 0, Optional ByVal yLoc As Integer = 0)
		If IsInitialised = False Then Exit Sub
		Dim oform As frmCopyCavity
		If model.GetBlockingState = False Then
			oform = frmCopyCavity.GetInstance(swApp, model, LengthUnit)
			' Copy checks for a Nothing form, so if GetInstance returns none the command ends
			' silently.
			If oform Is Nothing Then Exit Sub
			' The position values are set before ShowForm so the form can open at xLoc and yLoc
			' when ShowAtMousePosition is True.
			oform.ShowAtMouseLocation = ShowAtMousePosition
			oform.XLoc = xLoc
			oform.YLoc = yLoc
			oform.ShowForm()
			If Not SelectedCav Is Nothing Then
				oform.ProcessSelectedCavity(SelectedCav)
			End If
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub
	Public Sub LocateCavity()
		If IsInitialised = False Then Exit Sub
		Dim oform As frmLocateCavity
		If model.GetBlockingState = False Then
			' The form class receives the resource manager before GetInstance is called.
			frmLocateCavity.SetResourceManager(objResManager)
			oform = frmLocateCavity.GetInstance(swApp, model)
			If Not oform Is Nothing Then
				oform.showForm()
			End If
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub
	Public Sub InsertXDrillPlug()
		If IsInitialised = False Then Exit Sub
		Dim oform As Insert_Construction_Holes
		If model.GetBlockingState = False Then
			Insert_Construction_Holes.SetResourceManager(objResManager)
			oform = Insert_Construction_Holes.GetInstance(swApp, model)
			If Not oform Is Nothing Then
				' The form is shown non-modally, owned by the SolidWorks main window wrapped from
				' its frame handle.
				oform.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
			End If
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub
	Public Sub CutAndPasteForSwapCavities(ByRef CavityObj1 As SolidWorks.Interop.sldworks.Feature, ByRef FacePoint1 As MathPoint, ByRef FaceObj1 As Face2, ByRef CavityObj2 As SolidWorks.Interop.sldworks.Feature, ByRef FacePoint2 As MathPoint, ByRef FaceObj2 As Face2)
		If IsInitialised = False Then Exit Sub
		' The shared swap counter is reset before each swap.
		mdlCutOrCopyAndPasteCavity.SwapCavityArrCount = 0
		Dim oCavPlane As New CavityByRevolution(swApp, model, LengthUnit)
		' Both cavities, each with its picked point and face, go ByRef to
		' CavityByRevolution.SwapTwoCavities. A False result leads to no further action here.
		If oCavPlane.SwapTwoCavities(CavityObj1, FacePoint1, FaceObj1, CavityObj2, FacePoint2, FaceObj2) = False Then
		End If
	End Sub

	Public Sub CutAndPaste(Optional ByVal SelectedCav As SolidWorks.Interop.sldworks.Feature = Nothing)
		If IsInitialised = False Then Exit Sub
		Dim oform As frmCutPaste
		If model.GetBlockingState = False Then
			oform = frmCutPaste.GetInstance(swApp, model, LengthUnit)
			If oform Is Nothing Then Exit Sub
			' oCav is assigned even when SelectedCav is Nothing, which clears any cavity a reused
			' instance still held.
			oform.oCav = SelectedCav
			oform.ShowForm()
			If Not SelectedCav Is Nothing Then
				oform.ProcessSelectedCavity()
			End If
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub

	Public Sub InsertNewCavity()
		If IsInitialised = False Then Exit Sub
		Dim oform As frmInsertCavity
		If model.GetBlockingState = False Then
			' Both preferences are read before being forced off so they can be restored
			' afterwards.
			ToggleInputDimnValueOnCreate = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
			ToggleShowSketch = swApp.GetUserPreferenceToggle(swUserPreferenceToggle_e.swShowSketchOnReconstruct)
			' AutoSolveToggle flips the auto-solve state rather than setting it, so the matching
			' call after ShowForm returns it to where it was.
			model.AutoSolveToggle()
			swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)
			swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swShowSketchOnReconstruct, False)
	
			' Unlike the other commands, a new form is constructed here instead of being taken
			' from GetInstance.
			oform = New frmInsertCavity(swApp, model, LengthUnit)
			oform.ShowForm()
			
			' Only settings that were on are turned back on. A setting that was already off stays
			' off, which is its original state.
			If ToggleInputDimnValueOnCreate = True Then swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, True)
			If ToggleShowSketch = True Then swApp.SetUserPreferenceToggle(swUserPreferenceToggle_e.swShowSketchOnReconstruct, True)
			model.AutoSolveToggle()
			
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub

	Public Sub AlignCavities(Optional ByVal oCavity As Feature = Nothing)
		If IsInitialised = False Then Exit Sub
		Dim oform As frmAllignCavity
		If model.GetBlockingState = False Then
			oform = frmAllignCavity.GetInstance(swApp, model, LengthUnit)
			oform.ShowForm()
			If Not oCavity Is Nothing Then
				oform.ProcessFirstCavitySelection(oCavity)
			End If
			oform = Nothing
		Else
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
		End If
	End Sub

	Public Sub ShowHideCavityID()
		If IsInitialised = False Then Exit Sub
		Dim oform As frmShowID
		On Error Resume Next

		' In virtual mode the command only shows a message. On Error Resume Next above lets any
		' failure while opening the form pass without a message.
		If LayoutVariables.IsVirtualMode(swApp, model, False) Then
			MsgBox(objResManager.GetString("ThisCommandDoesNotSupportVirtualCavityDesign"), MsgBoxStyle.OkOnly, "MDTools")
		Else
			frmShowID.SetResourceManager(objResManager)
			oform = frmShowID.GetInstance(swApp, model, LengthUnit)
			oform.ShowForm()
			oform = Nothing
		End If
	End Sub

	Public Sub GetCavityAngularHoleCavityData(ByRef oCavityData As CavityData)
		' Builds data for AngleHoleFeature in meters with no model, and returns it through the
		' ByRef argument. It skips the IsInitialised check and relies only on swApp and
		' AngleHoleFeature.
		oCavityData = New CavityData(swApp, AngleHoleFeature, Nothing, swLengthUnit_e.swMETER)
	End Sub

	Public Sub ShowHideFPEnvelope()
		If IsInitialised = False Then Exit Sub
		frmDisplayFPEnvelope.SetResourceManager(objResManager)
		Dim oform As frmDisplayFPEnvelope
		' This command and HideUnHideCavitiesCenter skip the blocking-state check. They open their
		' form modally with ShowDialog, so the method returns only after the form closes.
		oform = frmDisplayFPEnvelope.GetInstance(swApp, model, LengthUnit)
		oform.ShowDialog(New SolidWorksWindow(swApp.Frame.GetHWnd))
		oform = Nothing
	End Sub

	Public Sub HideUnHideCavitiesCenter()
		If IsInitialised = False Then Exit Sub
		frmHideUnHideCavitiesCenter.SetResourceManager(objResManager)
		Dim oform As frmHideUnHideCavitiesCenter
		oform = frmHideUnHideCavitiesCenter.GetInstance(swApp, model, LengthUnit)
		oform.ShowDialog(New SolidWorksWindow(swApp.Frame.GetHWnd))
		oform = Nothing
	End Sub

	''' <summary>
	''' ShowWarning defaults to False, so a caller that passes only a collection deletes without
	''' being asked.
	''' </summary>
	Public Sub deleteCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False, Optional ByVal ShowWarning As Boolean = False)
		Dim isWholeFootprint As Boolean
		If IsInitialised = False Then Exit Sub
		On Error Resume Next
		If Not model.GetBlockingState = False Then
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
			Exit Sub
		End If
		' With no collection passed, isWholeFootprint stays False and the stored oCollection is
		' deleted.
		If oCavityObjectCollection Is Nothing Then
		Else
			oCollection = oCavityObjectCollection
			isWholeFootprint = isCommandForWholeFootprint
		End If

		If oCollection Is Nothing Then Exit Sub

		Dim strDeleteMessage As String = String.Empty

		' Example: for one cavity with ShowWarning True, a whole-footprint delete asks "Delete
		' <ComponentID>?" and otherwise names DisplayName. If PrepareCavityForRead fails, it falls
		' back to the feature Name. Several cavities get one generic question, and an empty
		' collection builds no message.
		If oCollection.Count = 1 Then
			If ShowWarning Then
				Dim oCavity As New CavityData(swApp, oCollection.Item(1), model, swLengthUnit_e.swMETER)
				If oCavity.PrepareCavityForRead Then
					If isCommandForWholeFootprint Then
						strDeleteMessage = objResManager.GetString("Delete") & " " & oCavity.ComponentID & "?"
					Else
						strDeleteMessage = objResManager.GetString("Delete") & " " & oCavity.DisplayName & "?"
					End If
				Else
					strDeleteMessage = objResManager.GetString("Delete") & " " & oCollection.Item(1).Name & "?"
				End If
				oCavity = Nothing
			End If
		ElseIf oCollection.Count > 1 Then
			strDeleteMessage = objResManager.GetString("DeleteSelectedCavities") & "?"
		End If
		' The prompt appears only when a message was built and ShowWarning is True. Any answer
		' other than Yes leaves the model untouched.
		If strDeleteMessage <> String.Empty And ShowWarning = True Then
			If MsgBox(strDeleteMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
				Exit Sub
			End If
		End If
		' Selection is cleared first. One undo object then spans the whole deletion, so it undoes
		' as a single step named DeleteCavity.
		model.ClearSelection2(True)
		model.Extension.StartRecordingUndoObject()
		' Tree and graphics updates pause while features are removed. Because of On Error Resume
		' Next, an error inside DeleteCollection still reaches the lines that turn them back on.
		model.FeatureManager.EnableFeatureTree = False
		model.FeatureManager.EnableFeatureTreeWindow = False
		model.ActiveView.EnableGraphicsUpdate = False

		If oLayoutVariables.DeleteCollection(swApp, model, oCollection, isWholeFootprint, True) Then
		Else
			' A False result only clears the error state. The method carries on to restore the
			' display and close the undo object.
			Err.Clear()
		End If

		' Enable updates
		model.FeatureManager.EnableFeatureTree = True
		model.FeatureManager.EnableFeatureTreeWindow = True
		model.ActiveView.EnableGraphicsUpdate = True
		' A single rebuild follows all deletions and comes before the undo object is closed.
		model.EditRebuild3()
		model.Extension.FinishRecordingUndoObject("DeleteCavity")
	End Sub


	''' <summary>
	''' Works like deleteCavity, but for a footprint's own cavity it offers to delete the whole
	''' footprint, and it holds back browser refreshes while deleting.
	''' </summary>
	Public Sub deleteCavityFromFlyout(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False, Optional ByVal ShowWarning As Boolean = False)
		''Function for deleting cavities when called from front end Cavities menu
		Dim isWholeFootprint As Boolean
		If IsInitialised = False Then Exit Sub
		On Error Resume Next
		If Not model.GetBlockingState = False Then
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
			Exit Sub
		End If
		If oCavityObjectCollection Is Nothing Then
		Else
			oCollection = oCavityObjectCollection
			isWholeFootprint = isCommandForWholeFootprint
		End If

		If oCollection Is Nothing Then Exit Sub

		Dim strDeleteMessage As String = String.Empty

		If oCollection.Count = 1 Then
			If ShowWarning Then
				Dim oCavity As New CavityData(swApp, oCollection.Item(1), model, swLengthUnit_e.swMETER)
				If oCavity.PrepareCavityForRead Then
					If isCommandForWholeFootprint Then
						strDeleteMessage = objResManager.GetString("Delete") & " " & oCavity.ComponentID & "?"
					Else
						' A cavity counts as the footprint's own when IsFootPrint is True and
						' FootPrintID equals CavityID. The question then names the footprint by
						' ComponentID.
						If oCavity.IsFootPrint = True And oCavity.FootPrintID = oCavity.CavityID Then
							strDeleteMessage = objResManager.GetString("DoYouWantToDeleteTheWholeFootprint") & " " & oCavity.ComponentID & "?"
							If strDeleteMessage <> String.Empty And ShowWarning = True Then
								' Answering No here ends the command without deleting anything,
								' not even the single cavity.
								If MsgBox(strDeleteMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
									Exit Sub
								End If
							End If
							model.ClearSelection2(True)
							model.Extension.StartRecordingUndoObject()
							model.FeatureManager.EnableFeatureTree = False
							model.FeatureManager.EnableFeatureTreeWindow = False
							model.ActiveView.EnableGraphicsUpdate = False

							' Whole-footprint deletion is passed as True here, whatever
							' isCommandForWholeFootprint was.
							If oLayoutVariables.DeleteCollection(swApp, model, oCollection, True, True) Then
							Else
								Err.Clear()
							End If

							' Enable updates
							model.FeatureManager.EnableFeatureTree = True
							model.FeatureManager.EnableFeatureTreeWindow = True
							model.ActiveView.EnableGraphicsUpdate = True
							model.EditRebuild3()
							model.Extension.FinishRecordingUndoObject("DeleteCavity")

							' Returns before the browser handling below, so this path neither sets
							' differUpdate nor calls UpdateBrowser.
							Exit Sub '''If Whole Footprint is Confirmed for Delete
						Else
							strDeleteMessage = objResManager.GetString("Delete") & " " & oCavity.DisplayName & "?"
						End If
					End If
				Else
					strDeleteMessage = objResManager.GetString("Delete") & " " & oCollection.Item(1).Name & "?"
				End If
				oCavity = Nothing
			End If
		ElseIf oCollection.Count > 1 Then
			strDeleteMessage = objResManager.GetString("DeleteSelectedCavities") & "?"
		End If
		If strDeleteMessage <> String.Empty And ShowWarning = True Then
			If MsgBox(strDeleteMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
				Exit Sub
			End If
		End If
		If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = True ''Prevents the cavity browser from updating during delete
		model.ClearSelection2(True)
		model.Extension.StartRecordingUndoObject()
		model.FeatureManager.EnableFeatureTree = False
		model.FeatureManager.EnableFeatureTreeWindow = False
		model.ActiveView.EnableGraphicsUpdate = False

		If oLayoutVariables.DeleteCollection(swApp, model, oCollection, isWholeFootprint, True) Then
		Else
			Err.Clear()
		End If

		' Enable updates
		model.FeatureManager.EnableFeatureTree = True
		model.FeatureManager.EnableFeatureTreeWindow = True
		model.ActiveView.EnableGraphicsUpdate = True
		model.EditRebuild3()
		model.Extension.FinishRecordingUndoObject("DeleteCavity")
		' differUpdate is lowered only after the undo object is closed. A single UpdateBrowser
		' then shows the result of all deletions at once.
		If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.differUpdate = False
		If Not objMDToolsBrowser Is Nothing Then objMDToolsBrowser.UpdateBrowser()
	End Sub

	''' <summary>
	''' There is no confirmation prompt here; every item in the collection is processed.
	''' </summary>
	Public Sub SuppressUnsuppressCavity(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal isCommandForWholeFootprint As Boolean = False)
		Dim isWholeFootprint As Boolean
		If IsInitialised = False Then Exit Sub
		On Error Resume Next
		If Not model.GetBlockingState = False Then
			MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
			Exit Sub
		End If
		If oCavityObjectCollection Is Nothing Then
		Else
			oCollection = oCavityObjectCollection
			isWholeFootprint = isCommandForWholeFootprint
		End If

		If oCollection Is Nothing Then Exit Sub

		' One undo object spans the loop, so all items change in a single undo step.
		model.Extension.StartRecordingUndoObject()
		' i is a Short, so the loop can count only up to 32767.
		Dim i As Short

		For i = 1 To oCollection.Count
			' Updates are paused and restored, and the model is rebuilt, for each item in turn
			' rather than once at the end.
			model.FeatureManager.EnableFeatureTree = False
			model.FeatureManager.EnableFeatureTreeWindow = False
			model.ActiveView.EnableGraphicsUpdate = False

			' Collection items are 1-based, matching the loop from 1 to Count.
			If oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oCollection.Item(i), isWholeFootprint) Then
			Else
				Err.Clear()
			End If

			model.FeatureManager.EnableFeatureTree = True
			model.FeatureManager.EnableFeatureTreeWindow = True
			model.ActiveView.EnableGraphicsUpdate = True
			model.EditRebuild3()
			model.ClearSelection2(True)
		Next i
		model.Extension.FinishRecordingUndoObject("SuppressUnsuppressCavity")
	End Sub

	Public Sub RotateFootprint(Optional ByVal oCavityObjectCollection As Collection = Nothing, Optional ByVal strFPAngle As String = "")
		Dim oSelectedPoint As MathPoint
		If IsInitialised = False Then Exit Sub
		Dim FPAngle As String

		' A blocking state jumps to ErrorForRotate, which shows the wait message.
		If Not model.GetBlockingState = False Then
			GoTo ErrorForRotate
		Else
			' The default angle is the string "90", used whenever no angle text is passed.
			FPAngle = "90"

			Dim oUtil As New SysaVo.Utility(swApp, model, LengthUnit)

			' With no collection passed, the stored oCollection is rotated by 90.
			If oCavityObjectCollection Is Nothing Then
			Else
				If strFPAngle.Trim = "" Then
					' With a collection but blank angle text, SelectObject is called with FPAngle.
					' Its returned collection is then replaced by the passed one, and FPAngle as
					' it stands afterwards is the angle used.
					oCollection = oUtil.SelectObject(SysaVo.Utility.SelectionObject.Cavity, oSelectedPoint, False, False, False, FPAngle, 4, Nothing, Nothing)

					oCollection = Nothing
					oCollection = New Collection
					oCollection = oCavityObjectCollection
				Else
					oCollection = oCavityObjectCollection
					FPAngle = strFPAngle
				End If
			End If

			oUtil = Nothing
			oSelectedPoint = Nothing

			If Not oCollection Is Nothing Then
				model.Extension.StartRecordingUndoObject()
				model.FeatureManager.EnableFeatureTree = False
				model.FeatureManager.EnableFeatureTreeWindow = False
				model.ActiveView.EnableGraphicsUpdate = False
				Dim Col As Object
				Dim i As Short
				' Each item is rotated by RotateFootprintByAngle with the same angle. The single
				' rebuild comes after the loop and before updates are turned back on.
				For i = 1 To oCollection.Count
					Col = oCollection.Item(i)
					RotateFootprintByAngle(swApp, model, Col, FPAngle)
					Col = Nothing
				Next i
				model.EditRebuild3()
				model.ClearSelection2(True)
				model.FeatureManager.EnableFeatureTree = True
				model.FeatureManager.EnableFeatureTreeWindow = True
				model.ActiveView.EnableGraphicsUpdate = True

				model.Extension.FinishRecordingUndoObject("RotateFootprint")
			End If
		End If
		' Exit Sub keeps the normal path from falling through into the label below.
		Exit Sub
ErrorForRotate:
		MsgBox(objResManager.GetString("PreviousCommandIsStillActivePleaseWait"), vbInformation, "MDTools")
	End Sub
End Class
