' Helpers for the slot-location form that read stepped cavity geometry and reconcile net names.
' Each cavity is a stack of circles 0 to 12, each with a depth, diameter and chamfer angle, plus
' numbered ports. From these the helpers derive port depth, the cavity diameter at a depth and the
' maximum drill diameter, and vector math gives slot depth and rotation. ValidateNetSelection
' compares the parent cavity's open port with the port picked in ComboConnectingCavity1Port and
' stores its choice in the form's SlotNetName and mismatch flags. UpdateCavityNet takes a slot net
' name and writes it to both cavities. GetMaxDrillDia calls GetDiameterAtDepth, which in turn uses
' GetNextStepDia for chamfers.
Imports VESTReadCavityData975
Imports VESTReadCavityData975.Extensions.classes
Imports VESTDatabaseUtility975
Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Partial Public Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form

#Region "Local Functions"

    ''' <summary>
    ''' For "CV" cavities, fills the port's diameter and its depth from the surface (port depth plus
    ''' circle 0 depth), both in metres. It also fills the cavity diameter where the port sits. For
    ''' other cavity types all ByRef outputs are left untouched.
    ''' </summary>
    Private Sub GetPortDiaAndDepth(ByVal PortNumber As Short, _
                                         ByRef PortDia As Double, ByRef PortDepthFromSurface As Double, _
                                         ByRef CavityDiaAtPortDepth As Double, _
                                         ByRef oCavity As VESTReadCavityData975.Extensions.classes.CavityData, ByRef LengthUnit As Integer)
        Dim nStepIndex As Short
        Dim dConversion As Double
        Dim dOffsetDist As Double
        Dim nStartIndex As Short
        Dim dCavPortDepthFromSurface As Double

        ' The factor scales cavity values from the document unit to metres, the unit SolidWorks
        ' geometry uses.
        If LengthUnit = swLengthUnit_e.swMM Then
            dConversion = 0.001
        ElseIf LengthUnit = swLengthUnit_e.swINCHES Then
            dConversion = 0.0254
        End If

        If UCase(oCavity.CavityType) = "CV" Then

            ' The raw, unscaled port depth is kept so it can be compared with the unscaled circle
            ' depths below.
            dCavPortDepthFromSurface = oCavity.GetPortDepth(PortNumber)
            PortDepthFromSurface = (oCavity.GetPortDepth((PortNumber)) + oCavity.Circle0Depth) * dConversion


            PortDia = MOrificePlug.evaluateCircleDia(oCavity.GetPortDiameter(PortNumber)) * dConversion

            ' A zero port diameter leaves CavityDiaAtPortDepth at whatever value the caller passed
            ' in.
            If PortDia = 0 Then
            Else

                nStartIndex = 0
                nStartIndex = 1

                ' Takes the first non-blank circle from 1 to 12 whose depth reaches the port
                ' depth. With circle depths 5, 12 and 20 and a port depth of 10, the second
                ' circle's diameter is used.
                For ii As Short = nStartIndex To 12
                    If oCavity.GetCircleDepth(ii) <> "" Then
                        If CDbl(oCavity.GetCircleDepth(ii)) >= dCavPortDepthFromSurface Then
                            CavityDiaAtPortDepth = MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(ii)) * dConversion

                            Exit For
                        End If
                    End If
                Next
            End If

            ' Sun cavities are measured from an offset face, so the scaled offset is subtracted
            ' from the already-scaled depth.
            If oCavity.IsSunCavity = True Then
                dOffsetDist = oCavity.OffsetDistance * dConversion
                PortDepthFromSurface = PortDepthFromSurface - dOffsetDist

            End If

        Else

        End If
    End Sub

    Private Function GetDistanceBetweenPoints(ByRef oPt1 As SolidWorks.Interop.sldworks.MathPoint, _
                                              ByRef oPt2 As SolidWorks.Interop.sldworks.MathPoint) As Double
        ' Straight-line distance between the two points; if either point is Nothing the function
        ' returns the default 0.
        If (Not oPt1 Is Nothing) And (Not oPt2 Is Nothing) Then
            GetDistanceBetweenPoints = ((oPt1.ArrayData(0) - oPt2.ArrayData(0)) ^ 2 + _
                                        (oPt1.ArrayData(1) - oPt2.ArrayData(1)) ^ 2 + _
                                        (oPt1.ArrayData(2) - oPt2.ArrayData(2)) ^ 2) ^ 0.5
        End If
    End Function

    Private Function ValidateNetSelection(ByVal oConnectedCavityData As CavityData) As Boolean
        Dim ConnCavPortIndex As Short
        Dim ConnCavPortNetName As String
        Dim ParentCavPortNetName As String

        ' The port number comes from the combo text, so non-numeric text raises a conversion error
        ' here.
        ConnCavPortIndex = CInt(ComboConnectingCavity1Port.Text)

        ParentCavPortNetName = ""
        ConnCavPortNetName = ""

        ' A parent whose first port has zero diameter uses port 1's net; otherwise it uses the net
        ' of its last port.
        If EvaluateToDouble(oCavity.Port1Diameter) = 0 Then
            ParentCavPortNetName = oCavity.Port1NetName
        Else
            ParentCavPortNetName = oCavity.GetPortNetName(oCavity.NumberOfPorts)
        End If

        ConnCavPortNetName = oConnectedCavityData.GetPortNetName(ConnCavPortIndex)

        ' Names are compared trimmed and case-insensitively, so "N1 " and "n1" match. Only two
        ' different non-blank names make the user choose, and answering No returns False without
        ' touching any state.
        If ConnCavPortNetName.Trim.ToUpperInvariant <> ParentCavPortNetName.Trim.ToUpperInvariant And _
            ParentCavPortNetName.Trim <> "" And ConnCavPortNetName.Trim <> "" Then
            If MsgBox(resManager.GetString("ConnectingPortsAreInDifferentNets") & vbCrLf & _
                      resManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, "MDTools") <> MsgBoxResult.Yes Then
                Return False
            Else
                NetMismatchExist = True
                NetMisMatchedAccepted = True
                SlotNetName = ConnCavPortNetName
            End If
        Else
            ' When exactly one side has a net, the slot takes that name and the mismatch flag is
            ' set without asking the user.
            If ParentCavPortNetName.Trim = "" And ConnCavPortNetName.Trim <> "" Then
                SlotNetName = ConnCavPortNetName
                NetMismatchExist = True
            ElseIf ParentCavPortNetName.Trim <> "" And ConnCavPortNetName.Trim = "" Then
                SlotNetName = ParentCavPortNetName
                NetMismatchExist = True
            Else
                ' Both names blank, or both equal, leave the slot net name empty.
                SlotNetName = ""
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Projects the vector from the parent point to the connecting port point onto the parent axis,
    ''' giving |d|·|cos θ|. For points (0,0,0) and (3,4,0) with axis (0,1,0): length 5, cos θ 0.8,
    ''' depth 4.
    ''' </summary>
    Private Function GetSlotDepth(ByVal swMathUtil As MathUtility, _
                                  ByVal oParentCavityPoint As MathPoint, _
                                  ByVal oConnCavityPortCPoint As MathPoint, _
                                  ByVal oParentCavAxis As MathVector) As Double
        Dim dLength As Double
        Dim cosTheta As Double
        Dim dDirVector As MathVector
        Dim oParentCavAxisVector As MathVector

        dDirVector = CreateVector(swMathUtil, (oConnCavityPortCPoint.ArrayData(0) - oParentCavityPoint.ArrayData(0)), (oConnCavityPortCPoint.ArrayData(1) - oParentCavityPoint.ArrayData(1)), (oConnCavityPortCPoint.ArrayData(2) - oParentCavityPoint.ArrayData(2)))
        oParentCavAxisVector = CreateVector(swMathUtil, oParentCavAxis.ArrayData(0), oParentCavAxis.ArrayData(1), oParentCavAxis.ArrayData(2))

        cosTheta = dDirVector.Normalise.Dot(oParentCavAxisVector.Normalise)
        dLength = Math.Abs(dDirVector.GetLength)
        GetSlotDepth = Math.Abs(dLength * cosTheta)
    End Function

    ''' <summary>
    ''' Returns MaxCircle12Dia when it is positive. Otherwise it works out a reference depth and
    ''' asks GetDiameterAtDepth for the diameter there; the step index and cone flag it returns are
    ''' discarded.
    ''' </summary>
    Private Function GetMaxDrillDia(ByVal oCavData As CavityData) As Double

        Dim dRefDepth As Double
        Dim blnIntersectAtCone As Boolean
        Dim nStepIndex As Short

        If EvaluateToDouble(oCavData.MaxCircle12Dia) <= 0 Then
            If oCavData.CavityType.ToUpperInvariant = "Port".ToUpperInvariant Then
                If oCavData.InsertionDepth.Trim <> "" Then
                    dRefDepth = oCavData.InsertionDepth
                Else
                    dRefDepth = oCavData.Circle0Depth
                End If
            Else
                ' Uses the first port with a blank diameter. If there is none, dRefDepth stays 0
                ' and GetDiameterAtDepth returns circle 0's diameter.
                For ii As Short = 1 To oCavData.NumberOfPorts
                    If oCavData.GetPortDiameter(ii).Trim = "" Then

                        dRefDepth = EvaluateToDouble(oCavData.GetPortDepth(ii)) + _
                                    EvaluateToDouble(oCavData.GetCircleDepth(0))
                        Exit For
                    End If
                Next
            End If

            If oCavData.IsSunCavity = True Then
                ' Sun cavities shift the reference by the offset less circle 0 depth, rounded to
                ' nDecimalDepth places.
                dRefDepth = Math.Round(dRefDepth - _
                            (oCavData.OffsetDistance - oCavData.GetCircleDepth(0)), nDecimalDepth)
            End If

            Return GetDiameterAtDepth(oCavData, dRefDepth, nStepIndex, blnIntersectAtCone)

        Else
            Return EvaluateToDouble(oCavData.MaxCircle12Dia)
        End If

    End Function
    ''' <summary>
    ''' Walks the steps top-down and returns the step diameter, or the tapered diameter inside a
    ''' chamfer, at Depth. It returns 0 below the cavity end. AtStartOfStep and AtEndOfStep are only
    ''' ever set to True here, so callers must start them False.
    ''' </summary>
    Private Function GetDiameterAtDepth(ByVal oCavityData As CavityData, ByVal Depth As Double _
    , ByRef StepIndex As Integer, ByRef IntersectsAtCone As Boolean _
    , Optional ByRef AtStartOfStep As Boolean = False _
    , Optional ByRef AtEndOfStep As Boolean = False) As Double

        'This returns the diameter for the specified input depth

        Dim nStepIndex As Short
        Dim dStepDia As Double
        Dim dStepDepth As Double
        Dim dEndDepth As Double
        Dim dLongStepDepth As Double

        If Depth <= 0 Then
            AtStartOfStep = True
            GetDiameterAtDepth = EvaluateToDouble(oCavityData.Circle0Dia)
            Exit Function
        End If

        ' The cavity ends at circle 12's depth plus its cone tip, dia/2/tan(angle). Depth 20, dia
        ' 10 and angle 45 give an end depth of 25.
        If Not (Math.Round(EvaluateToDouble(oCavityData.GetCircleAngle(12)), 1) = 90) Then
            dEndDepth = EvaluateToDouble(oCavityData.GetCircleDepth(12)) + _
                        (EvaluateToDouble(oCavityData.GetCircleDia(12)) / 2 / Math.Tan(EvaluateToDouble(oCavityData.GetCircleAngle(12)) * Math.PI / 180))
        Else
            dEndDepth = EvaluateToDouble(oCavityData.GetCircleDepth(12))
        End If

        If oCavityData.IsSunCavity = True Then
            dEndDepth = dEndDepth - EvaluateToDouble(oCavityData.OffsetDistance)
        End If

        If Depth > dEndDepth Then
            AtEndOfStep = True
            Return 0
        End If
        dEndDepth = 0
        dLongStepDepth = 0

        ' Steps with no positive depth are skipped, so blank circles do not break the walk.
        For nStepIndex = 0 To 12
            If EvaluateToDouble(oCavityData.GetCircleDepth(nStepIndex)) > 0 Then

                'Circle depths added to surface dimension
                dStepDia = EvaluateToDouble(oCavityData.GetCircleDia(nStepIndex))
                ' Circles 0 and 12 hold depths from the surface, while circles 1 to 11 are
                ' relative to circle 0 and need its depth added.
                If nStepIndex = 0 Or nStepIndex = 12 Then
                    dStepDepth = EvaluateToDouble(oCavityData.GetCircleDepth(nStepIndex))
                Else
                    dStepDepth = EvaluateToDouble(oCavityData.GetCircleDepth(nStepIndex)) + _
                                 EvaluateToDouble(oCavityData.GetCircleDepth(0))
                End If

                dEndDepth = 0
                If oCavityData.IsSunCavity = True Then
                    dStepDepth = dStepDepth - EvaluateToDouble(oCavityData.OffsetDistance)
                End If

                ' Depth lies within this step. A depth exactly at a chamfered step's bottom counts
                ' as the step itself, giving its full diameter.
                If Depth < dStepDepth Or _
                    (Depth = dStepDepth And Math.Round(EvaluateToDouble(oCavityData.GetCircleAngle(nStepIndex)), 1) < 90) Then
                    StepIndex = nStepIndex
                    IntersectsAtCone = False
                    ' dLongStepDepth is where the previous step or chamfer ended, so a match there
                    ' marks the start of this step.
                    If Math.Round(Depth, 4) = Math.Round(dLongStepDepth, 4) Then
                        AtStartOfStep = True
                    End If
                    Return dStepDia
                Else

                    If Math.Round(EvaluateToDouble(oCavityData.GetCircleAngle(nStepIndex)), 1) < 90 Then

                        Dim NextStepDia As Double
                        Dim DiaDiffAtChamfer As Double

                        NextStepDia = GetNextStepDia(nStepIndex, oCavityData)
                        ' The chamfer narrows to the next step's diameter. With dia 10, next 6,
                        ' angle 45 and step depth 8, it ends at 10, and depth 9 gives 10 −
                        ' 2·1·tan45 = 8.
                        dEndDepth = dStepDepth + _
                                    ((dStepDia - NextStepDia) / 2 / Math.Tan(EvaluateToDouble(oCavityData.GetCircleAngle(nStepIndex)) * Math.PI / 180))

                        If Depth <= dEndDepth Then
                            StepIndex = nStepIndex
                            IntersectsAtCone = True
                            If Math.Round(Depth, 4) = Math.Round(dEndDepth, 4) Then
                                AtEndOfStep = True
                            End If
                            DiaDiffAtChamfer = ((Depth - (dStepDepth))) * Math.Tan(EvaluateToDouble(oCavityData.GetCircleAngle(nStepIndex)) * Math.PI / 180) * 2
                            Return dStepDia - DiaDiffAtChamfer
                        End If
                    End If

                    ' Records where this step, including any chamfer, ends; this is the start test
                    ' for the next step.
                    If dEndDepth > 0 Then
                        dLongStepDepth = dEndDepth
                    Else
                        dLongStepDepth = dStepDepth
                    End If

                End If
            End If
        Next

        ' Reached only when no positive-depth step contains Depth, which is reported as the cone
        ' with diameter 0.
        StepIndex = 12
        IntersectsAtCone = True
        Return 0

    End Function

    ''' <summary>
    ''' Only step+1 is checked. If it is blank the function jumps straight to circle 12, so any gap
    ''' between them is not searched.
    ''' </summary>
    Private Function GetNextStepDia(ByVal StepIndex As Integer, _
    ByVal oCavityData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        'Me function returns the dia of the step below the given step index
        'Returns 0 if the step to be returned is the last step
        'Me should be called when the step does not have  a chamfer below it
        GetNextStepDia = 0
        If StepIndex < 12 Then
            If EvaluateToDouble(oCavityData.GetCircleDepth(StepIndex + 1)) > 0 Then
                GetNextStepDia = EvaluateToDouble(oCavityData.GetCircleDia(StepIndex + 1))
            Else
                If EvaluateToDouble(oCavityData.GetCircleDepth(12)) > 0 Then
                    GetNextStepDia = EvaluateToDouble(oCavityData.GetCircleDia(12))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes SlotNetName to the chosen port of the connecting cavity, but only if that cavity can
    ''' be prepared for reading. It then writes the same name to the matching port of oCavityStruct.
    ''' </summary>
    Private Sub UpdateCavityNet(ByVal SlotNetName As String)
        Dim oConnectingCavData As CavityData
        Dim nPortCount As Short
        Dim ConnCavityPortNumber As Short

        oConnectingCavData = New CavityData(swApp, oConnectingCavity, oPartDoc, LengthUnit)

        ConnCavityPortNumber = CInt(ComboConnectingCavity1Port.Text)

        If oConnectingCavData.PrepareCavityForRead = True Then
            If oConnectingCavData.GetPortNetName(ConnCavityPortNumber).Trim.ToUpperInvariant <> _
                SlotNetName.ToUpperInvariant Then
                oConnectingCavData.SetPortNetName(ConnCavityPortNumber, SlotNetName)
            End If
        End If

        ' "DH" and "PORT" cavities carry their net on port 1.
        If oCavityStruct.CavityType.ToUpperInvariant = "DH" Or oCavityStruct.CavityType.ToUpperInvariant = "PORT" Then
            If oCavityStruct.Port1NetName.Trim.ToUpperInvariant <> SlotNetName.ToUpperInvariant Then
                oCavityStruct.Port1NetName = SlotNetName
                NewCavityNetname = SlotNetName
                ' When the parent port has no positive flow, the connecting port's flow and type
                ' are kept for a later face change.
                If Not (oConnectingCavData Is Nothing) And oCavityStruct.GetPortFlow(1) <= 0 Then
                    BottomPortFlowForChangeFace = oConnectingCavData.GetPortFlow(ConnCavityPortNumber)
                    BottomPortTypeForChangeface = oConnectingCavData.GetPortType(ConnCavityPortNumber)
                End If

            End If
        Else
            ' Other cavity types use the first of ports 1 to 6 whose diameter evaluates to 0.
            For ii As Short = 1 To 6
                If EvaluateToDouble(oCavityStruct.GetPortDiameter(ii)) = 0 Then
                    If oCavityStruct.GetPortNetName(ii).Trim.ToUpperInvariant <> SlotNetName.ToUpperInvariant Then
                        oCavityStruct.SetPortNetName(ii, SlotNetName)
                        NewCavityNetname = SlotNetName
                        If Not (oConnectingCavData Is Nothing) And oCavityStruct.GetPortFlow(ii) <= 0 Then
                            BottomPortFlowForChangeFace = oConnectingCavData.GetPortFlow(ConnCavityPortNumber)
                            BottomPortTypeForChangeface = oConnectingCavData.GetPortType(ConnCavityPortNumber)
                        End If
                    End If
                    ' The loop stops at that first zero-diameter port whether or not its name
                    ' changed.
                    Exit For
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Returns 0 or 90 degrees from which axis the parent cavity lies along and whether the
    ''' connecting axis has a component on the paired axis. The pairs are Z with X, X with Y, and Y
    ''' with Z.
    ''' </summary>
    Private Function GetRotationAngle(ByVal oParentCavAxis As MathVector, ByVal oConCavAxis As MathVector) As Double

        ' Components are rounded to four places so tiny numeric noise counts as zero. Z is tested
        ' first, then X, then Y, so a tilted axis is classed by the first non-zero one.
        If Math.Round(oParentCavAxis.ArrayData(2), 4) <> 0 Then
            If Math.Round(oConCavAxis.ArrayData(0), 4) <> 0 Then
                Return 90
            Else
                Return 0
            End If
        Else
            If Math.Round(oParentCavAxis.ArrayData(0), 4) <> 0 Then
                If Math.Round(oConCavAxis.ArrayData(1), 4) <> 0 Then
                    Return 0
                Else
                    Return 90
                End If
            Else
                ' A parent axis with all three components rounding to zero falls through and
                ' returns the default 0.
                If Math.Round(oParentCavAxis.ArrayData(1), 4) <> 0 Then
                    If Math.Round(oConCavAxis.ArrayData(2), 4) <> 0 Then
                        Return 0
                    Else
                        Return 90
                    End If
                End If
            End If
        End If

    End Function

#End Region

End Class
