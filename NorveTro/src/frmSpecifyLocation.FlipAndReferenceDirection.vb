' Turns the flip and reference-direction check boxes into one-shot buttons that act on a check and
' then uncheck themselves, and resolves a picked entity into a location reference. The quadrant
' flip intersects the new cavity's axis with the first connecting cavity's axis and snaps that
' point onto the insertion face. It then shifts the point sideways by just under that cavity's
' port radius, with the side alternating through FlipDirect. The X/Y flips reverse one axis of the
' shared oCoordinateSystem and keep the typed numbers. All these paths finish through
' ChangeCavityLocation, or through UpdateReference for a new reference, to reposition the cavity.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold975
Imports VESTCavityBrowser975
Imports VESTCavityGraphics975

Imports VESTCreateSlot975
Imports VESTColorCavity975
Imports VESTVirtualFeature975

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "Variables"


#End Region '---------------------------------------------------------------------------------------

#Region "Form Specific Routines"

    ''' <summary>
    ''' Unchecking the box at the end raises this handler again; with the Unchecked state it does
    ''' nothing, so each check runs the flip exactly once.
    ''' </summary>
    Private Sub chkQdFlip_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkQdFlip.CheckStateChanged

        Dim dIntersectionPoint1X As Double
        Dim dIntersectionPoint1Y As Double
        Dim oIntersectionPoint1 As MathPoint
        Dim oIntersectionPoint2 As MathPoint
        Dim oIntersectionPoint As MathPoint
        Dim oNewCavityCenterPt1 As MathPoint
        Dim oCav1CPt1 As MathPoint

        Dim oVector As MathVector

        ' Focus goes to OK only when that button is enabled, because a disabled control cannot
        ' take focus.
        If cmdOK.Enabled Then
            cmdOK.Focus()
        End If

        ' A flip needs at least one connecting port chosen; otherwise the box is simply cleared so
        ' it never stays checked.
        If (ComboConnectingCavity1Port.Text <> "") Or (ComboConnectingCavity2Port.Text <> "") Then
            If chkQdFlip.CheckState = CheckState.Checked Then

                ' Only connecting cavity 1 drives the geometry. With only a cavity 2 port set, no
                ' coordinates change, but the location is still refreshed and the box is cleared
                ' below.
                If Not ConnectingCavity1 Is Nothing Then

                    ' The cross product of the two axes is perpendicular to both, giving the
                    ' sideways direction in which the cavity is shifted off the intersection.
                    oVector = oCavityAxis.Cross(oCav1Axis).Normalise

                    ' A second point dFinalDepth along the new cavity's axis, so the centre and
                    ' this point describe that axis as a segment; e.g. centre (0,0,0), axis
                    ' (0,0,-1), depth 0.02 gives (0,0,-0.02).
                    oNewCavityCenterPt1 = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                                                oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                                                oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))
                    ' The same construction for connecting cavity 1, using its centre, its axis
                    ' and dCavity1Depth.
                    oCav1CPt1 = CreatePoint(swMathUtil, oCav1CPt.ArrayData(0) + dCavity1Depth * oCav1Axis.ArrayData(0), _
                                                                oCav1CPt.ArrayData(1) + dCavity1Depth * oCav1Axis.ArrayData(1), _
                                                                oCav1CPt.ArrayData(2) + dCavity1Depth * oCav1Axis.ArrayData(2))

                    ' Of the outputs filled here, only oIntersectionPoint2 is used below.
                    GetIntersectionPoints(swMathUtil, oNewCavityCenterPt, oNewCavityCenterPt1, oCav1CPt, oCav1CPt1, oIntersectionPoint1, oIntersectionPoint2, dIntersectionPoint1X, dIntersectionPoint1Y)

                    ' Projecting the intersection onto oFaceToInsert keeps the new location on the
                    ' face the cavity is inserted into.
                    oIntersectionPoint = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oIntersectionPoint2.ArrayData(0), oIntersectionPoint2.ArrayData(1), _
                                                                oIntersectionPoint2.ArrayData(2))


                    ' Each press recomputes the base point and offsets it to alternate sides, so
                    ' two presses give mirror images about the intersection, not cumulative moves.
                    ' With Cav1CavityDiaAtPort 0.01 the offset is 0.005 - 0.0001 = 0.0049, just
                    ' inside the port radius.
                    If Not FlipDirect Then
                        oIntersectionPoint = CreatePoint(swMathUtil, oIntersectionPoint.ArrayData(0) + oVector.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                     oIntersectionPoint.ArrayData(1) + oVector.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                     oIntersectionPoint.ArrayData(2) + oVector.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                        FlipDirect = True
                    Else
                        oIntersectionPoint = CreatePoint(swMathUtil, oIntersectionPoint.ArrayData(0) - oVector.ArrayData(0) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                     oIntersectionPoint.ArrayData(1) - oVector.ArrayData(1) * (Cav1CavityDiaAtPort / 2 - 0.0001), _
                                                                     oIntersectionPoint.ArrayData(2) - oVector.ArrayData(2) * (Cav1CavityDiaAtPort / 2 - 0.0001))
                        FlipDirect = False
                    End If

                    ' The inverse transform of the reference triad converts the model-space point
                    ' into local coordinates, so X and Y below are measured from the chosen
                    ' references.
                    oIntersectionPoint = oIntersectionPoint.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    ' Dividing by UnitConverter gives display units, rounded to nDecimalLocation
                    ' places; e.g. 0.0125 with UnitConverter 0.001 and 2 places shows 12.5.
                    txtXVal.Text = Math.Round(oIntersectionPoint.ArrayData(0) / UnitConverter, nDecimalLocation)
                    txtYVal.Text = Math.Round(oIntersectionPoint.ArrayData(1) / UnitConverter, nDecimalLocation)
                    oVector = Nothing
                    oIntersectionPoint = Nothing
                    oIntersectionPoint1 = Nothing
                    oIntersectionPoint2 = Nothing
                End If
                ChangeCavityLocation(False, False, False, False)
                chkQdFlip.CheckState = CheckState.Unchecked
            End If
        Else
            chkQdFlip.CheckState = CheckState.Unchecked
        End If
    End Sub


    ''' <summary>
    ''' The Tag says which local axis this reference controls, so the same flip logic serves
    ''' whichever reference is bound to X or Y.
    ''' </summary>
    Private Sub chkRef2Direction_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRef2Direction.CheckStateChanged
        If chkRef2Direction.CheckState = CheckState.Checked Then
            If chkRef2Direction.Tag = "X" Then
                FlipX()
            ElseIf chkRef2Direction.Tag = "Y" Then
                FlipY()
            End If
            ' Clearing the box re-raises this handler in the Unchecked state, which does nothing.
            chkRef2Direction.CheckState = CheckState.Unchecked
        End If
    End Sub


    ''' <summary>
    ''' Same as the second reference: the Tag picks FlipX or FlipY, then the box resets itself.
    ''' </summary>
    Private Sub chkRef1Direction_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRef1Direction.CheckStateChanged
        If chkRef1Direction.CheckState = CheckState.Checked Then
            If chkRef1Direction.Tag = "X" Then
                FlipX()
            ElseIf chkRef1Direction.Tag = "Y" Then
                FlipY()
            End If
            chkRef1Direction.CheckState = CheckState.Unchecked
        End If
    End Sub


    ''' <summary>
    ''' The value is negated, the axis reversed, then the value negated back, so the text keeps its
    ''' number while the axis points the other way; X = 5 along +X becomes X = 5 along -X, mirroring
    ''' the cavity across the Y reference. Non-numeric text leaves everything unchanged.
    ''' </summary>
    Private Sub FlipX()
        If IsNumeric(txtXVal.Text) Then
            txtXVal.Text = -CDbl(txtXVal.Text)
            oCoordinateSystem.XAxis = CreateVector(swMathUtil, -oCoordinateSystem.XAxis.ArrayData(0), -oCoordinateSystem.XAxis.ArrayData(1), -oCoordinateSystem.XAxis.ArrayData(2))
            ' showTriad redraws the triad so the reversed axis is visible before the cavity moves.
            oCoordinateSystem.showTriad()
            txtXVal.Text = -CDbl(txtXVal.Text)
            ChangeCavityLocation(False, True, False, False)
        End If
    End Sub


    ''' <summary>
    ''' Mirror of FlipX for the Y axis: the number in txtYVal is kept while the axis direction
    ''' reverses.
    ''' </summary>
    Private Sub FlipY()
        If IsNumeric(txtYVal.Text) Then
            txtYVal.Text = -CDbl(txtYVal.Text)
            oCoordinateSystem.YAxis = CreateVector(swMathUtil, -oCoordinateSystem.YAxis.ArrayData(0), -oCoordinateSystem.YAxis.ArrayData(1), -oCoordinateSystem.YAxis.ArrayData(2))
            oCoordinateSystem.showTriad()
            txtYVal.Text = -CDbl(txtYVal.Text)
            ChangeCavityLocation(False, True, False, False)
        End If
    End Sub


    ''' <summary>
    ''' Resolves the most recent selection into Reference1, Reference1Cavity and
    ''' Reference1CavityFace; the count is used as the index because it addresses the last item
    ''' picked.
    ''' </summary>
    Private Sub chkSelectReferenceX_CheckStateChanged()

        Dim ObjectTypeArray(2) As Integer
        Dim AdjacentFace As Object
        Dim oCurve As Curve
        Dim FaceObject As Face2

        Dim bFaceFound As Boolean = False

        If chkSelectReferenceX.CheckState = CheckState.Checked Then
            ObjectTypeArray(0) = 1
            ObjectTypeArray(1) = 2
            ObjectTypeArray(2) = 22
            swApp.SetSelectionFilters(ObjectTypeArray, True)
            If swSelMgr Is Nothing Then
                Exit Sub
            End If
            ' While StopSelection is set, picks are ignored and the box stays checked.
            If StopSelection Then
                Exit Sub
            End If

            If swSelMgr.GetSelectedObjectCount > 0 Then
                ' A straight edge is used directly as Reference1 with no cavity. For a curved edge
                ' the two adjacent faces are tried in turn, lower bound first, and the first whose
                ' feature is RevCut, BaseBody or AdvHoleWzd becomes the reference cavity and face.
                If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelEDGES Then
                    Reference1 = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                    oCurve = Reference1.GetCurve
                    If oCurve.IsLine Then
                        Reference1Cavity = Nothing
                        bFaceFound = True
                    Else
                        AdjacentFace = Reference1.GetTwoAdjacentFaces2
                        If Not IsNothing(AdjacentFace) Then
                            FaceObject = AdjacentFace(LBound(AdjacentFace))
                            If Not FaceObject Is Nothing Then
                                'Is feature RevCut?
                                Reference1Cavity = FaceObject.GetFeature
                                ' GetTypeName2 is compared upper-cased on both sides, so the
                                ' AdvHoleWzd test ignores letter case.
                                If Reference1Cavity.GetTypeName = "RevCut" Or Reference1Cavity.GetTypeName = "BaseBody" Or Reference1Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                    Reference1CavityFace = FaceObject
                                    bFaceFound = True
                                Else
                                    FaceObject = AdjacentFace(UBound(AdjacentFace))
                                    If Not FaceObject Is Nothing Then
                                        Reference1Cavity = FaceObject.GetFeature
                                        If Reference1Cavity.GetTypeName = "RevCut" Or Reference1Cavity.GetTypeName = "BaseBody" Or Reference1Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                            Reference1CavityFace = FaceObject
                                            bFaceFound = True
                                        Else
                                            Reference1Cavity = Nothing
                                            bFaceFound = False
                                        End If
                                    Else
                                        Reference1Cavity = Nothing
                                        bFaceFound = False
                                    End If
                                End If
                            Else
                                FaceObject = AdjacentFace(UBound(AdjacentFace))
                                If Not FaceObject Is Nothing Then
                                    Reference1Cavity = FaceObject.GetFeature
                                    If Reference1Cavity.GetTypeName = "RevCut" Or Reference1Cavity.GetTypeName = "BaseBody" Or Reference1Cavity.GetTypeName2.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                        Reference1CavityFace = FaceObject
                                        bFaceFound = True
                                    Else
                                        Reference1Cavity = Nothing
                                        bFaceFound = False
                                    End If
                                Else
                                    Reference1Cavity = Nothing
                                    bFaceFound = False
                                End If

                            End If
                        Else
                            Reference1Cavity = Nothing
                            bFaceFound = False
                        End If
                        ' A curved edge does not stay as Reference1; only the cavity and face
                        ' found from it are kept.
                        Reference1 = Nothing
                    End If
                    oCurve = Nothing
                Else
                    ' For a picked face or body feature, the feature must suit the mode: a virtual
                    ' cavity accepts only BaseBody, otherwise only RevCut or AdvHoleWzd. Anything
                    ' else clears Reference1Cavity and fails the pick.
                    If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelFACES Then
                        FaceObject = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        Reference1CavityFace = FaceObject
                        Reference1Cavity = FaceObject.GetFeature
                        FaceObject = Nothing
                        bFaceFound = True
                    ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = swSelectType_e.swSelBODYFEATURES Then
                        Reference1Cavity = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                        bFaceFound = True
                    End If
                    If Not Reference1Cavity Is Nothing Then
                        If IsVirtualCavity Then
                            If Reference1Cavity.GetTypeName <> "BaseBody" Then
                                bFaceFound = False
                                Reference1Cavity = Nothing
                            End If
                        Else
                            If Reference1Cavity.GetTypeName <> "RevCut" And Reference1Cavity.GetTypeName2.ToUpperInvariant <> "AdvHoleWzd".ToUpperInvariant Then
                                bFaceFound = False
                                Reference1Cavity = Nothing
                            End If
                        End If
                    End If
                    Reference1 = Nothing
                End If

                ' Only a valid pick clears the box and marks the reference as the X one before
                ' UpdateReference; a rejected pick leaves it checked so the user can choose again.
                If bFaceFound Then
                    chkSelectReferenceX.CheckState = CheckState.Unchecked
                    isX = True
                    UpdateReference()
                End If
                FaceObject = Nothing
                oCurve = Nothing
            Else
                Exit Sub
            End If
        End If
    End Sub

#End Region

End Class
