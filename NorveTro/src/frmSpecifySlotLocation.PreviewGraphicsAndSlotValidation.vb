' Builds on-screen previews of a cavity and a slot while the user places them, syncs the X/Y boxes
' with drag-handle moves, and checks slot diameter, width and depth against limits taken from the
' cavity being edited or the connecting cavity. Preview objects live in the form fields oGraphics
' and oSlotGraphics, and each redraw disposes of the previous object before creating a new one.
' The validators report through message boxes and roll a text box back to the value kept in its
' Tag. The depth limit comes from a chain of helpers that adds step depths and a cone depth.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

#Region "Declare variables"

    ' Resource manager to get data from recource file

    '10644 Referencing cavity (used for SST cavities)

#End Region

#Region " Graphics Preview Events "


    ''' <summary>
    ''' Replaces any earlier cavity preview. Cavity data and the insertion face are built only when
    ''' missing, so later calls reuse them.
    ''' </summary>
    Public Sub DrawCavityPreviewGraphics(ByVal oPointToInsert As MathPoint, ByVal oNewCavityCenterPt As MathPoint)
        If Not oGraphics Is Nothing Then
            oGraphics.CleanUP()

        End If
        oGraphics = Nothing
        oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, oPartDoc, LengthUnit)


        ' If data for cavity is not present then populate it
        If oCavityStruct Is Nothing Then
            oCavityStruct = New VESTCavityStructure975.CCavityStructure()
            CopyCircleDataInStructure(oCavity, oCavityStruct, True)
            oCavityStruct.FPEnvelopeAngle = CStr(oCavity.GetFootprintRotationAngle())
            If oCavity.IsFootPrint Then
                PopulateFPDataNew(swApp, oPartDoc, oCavity, oCavityStructColl, LengthUnit, True, False)
            End If
        End If
        ' The face is looked up only when none is cached.
        If oFaceToInsert Is Nothing Then

            oCavity.GetCavityFace2(oFaceToInsert)
        End If

        oGraphics.CreateGraphicsFromData(Nothing, oCavityStruct, oCavityStructColl, oPointToInsert, oFaceToInsert, False, False)
        ' The preview is drawn at oPointToInsert and then moved with an identity rotation and
        ' scale 1 by (new center − insert point). For example, an insert point of (0.01,0,0) and a
        ' center of (0.03,0.02,0) give a shift of (0.02,0.02,0).
        oGraphics.TransformGraphics(swMathUtil.ComposeTransform(CreateVector(swMathUtil, 1, 0, 0), CreateVector(swMathUtil, 0, 1, 0), CreateVector(swMathUtil, 0, 0, 1), CreateVector(swMathUtil, -oPointToInsert.ArrayData(0) + oNewCavityCenterPt.ArrayData(0), -oPointToInsert.ArrayData(1) + oNewCavityCenterPt.ArrayData(1), -oPointToInsert.ArrayData(2) + oNewCavityCenterPt.ArrayData(2)), 1.0#))
        oGraphics.showGraphics()

    End Sub

    ''' <summary>
    ''' Nothing is drawn until diameter and width are positive and a point and a cavity are present,
    ''' so a half-filled form leaves the old preview in place.
    ''' </summary>
    Public Sub DrawSlotPreviewGraphics(ByVal oPointToInsert As MathPoint)

        If EvaluateToDouble(TxtSlDia.Text) <= 0 Then Exit Sub
        If EvaluateToDouble(TxtSlwidth.Text) <= 0 Then Exit Sub

        If oPointToInsert Is Nothing Then Exit Sub
        If oCavity Is Nothing Then Exit Sub
        If oFaceToInsert Is Nothing Then
            oCavity.GetCavityFace2(oFaceToInsert)
        End If

        Dim SlotDept As Double = EvaluateToDouble(TxtSlDepth.Text)

        ' A depth of zero would give a flat slot, so a small default is used: 0.01 when the
        ' document works in inches and 0.254 otherwise.
        If SlotDept = 0 Then
            If LengthUnit = swLengthUnit_e.swINCHES Then
                SlotDept = 0.01

            Else
                SlotDept = 0.254

            End If

        End If
        ' Any error from cleaning up the old preview is ignored. The Finally block still drops the
        ' reference and redraws, so the stale slot leaves the view before the new one is built.
        Try

            If Not oSlotGraphics Is Nothing Then
                oSlotGraphics.CleanUP()
            End If
        Catch ex As System.Exception
        Finally
            oSlotGraphics = Nothing
            partDoc.GraphicsRedraw2()
        End Try
        oSlotGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, oPartDoc, LengthUnit)
        ' The orientation is passed as the string "0" when Option0 is checked and "90" otherwise.
        oSlotGraphics.CreateSlotGraphics(TxtSlDia.Text, SlotDept, TxtSlwidth.Text, CStr(IIf(Option0.Checked, 0, 90)), CDbl(oCavity.AngleAlpha), CDbl(oCavity.AngleBeta), oPointToInsert, oFaceToInsert, False)


    End Sub

    ''' <summary>
    ''' Turns a dragged world point into local X/Y text, then moves the cavity to match. Screen
    ''' updates are held off until the whole step has run.
    ''' </summary>
    Private Sub swDragHdlr_LocationUpdated(ByVal NewLocation As MathPoint) Handles swDragHdlr.LocationUpdated
        partDoc.ActiveView.EnableGraphicsUpdate = False
        Dim strOldXVal As String = txtXVal.Text
        Dim strOldYVal As String = txtYVal.Text
        Try
            ' Multiplying by the inverse of the coordinate system's transform expresses the point
            ' in that system's frame. Only its first two components are used.
            Dim oLocalPoint As MathPoint = NewLocation.IMultiplyTransform(oCoordinateSystem.GetTransformation().Inverse())
            txtXVal.Text = CStr(Math.Round(oUtil.GetValueFromInternalUnit(CDbl(oLocalPoint.ArrayData(0)), LengthUnit), nDecimalLocation))
            txtYVal.Text = CStr(Math.Round(oUtil.GetValueFromInternalUnit(CDbl(oLocalPoint.ArrayData(1)), LengthUnit), nDecimalLocation))
            ' Lets the form handle pending messages before the cavity is moved from the new text
            ' values.
            Application.DoEvents()
            ChangeCavityLocation(False, False)
            Try
                ' Hands the updated center back to the drag handler. A failure here is ignored so
                ' it cannot undo the new X/Y values.
                swDragHdlr.oCavityCenterPoint = oNewCavityCenterPt
            Catch ex As System.Exception
            End Try
        Catch ex As System.Exception
            ' If the conversion or the move fails, the boxes get back the values they had before
            ' the drag event.
            txtXVal.Text = strOldXVal
            txtYVal.Text = strOldYVal
        End Try
        partDoc.ActiveView.EnableGraphicsUpdate = True
        partDoc.GraphicsRedraw2()
    End Sub
#End Region

#Region " Validate slot Width,Diameter and Depth values "
    'SLot width Validation Event
    Private Function ValidateSlotWidth(ByVal strSlotWidth As String, Optional ByVal IsWidthTextBox As Boolean = True) As Boolean
        ' Returns False for empty text, for a failed check or for any exception. The check is that
        ' diameter plus width, rounded to 6 places, may not go over the cavity's largest drill
        ' diameter.
        ValidateSlotWidth = False

        Try
            If strSlotWidth.Trim = "" Then Exit Function

            Dim dSlotWidth As Double = EvaluateToDouble(strSlotWidth)

            If cavityobj IsNot Nothing Then
                If Math.Round(EvaluateToDouble(TxtSlDia.Text) + dSlotWidth, 6) > GetMaxDrillDia(oCavity) Then
                    MsgBox(resManager.GetString("SumOfSlotDiameterAndSlotWidthCantBeGreaterThan") & " " & CStr(Math.Round(EvaluateToDouble(GetMaxDrillDia(oCavity)), nDecimalDia)) & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                    ' When called from the diameter check, the width box is left as it is and the
                    ' caller rolls back the diameter instead.
                    If IsWidthTextBox Then TxtSlwidth.Text = TxtSlwidth.Tag
                    Exit Function
                End If

            End If

            ValidateSlotWidth = True
        Catch ex As System.Exception
        End Try
    End Function

    'Slot Diameter Validation Event
    Private Function ValidateSlotDia(ByVal SlotDia As String) As Boolean
        ' Returns False when the text is empty, or when there is a connecting cavity but no port
        ' is chosen; neither case shows a message. With a port chosen, the slot may not be wider
        ' than that port. A port value that is not a number throws, and the exception gives False.
        ValidateSlotDia = False

        Try
            If SlotDia.Trim = "" Then Exit Function
            Dim dSlotDia As Double = EvaluateToDouble(SlotDia)

            If Not oConnectingCavity Is Nothing Then
                Dim nSelectedcavityPort As Integer

                If Not ComboConnectingCavity1Port.Text.Trim = "" Then
                    nSelectedcavityPort = Integer.Parse(ComboConnectingCavity1Port.Text)

                    Dim oCavityData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oConnectingCavity, partDoc, LengthUnit)
                    ' The port limit is applied only when the cavity data can be read; otherwise
                    ' the port check is passed over.
                    If oCavityData.PrepareCavityForRead Then
                        Dim dCavityPortDia As Double = EvaluateToDouble(oCavityData.GetPortDiameter(nSelectedcavityPort))
                        If dSlotDia > dCavityPortDia Then
                            MsgBox(resManager.GetString("SlotDiameterCantBeGreaterThan") & " " & dCavityPortDia & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                            TxtSlDia.Text = TxtSlDia.Tag
                            Exit Function
                        End If
                    End If
                Else
                    Exit Function
                End If
            End If

            ' Runs the width rule again with the new diameter. Passing False keeps the width box
            ' unchanged so that only the diameter is reset.
            If Not ValidateSlotWidth(EvaluateToDouble(TxtSlwidth.Text), False) Then
                TxtSlDia.Text = TxtSlDia.Tag
            Else
                ValidateSlotDia = True
            End If
        Catch ex As System.Exception
        End Try
    End Function

    'Slot Depth Validation Event

    Private Function ValidateSlotDepth(ByVal strSlotDepth As String) As Boolean
        ' With a connecting cavity the lower bound is the fixed MinSlotDepth; otherwise it is the
        ' cavity's minimum drill depth, rounded to the depth precision. No bound is checked when
        ' cavityobj is Nothing.
        ValidateSlotDepth = False

        Try
            If strSlotDepth.Trim = "" Then Exit Function
            Dim dSlotDepth As Double = EvaluateToDouble(strSlotDepth)

            If Not cavityobj Is Nothing Then
                If Not oConnectingCavity Is Nothing Then
                    If dSlotDepth < MinSlotDepth Then
                        MsgBox(resManager.GetString("SlotDepthCantBeLessThan") & " " & MinSlotDepth & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                        TxtSlDepth.Text = TxtSlDepth.Tag
                        Exit Function
                    End If
                Else
                    Dim CavityMinDepth As Double = Math.Round(GetCavityMinDrillDepth(oCavity, nDecimalDepth), nDecimalDepth)
                    If dSlotDepth < CavityMinDepth Then
                        MsgBox(resManager.GetString("SlotDepthCantBeLessThan") & " " & CavityMinDepth & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                        TxtSlDepth.Text = TxtSlDepth.Tag
                        Exit Function
                    End If

                End If
            End If
            ValidateSlotDepth = True
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' The result is used by ValidateSlotDepth as the smallest slot depth allowed.
    ''' </summary>
    Public Function GetCavityMinDrillDepth(ByVal CavityData As VESTReadCavityData975.Extensions.classes.CavityData, ByVal precisionDepth As Short) As Double
        GetCavityMinDrillDepth = 0
        ' code in this funciton should be similar to that of GetmaxDrillDepth function
        ' the difference between the two is that here we want to return min drill depth to be used
        ' as min depth alllowed for slot depth.
        Dim MinDrillDepth As Double = GetMinDrillDepth(CavityData, precisionDepth)

        GetCavityMinDrillDepth = MinDrillDepth
    End Function

    ''' <summary>
    ''' The cavity kind is chosen from which diameter strings are filled. With Circle12Dia set, the
    ''' depth comes from the step helper, less the offset for a sun cavity. With only Circle0Dia
    ''' set, and for every other case, the depth stays 0.
    ''' </summary>
    Private Function GetMinDrillDepth(ByVal CavityData As VESTReadCavityData975.Extensions.classes.CavityData, ByVal precisionDepth As Short) As Double
        GetMinDrillDepth = 0
        Dim MinStepDepth As Double
        Dim Offset As Double
        If CavityData.Circle12Dia <> "" Then
            'Stepped kind of cavity
            MinStepDepth = GetMinStep12Depth(CavityData, precisionDepth)
            If CavityData.IsSunCavity Then
                '19583
                Offset = Math.Round(CDbl(CavityData.OffsetDistance), 6)
                MinStepDepth = MinStepDepth - Offset
            End If
        ElseIf CavityData.Circle0Dia <> "" And CavityData.Circle1Dia = "" Then
            ' Step Cylinder Ream Cavities
            MinStepDepth = 0
        Else
            ' Port Cavities
        End If
        GetMinDrillDepth = Math.Round(MinStepDepth, 5)
    End Function

    ''' <summary>
    ''' NumberOfSteps − 2 picks the step next to the drill. With 2 steps this is Circle0's depth
    ''' plus the cone from Circle0 to Circle12. With 4 steps it is step 2's depth plus Circle0's
    ''' depth plus the cone from step 2. With fewer than 2 steps the result stays 0.
    ''' </summary>
    Private Function GetMinStep12Depth(ByVal cavity As VESTReadCavityData975.Extensions.classes.CavityData, ByVal precisionDepth As Short) As Double
        GetMinStep12Depth = 0
        Dim nAdjacentStep As Integer

        nAdjacentStep = CInt((cavity.NumberOfSteps) - 2)

        If nAdjacentStep = 0 Then

            GetMinStep12Depth = CDbl(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.Circle0Dia, cavity.Circle0Angle, precisionDepth)


        ElseIf nAdjacentStep > 0 Then
            ' Step circles depths adjacent to drill depth
            GetMinStep12Depth = CDbl(cavity.GetCircleDepth(nAdjacentStep)) + CDbl(cavity.Circle0Depth) + GetConeDepth(cavity.Circle12Dia, cavity.GetCircleDia(nAdjacentStep), cavity.GetCircleAngle(nAdjacentStep), precisionDepth)

        End If
        GetMinStep12Depth = Math.Round(GetMinStep12Depth, 4)

    End Function

    ''' <summary>
    ''' The angle is in degrees. The axial length of the cone is the radius difference times the
    ''' cotangent of the angle, plus one unit in the last decimal place (precision 0→1, 1→0.1,
    ''' 2→0.01, otherwise 0.001). For example, diameters 6 and 10 at 45° with precision 2 give
    ''' (5−3)·1 + 0.01 = 2.01.
    ''' </summary>
    Private Function GetConeDepth(ByVal CDrillDia As String, ByVal CDiaAboveDrill As String, ByVal AngleAboveDrill As Double, ByVal precisionDepth As Short) As Double
        Dim radrillDia As Double = EvaluateToDouble(CDrillDia) / 2
        Dim raddiaAboveDrill As Double = EvaluateToDouble(CDiaAboveDrill) / 2
        Dim radAngleAboveDrill As Double = 3.14159265358979 / 180.0# * AngleAboveDrill

        GetConeDepth = ((raddiaAboveDrill - radrillDia) / Math.Sin(radAngleAboveDrill)) * Math.Cos(radAngleAboveDrill)

        If precisionDepth = 1 Then
            GetConeDepth = GetConeDepth + 0.1
        ElseIf precisionDepth = 0 Then
            GetConeDepth = GetConeDepth + 1
        ElseIf precisionDepth = 2 Then
            GetConeDepth = GetConeDepth + 0.01
        Else
            GetConeDepth = GetConeDepth + 0.001
        End If
    End Function

#End Region

#Region "Axis Freeze 10644"
    ''' <summary>
    ''' Locks one in-plane direction, chosen from the two cavity axes. The parent axis is tested in
    ''' the order Z, X, Y, and the first non-zero component decides which component of the
    ''' connecting axis is read. For example, a parent of (0,0,1) and a connecting axis of (1,0,0)
    ''' lock X. If the parent axis is all zero, neither direction is locked.
    ''' </summary>
    Private Sub FreezeSlotMovement(ByVal oParentCavAxis As MathVector, ByVal oConCavAxis As MathVector)
        Dim bFreezexDir As Boolean
        Dim bFreezeyDir As Boolean
        If oParentCavAxis.ArrayData(2) <> 0 Then
            If oConCavAxis.ArrayData(0) <> 0 Then
                bFreezexDir = True
            Else
                bFreezeyDir = True
            End If
        ElseIf oParentCavAxis.ArrayData(0) <> 0 Then
            If oConCavAxis.ArrayData(1) <> 0 Then
                bFreezeyDir = True
            Else
                bFreezexDir = True
            End If
        ElseIf oParentCavAxis.ArrayData(1) <> 0 Then
            If oConCavAxis.ArrayData(2) <> 0 Then
                bFreezeyDir = True
            Else
                bFreezexDir = True
            End If
        End If
        ' Each direction's scroll bar and text box are set together, so a lock from an earlier
        ' call is lifted when it no longer applies.
        If bFreezexDir Then
            scrX.Enabled = False
            txtXVal.Enabled = False
        Else
            scrX.Enabled = True
            txtXVal.Enabled = True
        End If

        If bFreezeyDir Then
            scrY.Enabled = False
            txtYVal.Enabled = False
        Else
            scrY.Enabled = True
            txtYVal.Enabled = True
        End If
    End Sub
#End Region

End Class
