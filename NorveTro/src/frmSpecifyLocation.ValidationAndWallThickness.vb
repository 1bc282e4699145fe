' Checks the user's cavity and port choices on the location form, works out where a port sits
' inside a cavity, and moves the new cavity so it keeps a typed wall thickness from an existing
' one. ValidateSelection and ValidateFlownType each return False at the first failed check.
' GetPortDiaAndDepth reads a cavity's circle table and returns depth and diameters in meters
' through ByRef parameters. UpdateForWallThickness reads the form's text boxes, computes a new
' center point, writes it back into the X and Y boxes and then calls ChangeCavityLocation. It
' relies on form fields such as oNewCavityCenterPt, oCavityAxis, dFinalDepth and oCavityStruct
' already describing the new cavity.
Imports SolidWorks.Interop.swconst.swTextureFaceFlags_e
Imports SolidWorks.Interop.swconst.swDocumentTypes_e
Imports SolidWorks.Interop.swconst.swSelectType_e
Imports SolidWorks.Interop.swconst
Imports VESTORingGroove975
Imports VESTCavityBrowser975
Imports VESTReadCavityData975
Imports VESTCavityStructure975
Imports VESTDatabaseUtility975.Extensions.clsDatabaseUtility
Imports SolidWorks.Interop.sldworks
Imports VESTCavityGraphics975
Imports VESTCreateSlot975
Imports VestLocalization.Extensions.ResManager
Imports VESTCavityXSection.CavityXsection.Extensions.frmCavityXsection
Imports VESTAssyEnvelopeSketch975

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

#Region "SolidWorks Private members"
#End Region

    ''' <summary>
    ''' Returns False as soon as a supplied cavity's chosen port has zero or negative flow or a
    ''' blank or whitespace-only type. A cavity passed as Nothing is skipped, so two Nothing
    ''' cavities give True.
    ''' </summary>
    Private Function ValidateFlownType(ByVal ConnCavity1 As VESTReadCavityData975.Extensions.classes.CavityData, ByVal ConnCavity2 As VESTReadCavityData975.Extensions.classes.CavityData,
                               ByVal Port1Index As Integer, ByVal Port2Index As Integer) As Boolean
        Dim Port1Type As String, Port2Type As String
        If ConnCavity1 IsNot Nothing Then
            Port1Type = ConnCavity1.GetPortType(Port1Index)
            If ConnCavity1.GetPortFlow(Port1Index) <= 0 Then
                Return False
            End If
            If (Port1Type = String.Empty Or Port1Type.Trim() = "") Then
                Return False
            End If
        End If
        If ConnCavity2 IsNot Nothing Then
            Port2Type = ConnCavity2.GetPortType(Port2Index)
            If ConnCavity2.GetPortFlow(Port2Index) <= 0 Then
                Return False
            End If
            If (Port2Type = String.Empty Or Port2Type.Trim() = "") Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Cavity 1 is required, and its absence fails without any message. Cavity 2 is optional, but
    ''' once it is chosen it needs a port just like cavity 1. With ShowMsg False the checks run
    ''' without messages or focus changes.
    ''' </summary>
    Private Function ValidateSelection(ByVal ShowMsg As Boolean) As Boolean
        If ConnectingCavity1 Is Nothing Then
            Return False
        Else
            If ComboConnectingCavity1Port.SelectedItem Is Nothing Then
                If ShowMsg = True Then
                    MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity1Port.Focus()
                End If
                Return False
            End If

        End If
        If ConnectingCavity2 IsNot Nothing Then
            If ComboConnectingCavity2Port.SelectedItem Is Nothing Then
                If ShowMsg = True Then
                    MsgBox(resManager.GetString("SelectAPortToConnectTheCavity"), MsgBoxStyle.Information, "MDTools")
                    Me.ComboConnectingCavity2Port.Focus()
                End If
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills the ByRef outputs in meters from oCavity's circle table for the port picked by
    ''' PortNumber. Some outputs are assigned only on certain paths, so a value the caller passed in
    ''' can come back unchanged. For example, CavityDiaAtPortDepth is untouched when no circle
    ''' qualifies.
    ''' </summary>
    Private Sub GetPortDiaAndDepth(ByVal PortNumber As Short, ByRef PortDia As Double, ByRef PortDepthFormSurface As Double, ByRef CavityDiaAtPortDepth As Double,
                    ByRef isBottomPort As Boolean, ByRef oCavity As VESTReadCavityData975.Extensions.classes.CavityData, ByRef LengthUnit As Integer)
        Dim OSRO As Short = 1
        Dim SR As Short
        Dim Circle6Index As Short
        Dim InsertionDepth As Double
        Dim Unitconverter As Double
        Dim ReqCircleDepthIndex As Short
        Dim dBossHeight As Double


        ' Sets the factor from the document's length unit to meters. Any other unit leaves it at
        ' 0, which makes every scaled output 0.
        If LengthUnit = swLengthUnit_e.swINCHES Then
            Unitconverter = 0.0254
        ElseIf LengthUnit = swLengthUnit_e.swMM Then
            Unitconverter = 0.001
        End If


        If UCaseN(oCavity.CavityType) = "CV" Then
            ' InsertionDepth stays in document units, unscaled, because the side-port loop below
            ' compares it with raw circle depths.
            InsertionDepth = CDbl(oCavity.GetPortDepth(PortNumber))
            ' The port depth is counted from circle 0, so the depth from the surface adds the two.
            PortDepthFormSurface = (CDbl(oCavity.GetPortDepth(PortNumber)) + CDbl(oCavity.Circle0Depth)) * Unitconverter
            PortDia = evaluateCircleDia(oCavity.GetPortDiameter(PortNumber)) * Unitconverter

            If PortDia = 0 Then  'port is at bottom of the cavity
                isBottomPort = True

                ' The circle 12 depth is used on its own, while a depth from circles 1 to 11 is
                ' added to the circle 0 depth.
                If oCavity.Circle12Depth <> "" Then
                    PortDepthFormSurface = evaluateCircleDia(oCavity.Circle12Depth) * Unitconverter
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle12Dia) * Unitconverter
                ElseIf oCavity.Circle1Dia <> "" Then
                    ' Keeps the last index from 1 to 11 that has a depth, so the deepest filled
                    ' entry wins. If none has one, the index stays 0.
                    For SR = OSRO To 11
                        If oCavity.GetCircleDepth(SR) <> "" Then
                            ReqCircleDepthIndex = SR
                        End If
                    Next

                    PortDepthFormSurface = (evaluateCircleDia(oCavity.Circle0Depth) +
                        evaluateCircleDia(oCavity.GetCircleDepth(ReqCircleDepthIndex))) * Unitconverter
                    CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(ReqCircleDepthIndex)) * Unitconverter
                End If

                ' The port diameter is twice the gap between the bottom depth and the end of the
                ' insertion. Example in millimetres: circle 0 depth 10, last circle depth 20 and
                ' port depth 15 give 0.030 - 0.025 = 0.005 m, doubled to 0.010 m. If neither
                ' circle 12 nor circle 1 is filled, the depth keeps its earlier value and the
                ' result is 0.
                PortDia = PortDepthFormSurface - (evaluateCircleDia(oCavity.Circle0Depth) + InsertionDepth) * Unitconverter
                PortDia = PortDia * 2
            Else
                ' For a side port, takes the diameter of the first circle from 1 to 12 whose depth
                ' reaches the port depth. For example, circles at depths 5 and 12 with a port
                ' depth of 8 pick the second circle's diameter.
                For SR = OSRO To 12
                    If oCavity.GetCircleDepth(SR) <> "" Then
                        If CDbl(oCavity.GetCircleDepth(SR)) >= InsertionDepth Then
                            CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(SR)) * Unitconverter
                            Exit For
                        End If
                    End If
                Next
            End If
            ' For this kind of cavity, the offset distance counts as a boss height and is taken
            ' off the depth from the surface.
            If oCavity.IsSunCavity Then
                dBossHeight = evaluateCircleDia(oCavity.OffsetDistance) * Unitconverter
                PortDepthFormSurface = PortDepthFormSurface - dBossHeight
            End If
        Else    ''for venturi and orifice''
            ' Every cavity that is not CV is treated as a bottom port. Its depth falls back to
            ' circle 0 when neither circle 12 nor circle 1 is filled.
            isBottomPort = True

            If oCavity.Circle12Depth <> "" Then
                PortDepthFormSurface = evaluateCircleDia(oCavity.Circle12Depth) * Unitconverter
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle12Dia) * Unitconverter
            ElseIf oCavity.Circle1Dia <> "" Then
                For SR = OSRO To 11
                    If oCavity.GetCircleDepth(SR) <> "" Then Circle6Index = SR
                Next

                PortDepthFormSurface = (evaluateCircleDia(oCavity.Circle0Depth) +
                    evaluateCircleDia(oCavity.GetCircleDepth(Circle6Index))) * Unitconverter
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.GetCircleDia(Circle6Index)) * Unitconverter
            Else
                PortDepthFormSurface = evaluateCircleDia(oCavity.Circle0Depth) * Unitconverter
                CavityDiaAtPortDepth = evaluateCircleDia(oCavity.Circle0Dia) * Unitconverter
            End If
            ' Only PORT cavities get the doubled gap below the insertion depth. Other types return
            ' the bottom depth itself in PortDia.
            If UCaseN(oCavity.CavityType) = "PORT" Then
                Dim TotalPlugDepth As Double
                TotalPlugDepth = (evaluateCircleDia(oCavity.Circle0Depth) + evaluateCircleDia(oCavity.InsertionDepth)) * Unitconverter
                PortDia = PortDepthFormSurface - TotalPlugDepth
                PortDia = PortDia * 2
            Else
                PortDia = PortDepthFormSurface
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the new cavity so that its wall sits the typed thickness away from WallThickCavity,
    ''' then refreshes the X and Y boxes through ChangeCavityLocation.
    ''' </summary>
    Private Sub UpdateForWallThickness()

        If WallThickCavity IsNot Nothing Then

            Dim wallthickness As Double
            ' An empty box means zero wall thickness. Text that is not numeric changes nothing.
            If txtWallThickness.Text = "" Then
                wallthickness = 0
            ElseIf Not IsNumeric(txtWallThickness.Text) Then
                Exit Sub
            Else
                wallthickness = CDbl(Me.txtWallThickness.Text) * UnitConverter
            End If
            ' The drill diameter goes into oCavityStruct first, because GetCavDiaAtDistance reads
            ' oCavityStruct for Radius2 further down.
            oCavityStruct.SetDrillDia(txtDrillDiameter.Text)

            Dim CleanCavity As VESTReadCavityData975.Extensions.classes.CavityData
            CleanCavity = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)

            ' Nothing changes unless the freshly built CavityData for the existing cavity can be
            ' read.
            If (CleanCavity.PrepareCavityForRead) Then
                ' Cavities in an older format stop the command with a message, except virtual
                ' ones.
                If evaluateCircleDia(CleanCavity.CavityVersion) < 2 And CleanCavity.IsVirtual = False Then
                    MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbNewLine &
                           resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                    Return
                End If


                If (UCaseN(Trim(CleanCavity.CavityType)) = "SLOT") Or (UCaseN(Trim(CleanCavity.CavityType)) = "ORING") Or UCaseN(Trim(CleanCavity.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Return
                End If

                Dim oVect As MathVector
                ' The Boolean result is ignored; oVect is used below as the existing cavity's
                ' axis.
                If CleanCavity.CavityAxis(oVect) Then
                End If

                Dim oCavityCenterPoint As MathPoint
                CleanCavity.CavityCenterModelCord(oCavityCenterPoint)


                Dim dTipRadius As Double
                ' Drill depth plus tool tip depth gives the distance from the cavity center to its
                ' tip along the axis.
                dTipRadius = oUtil.EvaluateCircleDia(CleanCavity.GetDrillDepth()) * UnitConverter

                Dim dToolTipDepth = GetCavTipDepth(CleanCavity)
                dTipRadius += dToolTipDepth  '' Add to the drill depth
                Dim CenterPoint As MathPoint
                ' CenterPoint and newcenterpoint are the tips of the existing and new cavities, so
                ' each axis becomes a segment from center to tip.
                CenterPoint = CreatePoint(swMathUtil, oCavityCenterPoint.ArrayData(0) + dTipRadius * oVect.ArrayData(0),
                                                     oCavityCenterPoint.ArrayData(1) + dTipRadius * oVect.ArrayData(1),
                                                     oCavityCenterPoint.ArrayData(2) + dTipRadius * oVect.ArrayData(2))
                Dim newcenterpoint As MathPoint
                newcenterpoint = CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0),
                                                       oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1),
                                                   oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))

                Dim P1 As MathPoint
                Dim P2 As MathPoint
                Dim Radius1 As Double
                Dim Radius2 As Double
                Dim eCavityAxisVect As MathVector
                Dim fDist As Double
                Dim dCenterDistance As Double

                ' GetIntersectionPoints fills P1 and P2 from the two segments. The distance of
                ' each point from its own cavity's center, in document units rounded to 4 places,
                ' selects the diameter at that depth.
                GetIntersectionPoints(swMathUtil, oCavityCenterPoint, CenterPoint, oNewCavityCenterPt, newcenterpoint, P1, P2, Radius1, Radius2)
                fDist = GetDistanceBetweenPoints(P1, oCavityCenterPoint)
                fDist = Math.Round(fDist / UnitConverter, 4)
                ' Radius1 and Radius2 hold values from GetCavDiaAtDistance, and the spacing below
                ' halves their sum.
                Radius1 = GetCavDiaAtDistance(CleanCavity, fDist)

                fDist = GetDistanceBetweenPoints(P2, oNewCavityCenterPt)
                fDist = System.Math.Round(fDist / UnitConverter, 4)
                Radius2 = GetCavDiaAtDistance(oCavityStruct, fDist)

                dCenterDistance = GetDistanceBetweenPoints(P1, P2) - (Radius1 + Radius2) * UnitConverter / 2   '' 5.9.7.5

                ' The spacing direction runs from P1 to P2. Without both points, it falls back to
                ' the line between the two centers.
                If P1 IsNot Nothing And P2 IsNot Nothing Then
                    '' 5.9.7.5 fixed for cav center to surface
                    eCavityAxisVect = CreateVector(swMathUtil, P2.ArrayData(0) - P1.ArrayData(0),
                                     P2.ArrayData(1) - P1.ArrayData(1),
                                     P2.ArrayData(2) - P1.ArrayData(2)).Normalise
                Else
                    P1 = oCavityCenterPoint
                    P2 = oNewCavityCenterPt
                    eCavityAxisVect = CreateVector(swMathUtil, P2.ArrayData(0) - P1.ArrayData(0),
                               P2.ArrayData(1) - P1.ArrayData(1),
                                       P2.ArrayData(2) - P1.ArrayData(2)).Normalise
                End If
                ' A zero direction, which occurs when both points coincide, is replaced by the
                ' cross product of the two axes.
                If (eCavityAxisVect.ArrayData(0) = 0 And eCavityAxisVect.ArrayData(1) = 0 And eCavityAxisVect.ArrayData(2) = 0) Then

                    eCavityAxisVect = oVect.Cross(oCavityAxis)
                End If
                ''It is not moving the cavity along the axis normal to the cavity surface point, instead adding to center distance
                dCenterDistance = wallthickness + (Radius1 + Radius2) * UnitConverter / 2
                oNewCavityCenterPt = CreatePoint(swMathUtil, P1.ArrayData(0) + dCenterDistance * eCavityAxisVect.ArrayData(0),
                                           P1.ArrayData(1) + dCenterDistance * eCavityAxisVect.ArrayData(1),
                                           P1.ArrayData(2) + dCenterDistance * eCavityAxisVect.ArrayData(2))

                ' Pulls the shifted point back onto the face the cavity is inserted on.
                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, oNewCavityCenterPt.ArrayData(0),
                                                        oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))


                ' The point is moved into the chosen coordinate system only to fill the X and Y
                ' boxes. It is then moved back, so oNewCavityCenterPt stays in model coordinates
                ' for ChangeCavityLocation.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation().Inverse)
                txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

                ChangeCavityLocation(False, False, False, False)
                ' The flip option is disabled when the existing cavity's axis is parallel to
                ' oCav1Axis.
                If AreCavitiesParallel(oCav1Axis, oVect) Then ChkFlipSide.Enabled = False  '' 5.9.7.0A
                oVect = Nothing
                oCavityCenterPoint = Nothing
                CenterPoint = Nothing
                newcenterpoint = Nothing
                eCavityAxisVect = Nothing
                P1 = Nothing
                P2 = Nothing

            End If
            CleanCavity = Nothing
        End If
    End Sub

End Class
