' Moves the connecting cavity so that a chosen wall thickness separates it from the existing
' cavity held in WallThickCavity. UpdateForWallThickness reads that cavity's axis, origin and
' depth. It asks GetIntersectionPoints for a point on each cavity's axis and measures each
' cavity's diameter there. It then moves oNewCavityCenterPt along the line joining those points by
' the thickness plus both radii. The result is snapped onto oFaceForCavity, shown as X/Y in
' oCoordSystem and applied through ChangeCavityLocation. GetCavTotalDepth separately derives a
' cavity's full depth from its circle data.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math
Imports NorveTro.MOrificePlug
Imports NorveTro.mdlFunctions
Imports NorveTro.modSketchPoint
Imports VESTCavityGraphics975.modBoundingBox

Partial Friend Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

#End Region

#Region "Control Events"

    Private Sub UpdateForWallThickness()

        If WallThickCavity Is Nothing Then
            Exit Sub
        End If

        Dim dOffsetLength As Double
        ' An empty box means zero wall thickness. Non-numeric text leaves everything unchanged.
        ' Any other value is scaled by UnitConverter into model units.
        If txtWallThickness.Text = "" Then
            dOffsetLength = 0
        ElseIf Not IsNumeric(txtWallThickness.Text) Then
            Exit Sub
        Else
            dOffsetLength = CDbl(txtWallThickness.Text) * UnitConverter
        End If

        'Read data for wall thickness cavity
        Dim oCavData As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
        If oCavData.PrepareCavityForRead Then
            '----------------------------------------CRC Change Start---------------------------------------------------
            'If not a slot, oRing groove or undercut
            If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                ' Only drilled-hole style cavities are handled, so the method stops here without
                ' moving anything.
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingGroovesAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                Exit Sub
            End If

            'Read cavity origin points and axis
            Dim oAxis As MathVector
            If oCavData.CavityAxis(oAxis) Then

            End If
            Dim oCavOrigin As MathPoint
            If oCavData.CavityCenterModelCord(oCavOrigin) Then

            End If

            Dim dCavityDepth As Double
            ' The drill depth in model units plus the tip depth gives the full length of the axis
            ' segment tested below.
            dCavityDepth = oUtil.EvaluateCircleDia(oCavData.GetDrillDepth) * UnitConverter
            Dim dCavTipDepth As Double = GetCavTipDepth(oCavData)
            dCavityDepth += dCavTipDepth

            'create a new center point from the old center
            Dim oPtAtDepth As MathPoint
            ' The end of the existing cavity's axis segment is origin + depth·axis. For example,
            ' origin (0,0,0), axis (0,0,-1) and depth 0.03 give (0,0,-0.03).
            oPtAtDepth = CreatePoint(swMathUtil, oCavOrigin.ArrayData(0) + dCavityDepth * oAxis.ArrayData(0), _
                                                 oCavOrigin.ArrayData(1) + dCavityDepth * oAxis.ArrayData(1), _
                                                 oCavOrigin.ArrayData(2) + dCavityDepth * oAxis.ArrayData(2))

            'Get the intersection point between the face and cavity axis
            Dim oPtOnTheFace, oPtOnAcav As MathPoint 'on the face and cavity axis,
            Dim dCavDiaAtWallthick As Double 'taking dcavity dia from drilldepth as radius
            Dim dCavDiaFromCenter As Double 'dia of the hole from our original center
            Dim dLineParam1, dLineParam2 As Double
            Dim oConnectAxis As MathVector

            ' The second segment runs from the connecting cavity's current center along
            ' oCavityAxis for dFinalDepth. The call fills oPtOnAcav on the first axis and
            ' oPtOnTheFace on the second.
            Call GetIntersectionPoints(swMathUtil, oCavOrigin, oPtAtDepth, oNewCavityCenterPt, _
                                       CreatePoint(swMathUtil, oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                                               oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                                               oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2)), _
                                       oPtOnAcav, oPtOnTheFace, dLineParam1, dLineParam2)

            'Get the Cavity dia at point of interseciton
            Dim dWallDistance As Double
            dWallDistance = GetDistanceBetweenPoints(oPtOnAcav, oCavOrigin)
            ' The distance along the axis is turned back into display units and rounded to 4
            ' places, because GetCavDiaAtDistance looks up the diameter by depth in those units.
            dWallDistance = Round(dWallDistance / UnitConverter, 4)
            dCavDiaAtWallthick = GetCavDiaAtDistance(oCavData, dWallDistance, True)

            'Get the cavity dia from our original center
            dWallDistance = GetDistanceBetweenPoints(oPtOnTheFace, oNewCavityCenterPt)
            dWallDistance = Round(dWallDistance / UnitConverter, 4)
            ' This is the same lookup for the connecting cavity, measured from its own center with
            ' oCavDataConnCavity.
            dCavDiaFromCenter = GetCavDiaAtDistance(oCavDataConnCavity, dWallDistance, True)
            'Now change the new depth
            If oPtOnAcav IsNot Nothing And oPtOnTheFace IsNot Nothing Then
                dWallDistance = GetDistanceBetweenPoints(oPtOnAcav, oPtOnTheFace) - (dCavDiaAtWallthick + dCavDiaFromCenter) * UnitConverter / 2
                oConnectAxis = CreateVector(swMathUtil, oPtOnTheFace.ArrayData(0) - oPtOnAcav.ArrayData(0), oPtOnTheFace.ArrayData(1) - oPtOnAcav.ArrayData(1), _
                                        oPtOnTheFace.ArrayData(2) - oPtOnAcav.ArrayData(2))
                oConnectAxis = oConnectAxis.Normalise
            Else
                oPtOnAcav = oCavOrigin
                oPtOnTheFace = oNewCavityCenterPt
                dWallDistance = GetDistanceBetweenPoints(oPtOnAcav, oPtOnTheFace) - (dCavDiaAtWallthick + dCavDiaFromCenter) * UnitConverter / 2
                oConnectAxis = CreateVector(swMathUtil, oPtOnTheFace.ArrayData(0) - oPtOnAcav.ArrayData(0), oPtOnTheFace.ArrayData(1) - oPtOnAcav.ArrayData(1), _
                                        oPtOnTheFace.ArrayData(2) - oPtOnAcav.ArrayData(2))
                oConnectAxis = oConnectAxis.Normalise

            End If

            ' Coinciding points give a zero direction. The cross product of the two axes supplies
            ' a direction perpendicular to both instead.
            If oConnectAxis.ArrayData(0) = 0 And oConnectAxis.ArrayData(1) = 0 And oConnectAxis.ArrayData(2) = 0 Then
                oConnectAxis = oAxis.Cross(oCavityAxis)
                oConnectAxis = oConnectAxis.Normalise
            End If

            'Get New Center for connecting cavity
            dWallDistance = dOffsetLength + (dCavDiaAtWallthick + dCavDiaFromCenter) * UnitConverter / 2
            oNewCavityCenterPt = CreatePoint(swMathUtil, oPtOnAcav.ArrayData(0) + dWallDistance * oConnectAxis.ArrayData(0), _
                                                        oPtOnAcav.ArrayData(1) + dWallDistance * oConnectAxis.ArrayData(1), _
                                                        oPtOnAcav.ArrayData(2) + dWallDistance * oConnectAxis.ArrayData(2))

            ' The computed point is pulled onto the target face, because the connecting cavity
            ' must start on it.
            oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))
            'get Point relative to new cordinate system
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
            txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, mdlFunctions.nDecimalLocation)
            txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, mdlFunctions.nDecimalLocation)
            'get Point relative back to origianl model cordinate system
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)
            ChangeCavityLocation(False, False)
            ' Flipping sides is disabled when this cavity is parallel to oCav1Axis.
            If AreCavitiesParallel(oCav1Axis, oAxis) Then
                ChkFlipSide.Enabled = False
            End If
            oAxis = Nothing
            oCavOrigin = Nothing
            oPtAtDepth = Nothing
            oConnectAxis = Nothing
            oPtOnAcav = Nothing
            oPtOnTheFace = Nothing
            '----------------------------------------CRC Change End---------------------------------------------------
        End If
        oCavData = Nothing
    End Sub

#End Region

#Region " Local Functions "

    'This function will take  cave depth into consideration
    Private Function GetCavTotalDepth(ByRef oCavData As VESTReadCavityData975.Extensions.classes.CavityData) As Double
        Dim cDia, cAngle As Double

        ' Circles 0 to 12 are scanned, keeping the highest index whose depth string is not empty.
        ' If none is, index 0 is used.
        Dim i As Integer = 0
        Dim nCirlceNumber As Integer
        Do While i <= 12
            If oCavData.GetCircleDepth(i) <> "" Then
                nCirlceNumber = i
            End If
            i += 1
        Loop
        'Get the depth and angle from circle Number
        GetCavTotalDepth = evaluateCircleDia(oCavData.GetCircleDepth(nCirlceNumber))
        cAngle = evaluateCircleDia(oCavData.GetCircleAngle(nCirlceNumber))

        cDia = (evaluateCircleDia(oCavData.GetCircleDia(nCirlceNumber)) / 2)
        ' This adds the tip's share, radius·cos(angle), with the angle converted from degrees. For
        ' example, depth 20, diameter 10 and angle 60 give 20 + 5·0.5 = 22.5.
        GetCavTotalDepth += cDia * Cos(cAngle * (3.14159265358979 / 180.0))

        ' For circles 1 to 11 the depth of circle 0 is added on top.
        If nCirlceNumber <> 0 And nCirlceNumber <> 12 Then
            GetCavTotalDepth += CDbl(oCavData.Circle0Depth) 'For depth Conical or inverted conical, the existing apths must be considered
        End If

        ' The total is scaled into model units and rounded to 5 places.
        Return Round((GetCavTotalDepth * UnitConverter), 5)
    End Function

#End Region

End Class
