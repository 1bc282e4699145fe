' Handles the OK button of a cavity move dialog in a SolidWorks part. It validates the four
' distance fields, checks that a slot stays within its parent cavity's largest drill diameter, and
' then computes and applies the cavity's new center. The new center is held in form-level state
' along with oCoordSystem and the bounds minX..maxY. For the bounds check it is taken into the
' coordinate system's local frame, and it goes back to model space before the move. After the
' move, each suppressed cavity in oSuppressedCavColl is passed back through
' SuppressUnSuppressCavityOrFP and a change identifier is stored for drawings. Feature errors then
' trigger a repair attempt before the form closes.
Imports SldWorks = SolidWorks.Interop.sldworks
Imports SwConst = SolidWorks.Interop.swconst

Partial Class frmMove
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		'Validations

		If Not IsNumeric(txtDistX.Text) Then
			MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
			txtDistX.Focus()
			Exit Sub
		End If
		If Not IsNumeric(txtDistY.Text) Then
			MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
			txtDistY.Focus()
			Exit Sub
		End If
		If Not IsNumeric(txtIncDistX.Text) Then
			MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
			txtIncDistX.Focus()
			Exit Sub
		End If
		If Not IsNumeric(txtIncDistY.Text) Then
			MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
			txtIncDistY.Focus()
			Exit Sub
		End If

		' Only slots are range-checked. The parent's maximum drill diameter, the slot's angle,
		' diameter and alpha, and the typed increments all go to IsSlotWithInParentCavDrill. A
		' False result stops the move before anything changes.
		If Me.IsSlotSelected = True Then
			If IsSlotWithInParentCavDrill((Me.GetSlotParentMaxDrillDia(pCavityData)), MOrificePlug.evaluateCircleDia(oCavData.Circle0Angle), MOrificePlug.evaluateCircleDia(oCavData.Circle0Dia), MOrificePlug.evaluateCircleDia(oCavData.AngleAlpha), MOrificePlug.evaluateCircleDia(Me.txtIncDistX.Text), MOrificePlug.evaluateCircleDia(Me.txtIncDistY.Text)) = False Then
				MsgBox(resManager.GetString("SlotIsOutsideTheParentCavityMaximumDrillDiameter"), MsgBoxStyle.OkOnly, "MDTools")
				Exit Sub
			End If
		End If

		System.Windows.Forms.Application.DoEvents()

		' The highlight is removed while graphics updates are off, and updates are re-enabled
		' straight after so the view redraws once.
		partDoc.ActiveView.EnableGraphicsUpdate = False
		CommonFunctions.RemoveHighLightFromCavity(oCavData.swFeature)
		partDoc.ActiveView.EnableGraphicsUpdate = True
		' For slots, a typed 0 increment is replaced by ZeroTolrenceValue. Every later read of
		' these fields, including the dimension values set further down, then sees that value
		' instead of 0.
		If Me.IsSlotSelected = True Then
			If CDbl(txtIncDistX.Text) = 0 Then
				txtIncDistX.Text = (ZeroTolrenceValue)
			End If
			If CDbl(txtIncDistY.Text) = 0 Then
				txtIncDistY.Text = (ZeroTolrenceValue)
			End If

		End If

		'********************** Move Cavity ************************************
		If changeCavityLocation(True, False, False, True) = True Then

			' Virtual cavities skip this. The Collection is one-based, so the loop runs from 1 to
			' Count.
			If oSuppressedCavColl.Count > 0 And oCavData.IsVirtual = False Then
				Dim i As Short
				For i = 1 To oSuppressedCavColl.Count
					oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oSuppressedCavColl.Item(i), False)
				Next
			End If
			System.Windows.Forms.Application.DoEvents()
			' The inverse transform puts oNewCavityCenter in oCoordSystem's local frame, so its X
			' and Y can be compared with minX..maxX and minY..maxY.
			oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse())
			Dim oCenterPt As SldWorks.MathPoint
			Dim oTransPt As SldWorks.MathVector
			Dim oVector As SldWorks.MathPoint
			Dim oSketch As SldWorks.Sketch

			' For a footprint member that is not the footprint's own cavity, the translation is
			' measured in the local frame as new center minus current center. For example, a
			' member at (10,5) moved to (14,5) gives oTransPt (4,0).
			If oCavData.IsFootPrint = True And oCavData.CavityID <> oCavData.FootPrintID Then
				If oCavData.CavityCenterModelCord(oCenterPt) = True Then
				End If
				oCenterPt = oCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse())
				oTransPt = oNewCavityCenter.Subtract(oCenterPt)
				' The lookup fills oCav with the parent cavity. On failure, oCavData is cleared,
				' the message is shown and the flag is set, and the handler exits without moving
				' anything.
				If oCavData.GetFootPrintParentCavity(oCav) = True Then
				Else
					oCavData = Nothing
					MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
					bInvalidFootprint = True
					Exit Sub
				End If
				' oCavData now describes the parent cavity, so from here on the parent is moved,
				' not the member the user picked.
				oCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCav, partDoc, LengthUnit)
				If oCavData.PrepareCavityForRead = False Then
					MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
					bInvalidFootprint = True
					Exit Sub
				End If
				' The parent's start point is its model center, or for a sun cavity its center
				' point on the face. It is then shifted by oTransPt in the local frame, so a
				' parent at (0,0) with oTransPt (4,0) lands at (4,0).
				If oCavData.IsSunCavity = False Then
					If oCavData.CavityCenterModelCord(oNewCavityCenter) = True Then
					End If
				Else
					oNewCavityCenter = (oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility))
				End If

				oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse())
				oNewCavityCenter = oNewCavityCenter.AddVector(oTransPt)

				' The bounds are inclusive. A point outside them closes the form with no move and
				' no message.
				If oNewCavityCenter.ArrayData(0) >= minX And oNewCavityCenter.ArrayData(0) <= maxX And oNewCavityCenter.ArrayData(1) >= minY And oNewCavityCenter.ArrayData(1) <= maxY Then
					oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)
				Else
					Me.Close()
					Exit Sub
				End If
			Else
				If oNewCavityCenter.ArrayData(0) >= minX And oNewCavityCenter.ArrayData(0) <= maxX And oNewCavityCenter.ArrayData(1) >= minY And oNewCavityCenter.ArrayData(1) <= maxY Then
					oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)
				Else
					Me.Close()
					Exit Sub
				End If
			End If
			If bInvalidFootprint = True Then
				Me.Close()
				Exit Sub
			End If
			' From here runtime errors fall through to the next statement, so the tree, graphics
			' and display settings below are still restored. The error is then shown, and the
			' move is neither logged nor repaired.
			On Error Resume Next
			' For virtual cavities, undo recording and the tree and graphics suppression open here
			' and are closed by the matching block after the move.
			If oCavData.IsVirtual Then
				partDoc.Extension.StartRecordingUndoObject()
				partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
				partDoc.FeatureManager.EnableFeatureTree = False
				partDoc.FeatureManager.EnableFeatureTreeWindow = False
				partDoc.ActiveView.EnableGraphicsUpdate = False
				partDoc.SetAddToDB(True)
				partDoc.SetDisplayWhenAdded(False)
			End If

			If IsSlotSelected = False Then
				' A footprint moves whole: its members keep their offsets from the parent.
				If oCavData.IsFootPrint Then
					oCavData.MoveFootprintUsingChildCavity(oNewCavityCenter)
				Else
					oCavData.MoveCavity(oNewCavityCenter, oCavData.IsSunCavity)
				End If
			Else
				If oCavData.IsVirtual Then
					oCavData.MoveCavity(oNewCavityCenter, oCavData.IsSunCavity)
				Else
					' A real slot gets its own undo recording and suppression, which are closed
					' after the rebuild inside this branch.
					partDoc.Extension.StartRecordingUndoObject()
					partDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
					partDoc.FeatureManager.EnableFeatureTree = False
					partDoc.FeatureManager.EnableFeatureTreeWindow = False
					partDoc.ActiveView.EnableGraphicsUpdate = False
					partDoc.SetAddToDB(True)
					partDoc.SetDisplayWhenAdded(False)
					' The slot sketch is searched for a point coincident with the parent's center.
					' If one is found, that relation and the dimensions are deleted, the slot is
					' moved, and ConstrainCavity re-ties it to the parent.
					oCavData.GetSlotSketch(oSketch)
					pCavityData.CavityCenterModelCord(oVector)
					Dim oCoIncPt As SldWorks.SketchPoint
					oCoIncPt = GetCoIncidentPoint(oSketch, oVector)
					If (oCoIncPt Is Nothing) = False Then
						DeleteCoIncedentConstraint(oSketch, oCoIncPt)
						DeleteDimensioning(oSketch, oCavData)
						oCavData.MoveCavity(oNewCavityCenter, oCavData.IsSunCavity)
						ConstrainCavity(oCavData, pCavityData)
					Else
						' Free8 holds the names of the slot's two increment dimensions, separated
						' by a semicolon.
						If (oCavData.Free8.Trim() <> "") Then
							Dim oT1 As SldWorks.MathVector
							Dim oT2 As SldWorks.MathVector
							' Both vectors run from the center to the parent. For example, parent
							' (0,0,0), old (5,3,0) and new (8,3,0) give oT1 (-5,-3,0) and oT2
							' (-8,-3,0). Every sign matches, so the existing dimensions only get
							' new values. A zero component matches only another zero.
							oT1 = oVector.ConvertToVector.Subtract(oCavityCenter.ConvertToVector)
							oT2 = oVector.ConvertToVector.Subtract(oNewCavityCenter.ConvertToVector)
							If Math.Sign(oT1.ArrayData(0)) = Math.Sign(oT2.ArrayData(0)) And Math.Sign(oT1.ArrayData(1)) = Math.Sign(oT2.ArrayData(1)) And Math.Sign(oT1.ArrayData(2)) = Math.Sign(oT2.ArrayData(2)) Then
								Dim i() As String
								Dim sIncDistX As String
								Dim sIncDistY As String
								Dim oDispDim As SldWorks.DisplayDimension
								Dim oDim As SldWorks.Dimension
								If oSketch.Select2(False, 0) Then
									i = oCavData.Free8.Split(";")
									' Free8 must split into at least two names. Otherwise the slot
									' falls back to delete, move and re-constrain.
									If UBound(i, 1) > 0 Then
										sIncDistX = i(0)
										sIncDistY = i(1)
										partDoc.EditSketch()
										partDoc.ClearSelection2(True)
										oDispDim = oSketch.GetFirstDisplayDimension()
										' Each display dimension's name is compared with both
										' stored names, ignoring case. A match receives the
										' field's value converted to internal units, for this
										' configuration only.
										Do Until (oDispDim Is Nothing)
											oDim = oDispDim.GetDimension()
											If (oDim.Name.ToString.ToUpperInvariant() = sIncDistX.ToUpperInvariant()) Then
												oDim.SetSystemValue3(oUtil.ChangeValueInInternalUnit(CDbl(txtIncDistX.Text), LengthUnit), SwConst.swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
											End If
											If (oDim.Name.ToString.ToUpperInvariant() = sIncDistY.ToUpperInvariant()) Then
												oDim.SetSystemValue3(oUtil.ChangeValueInInternalUnit(CDbl(txtIncDistY.Text), LengthUnit), SwConst.swSetValueInConfiguration_e.swSetValue_InThisConfiguration, "")
											End If
											oDispDim = oSketch.GetNextDisplayDimension(oDispDim)
										Loop
									Else
										DeleteDimensioning(oSketch, oCavData)
										oCavData.MoveCavity(oNewCavityCenter, oCavData.IsSunCavity)
										ConstrainCavity(oCavData, pCavityData)
									End If
								End If
							Else
								' When the new center lies on another side of the parent, the old
								' dimensions no longer fit, so they are removed and rebuilt around
								' the moved slot.
								If (oCavData.Free8.Trim() <> "") Then
									DeleteDimensioning(oSketch, oCavData)
									oCavData.MoveCavity(oNewCavityCenter, oCavData.IsSunCavity)
									ConstrainCavity(oCavData, pCavityData)
								Else
									oCavData.MoveCavity(oNewCavityCenter, oCavData.IsSunCavity)
									ConstrainCavity(oCavData, pCavityData)
								End If
							End If
						Else
							' With no coincident point and no Free8 names, only ConstrainCavity
							' runs and MoveCavity is not called.
							ConstrainCavity(oCavData, pCavityData)
						End If
					End If

					' The rebuild runs before the tree, graphics and display flags are restored.
					' The undo step is then closed under the localized "MoveCavity" name and the
					' undo list is cleared.
					partDoc.EditRebuild3()
					partDoc.FeatureManager.EnableFeatureTree = True
					partDoc.FeatureManager.EnableFeatureTreeWindow = True
					partDoc.ActiveView.EnableGraphicsUpdate = True
					partDoc.SetDisplayWhenAdded(True)
					partDoc.SetAddToDB(False)
					partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
					partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("MoveCavity"), 1)
					partDoc.ClearUndoList()
				End If
			End If
			' This second pass over oSuppressedCavColl runs after the move, again skipping virtual
			' cavities.
			If oSuppressedCavColl.Count > 0 And oCavData.IsVirtual = False Then
				Dim i As Short
				For i = 1 To oSuppressedCavColl.Count
					oLayoutVariables.SuppressUnSuppressCavityOrFP(swApp, oSuppressedCavColl.Item(i), False)
				Next
			End If
			If oCavData.IsVirtual Then
				partDoc.EditRebuild3()
				partDoc.FeatureManager.EnableFeatureTree = True
				partDoc.FeatureManager.EnableFeatureTreeWindow = True
				partDoc.ActiveView.EnableGraphicsUpdate = True
				partDoc.SetDisplayWhenAdded(True)
				partDoc.SetAddToDB(False)
				partDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
				partDoc.Extension.FinishRecordingUndoObject2(resManager.GetString("MoveCavity"), 1)
				partDoc.ClearUndoList()
			End If
			If Err.Number <> 0 Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
				Me.Close()
				Exit Sub
			End If
			' The flags passed to StoreChangeIdentifier are built here. Free6 "1" marks an inc
			' drill, AngleBeta above 0 an undercut, and a non-empty undercut collection marks
			' attached undercuts. Emboss text counts when its TxtAttCavity equals the trimmed
			' CavityID.
			If oCavData.IsVirtual = False Then
				Dim bIsFtprt, bIsIncDrill, bIsUnderCut, bIsCavHasEmbossText, bIsUndercutAttach As Boolean
				bIsFtprt = oCavData.IsFootPrint
				bIsIncDrill = IIf(oCavData.Free6 = "1", True, False)
				Dim dBeta As Double
				Dim oEmbossDataColl As Collection
				Dim oUcColl As Collection
				Dim oLayoutVars As VESTReadCavityData975.Extensions.classes.LayoutVariables
				oEmbossDataColl = New Collection
				oUcColl = New Collection
				dBeta = CommonFunctions.EvaluateToDoubleT(oCavData.AngleBeta)
				If dBeta > 0 Then
					bIsUnderCut = True
				End If

				oUcColl = oCavData.GetUndercutsAttachedWithThisCavity()
				If (oUcColl Is Nothing) = False Then
					If oUcColl.Count > 0 Then
						bIsUndercutAttach = True
					End If
				End If
				oLayoutVars = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
				oEmbossDataColl = oLayoutVars.GetEmbossTextCollection(swApp, partDoc, LengthUnit)
				oLayoutVars = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
				If (oEmbossDataColl Is Nothing) = False Then
					If oEmbossDataColl.Count > 0 Then
						Dim oTxtData As VESTReadCavityData975.EmbossTextData
						For Each oTxtData In oEmbossDataColl
							If oTxtData.TxtAttCavity.Equals(oCavData.CavityID.Trim) = True Then
								bIsCavHasEmbossText = True
							End If
						Next

					End If
				End If
				VESTReadCavityData975.DrawingAnnotations.StoreChangeIdentifier(swApp, partDoc, VESTReadCavityData975.DrawingAnnotations.eChangeInPart.piCavityMove, bIsFtprt, bIsIncDrill, bIsUnderCut, False, bIsCavHasEmbossText, bIsUndercutAttach, bIsCavHasEmbossText, False)


				' If the moved feature itself reports an error, the repair targets it by name.
				' Otherwise GetFeatureFailedInBlock looks for a failed feature elsewhere in the
				' block, and a non-empty result is repaired together with its child flag.
				If oCavData.swFeature.GetErrorCode <> 0 Then
					If (oLayoutVariables Is Nothing) = True Then
						oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
					End If
					oLayoutVariables.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavData.swFeature, oCavData.swFeature.Name, False)

				Else

					Dim bIsFailedFeatureInChild As Boolean = False
					If (oLayoutVariables Is Nothing) = True Then
						oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
					End If
					Dim sFtrFailedInBlock As String
					sFtrFailedInBlock = oLayoutVariables.GetFeatureFailedInBlock(swApp, partDoc, bIsFailedFeatureInChild)
					If (sFtrFailedInBlock Is Nothing) = False And sFtrFailedInBlock <> "" Then
						oLayoutVariables.ShiftCavityCenterOrIncreaseiaToResolveFeatureError(swApp, partDoc, oCavData.swFeature, sFtrFailedInBlock, bIsFailedFeatureInChild)
					End If
				End If
			End If
			System.Windows.Forms.Application.DoEvents()
			' The suppressed-cavity collection is dropped before the form closes.
			oSuppressedCavColl = Nothing
			Me.Close()
		End If


	End Sub
#End Region
End Class
