' Event handlers on a form shown over the SolidWorks window that take the user's latest selection
' as the first or second connecting cavity, and that move the new cavity to the far side of a
' wall-thickness cavity. The selection handlers turn the newest selected face or body feature into
' a feature, check its type name against the virtual or real cavity mode, then call
' PopulatePortNumberList and enable the position controls. The flip handler reads the wall
' cavity's axis and depth, mirrors the new cavity centre, snaps it to the cavity face and passes
' it to ChangeCavityLocation. State is shared through form fields such as swSelMgr,
' ConnectingCavity1/2, IsCavity1, IsCavitySelected, isCancel, oNewCavityCenterPt and oCoordSystem.
' Each checkbox acts as a one-shot button: its handler does the work only on Checked and then
' resets it to Unchecked.
Imports VESTLocalization.WELRITOLocal

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports VESTCavityBrowser975
Imports VESTReadCavityData975.Extensions.classes

Partial Friend Class frmConnectCavities
	'form for connecting cavities

	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
#End Region

    'To store the Sldworks application

#Region "Manipulator handling"

#End Region

    ''' <summary>
    ''' Shows the form without blocking, owned by the SolidWorks main frame through its window
    ''' handle, so it stays in front of SolidWorks.
    ''' </summary>
    Public Sub showForm()
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Builds the form only when myInstance is Nothing and returns Nothing on every later call, so
    ''' callers must test the result rather than expect the existing instance back.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmConnectCavities
        'create this form
        If myInstance Is Nothing Then
            myInstance = New frmConnectCavities(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Has no Handles clause, so another method must call it. It acts only when the box is Checked,
    ''' no pick is in progress, something is selected and isCancel is False.
    ''' </summary>
    Private Sub chkConnectingCavity1_CheckStateChanged()
        ' Adding cavity 1 (first cavity)
        If Me.chkConnectingCavity1.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim curPos(1) As Integer
            Dim ConnectingCavityFace As Face2
            IsCavity1 = True
            If Not IsCavitySelected Then
                If swSelMgr.GetSelectedObjectCount > 0 Then
                    If Not isCancel Then
                        ' SolidWorks selection indices start at 1, so using the count as the index
                        ' reads the most recently selected object.
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                            ConnectingCavityFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                            ConnectingCavity1 = ConnectingCavityFace.GetFeature
                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                            ' On this path ConnectingCavityFace stays Nothing, and that Nothing is
                            ' what PopulatePortNumberList receives below.
                            ConnectingCavity1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 79 Then
                            Exit Sub
                        End If
                        ' If the selection matched none of the types above, this tests whatever
                        ' ConnectingCavity1 already held.
                        If (ConnectingCavity1 IsNot Nothing) Then
                            ' Virtual mode accepts only a BaseBody feature. Otherwise the type
                            ' must be exactly "RevCut", or "AdvHoleWzd" in any case: "advholewzd"
                            ' passes, "revcut" does not.
                            If IsVirtualCavity Then
                                If ConnectingCavity1.GetTypeName() = "BaseBody" Then
                                    frmWallThicknesswith.Enabled = True
                                    ' Errors here are swallowed, so the position controls below
                                    ' are enabled even when the port list fails.
                                    Try
                                        PopulatePortNumberList(ConnectingCavityFace)
                                    Catch ex As Exception
                                    End Try

                                    scrX.Enabled = True
                                    scrY.Enabled = True
                                    txtXVal.Enabled = True
                                    txtYVal.Enabled = True
                                    frmConnectingCavities.Enabled = True
                                Else

                                End If
                            Else
                                If ConnectingCavity1.GetTypeName = "RevCut" Or _
                                    ConnectingCavity1.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    frmWallThicknesswith.Enabled = True
                                    ' Raised only while the port list is being filled, so a nested
                                    ' call of this handler stops at the IsCavitySelected guard at
                                    ' the top.
                                    IsCavitySelected = True
                                    Try
                                        PopulatePortNumberList(ConnectingCavityFace)
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
                                    End Try
                                    IsCavitySelected = False
                                    scrX.Enabled = True
                                    scrY.Enabled = True
                                    txtXVal.Enabled = True
                                    txtYVal.Enabled = True
                                    frmConnectingCavities.Enabled = True
                                Else
                                    ' Do nothing case, they have selected 
                                End If
                            End If
                        End If
                        ' Reset happens after every handled selection, and CreateManipulator runs
                        ' even when no feature was accepted.
                        chkConnectingCavity1.CheckState = CheckState.Unchecked
                        CreateManipulator()
                    End If
                End If
            End If
            ConnectingCavityFace = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Fills the second cavity slot. Unlike the first-cavity handler, it has no IsCavitySelected
    ''' guard, does not catch PopulatePortNumberList errors and does not call CreateManipulator.
    ''' </summary>
    Private Sub chkConnectingCavity2_CheckStateChanged()
        'Adding Cavity 2 (second cavity)
        If Me.chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim curPos(1) As Integer
            Dim ConnectingCavityFace As Face2
            ' Clearing IsCavity1 records that this pick belongs to the second cavity slot.
            IsCavity1 = False
            If swSelMgr.GetSelectedObjectCount > 0 Then
                If Not isCancel Then
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        ConnectingCavityFace = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        ConnectingCavity2 = ConnectingCavityFace.GetFeature
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        ConnectingCavity2 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 79 Then
                        Exit Sub
                    End If
                    If (ConnectingCavity2 IsNot Nothing) Then
                        If IsVirtualCavity Then
                            If ConnectingCavity2.GetTypeName() = "BaseBody" Then
                                PopulatePortNumberList(ConnectingCavityFace)
                                'set checkstate to unchecked..Issue no 599
                                chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
                                ConnectingCavityFace = Nothing
                            End If
                        Else
                            If ConnectingCavity2.GetTypeName = "RevCut" Or ConnectingCavity2.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                PopulatePortNumberList(ConnectingCavityFace)
                                'set checkstate to unchecked..Issue no 599
                                chkConnectingCavity2.CheckState = System.Windows.Forms.CheckState.Unchecked
                                ConnectingCavityFace = Nothing
                            End If
                        End If
                    End If
                    ' Runs whether or not the feature was accepted, so the box never stays Checked
                    ' after a selection has been read.
                    chkConnectingCavity2.CheckState = CheckState.Unchecked
                End If
                ConnectingCavityFace = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focus moves to OK first when it is enabled. The flip itself runs only on Checked, with
    ''' optWithSide on and WallThickCavity set.
    ''' </summary>
    Private Sub ChkFlipSide_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkFlipSide.CheckStateChanged
        If Me.cmdOK.Enabled Then Me.cmdOK.Focus()
        If Me.ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim WallData As CavityData
            Dim WallDistance As Double
            Dim WallAxis As MathVector
            Dim DeepPoint, WallEndPoint As MathPoint
            Dim IntPt1, IntPt2, NewPoint As MathPoint
            Dim NewAxis As MathVector
            Dim RPt1, RPt2 As Double
            Dim MinDist As Double

            If Me.optWithSide.Checked Then
                If Not WallThickCavity Is Nothing Then
                    WallData = New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
                    ' Nothing is moved if the wall cavity cannot be prepared for reading, but the
                    ' checkbox is still reset at the end.
                    If WallData.PrepareCavityForRead = True Then
                        WallData.CavityAxis(WallAxis)
                        WallData.CavityCenterModelCord(DeepPoint)
                        ' Uses the depth at index 12 when that diameter text is non-empty, else
                        ' index 0. The value is scaled by UnitConverter into the units of the
                        ' model points, which is undone when the text boxes are filled.
                        If WallData.GetCircleDia(12) <> "" Then
                            WallDistance = oUtil.EvaluateCircleDia(WallData.GetCircleDepth(12)) * UnitConverter
                        Else
                            WallDistance = oUtil.EvaluateCircleDia(WallData.GetCircleDepth(0)) * UnitConverter
                        End If

                        ' Adding the tip depth places WallEndPoint past the wall cavity's tip, not
                        ' just at its nominal depth.
                        Dim dTipDepth As Double = GetCavTipDepth(WallData)
                        WallDistance += dTipDepth

                        ' WallEndPoint = DeepPoint + WallDistance·WallAxis; for example (0,0,0) +
                        ' 0.01·(0,0,1) gives (0,0,0.01).
                        WallEndPoint = mdlUCS.CreatePoint(swMathUtil, DeepPoint.ArrayData(0) + WallDistance * WallAxis.ArrayData(0), _
                                DeepPoint.ArrayData(1) + WallDistance * WallAxis.ArrayData(1), _
                                DeepPoint.ArrayData(2) + WallDistance * WallAxis.ArrayData(2))

                        ' NewPoint is the end of the new cavity along its axis, so the two
                        ' segments passed next are the wall cavity and the new cavity.
                        NewPoint = mdlUCS.CreatePoint(swMathUtil, _
                                oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))

                        'this is to get the new axis of the cavity so as to make sure the cavities are exactly end to end rather
                        'than side to side
                        GetIntersectionPoints(swMathUtil, DeepPoint, WallEndPoint, oNewCavityCenterPt, _
                                 NewPoint, IntPt1, IntPt2, RPt1, RPt2)

                        If Not IntPt1 Is Nothing And Not IntPt2 Is Nothing Then
                            MinDist = GetDistanceBetweenPoints(IntPt1, IntPt2)
                            NewAxis = mdlUCS.CreateVector(swMathUtil, IntPt1.ArrayData(0) - IntPt2.ArrayData(0), IntPt1.ArrayData(1) - IntPt2.ArrayData(1), _
                               IntPt1.ArrayData(2) - IntPt2.ArrayData(2))
                            NewAxis = NewAxis.Normalise
                        Else
                            ' If either returned point is missing, the wall cavity's centre and
                            ' the current new-cavity centre are used instead.
                            IntPt1 = DeepPoint
                            IntPt2 = oNewCavityCenterPt
                            MinDist = GetDistanceBetweenPoints(IntPt1, IntPt2)
                            NewAxis = mdlUCS.CreateVector(swMathUtil, IntPt1.ArrayData(0) - IntPt2.ArrayData(0), IntPt1.ArrayData(1) - IntPt2.ArrayData(1), _
                                 IntPt1.ArrayData(2) - IntPt2.ArrayData(2))
                            NewAxis = NewAxis.Normalise
                        End If

                        ' IntPt2 + 2·MinDist·NewAxis equals 2·IntPt1 − IntPt2, the mirror of
                        ' IntPt2 through IntPt1. For example, IntPt1 (1,0,0) and IntPt2 (0,0,0)
                        ' give (2,0,0).
                        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, IntPt2.ArrayData(0) + 2 * MinDist * NewAxis.ArrayData(0), _
                                                IntPt2.ArrayData(1) + 2 * MinDist * NewAxis.ArrayData(1), _
                                                IntPt2.ArrayData(2) + 2 * MinDist * NewAxis.ArrayData(2))

                        ' Snapping keeps the mirrored centre on oFaceForCavity, since the mirrored
                        ' point usually lies off that face.
                        oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
                        ' The point is moved into oCoordSystem only to show local X/Y in display
                        ' units, rounded to nDecimalLocation places. It is transformed back before
                        ' ChangeCavityLocation uses it.
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
                        Me.txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                        Me.txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
                        ChangeCavityLocation(False, False)

                        WallAxis = Nothing
                        DeepPoint = Nothing
                        WallEndPoint = Nothing
                        NewPoint = Nothing
                        NewAxis = Nothing
                        IntPt1 = Nothing
                        IntPt2 = Nothing
                    End If
                    WallData = Nothing
                End If
            End If
            ' The reset makes the box a one-shot action, and it runs whenever the box was Checked,
            ' even if no flip took place.
            Me.ChkFlipSide.CheckState = CheckState.Unchecked
        End If
    End Sub

End Class
