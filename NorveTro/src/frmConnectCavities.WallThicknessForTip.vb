' Places a new cavity so that a chosen wall thickness is left between the tip of an existing
' cavity and the connected cavity. The wall-thickness text box is read, the existing cavity's
' drill and tip depth give its end point along its axis, and a line through that end point is
' intersected with the new cavity's axis. The connected cavity's diameter at that crossing is
' looked up. The new center is set one wall thickness plus that radius beyond the end point, then
' snapped to the face. The result goes to the X/Y boxes and the shared oNewCavityCenterPt field,
' and ChangeCavityLocation is called.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityBrowser975
Imports VESTDatabaseUtility975
Imports VESTReadCavityData975.Extensions
Imports VESTReadCavityData975.Extensions.classes
Imports System.Text
Imports System.Drawing.Color
Imports VESTVirtualFeature975
Imports System.Math
Imports VESTEmbossText975
Imports VESTAssyEnvelope975
Imports VESTNetColor975
Imports VestLocalization

Partial Class frmConnectCavities
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Update Values"


    Private Sub UpdateForWallThicknessForTip()

        Dim dTempPtX As Double
        Dim dTempPtY As Double
        Dim dTempPtZ As Double

        ' Without a cavity to measure from, nothing changes.
        If WallThickCavity Is Nothing = False Then
            Dim dWallThickNess As Double
            ' An empty box means zero wall thickness. Non-numeric text changes nothing.
            If txtWallThickness.Text = "" Then
                dWallThickNess = 0
            ElseIf Not IsNumeric(txtWallThickness.Text) Then
                Exit Sub
            Else
                ' UnitConverter scales the typed value into the model units used by every point
                ' below.
                dWallThickNess = CDbl(txtWallThickness.Text) * UnitConverter
            End If

            Dim oCavData As New CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
            ' If the cavity cannot be prepared for reading, the location is left as it was.
            If oCavData.PrepareCavityForRead = True Then

                ' These three cavity types are refused, because the method relies on a drill depth
                ' and tip along a single axis.
                If UCaseN(Trim(oCavData.CavityType)) = "SLOT" Or UCaseN(Trim(oCavData.CavityType)) = "ORING" Or UCaseN(Trim(oCavData.CavityType)) = "UNDERCUT" Then
                    MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingGroovesAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                Dim oAxis As MathVector
                oCavData.CavityAxis(oAxis)
                Dim oCenterPoint As MathPoint
                oCavData.CavityCenterModelCord(oCenterPoint)
                Dim dHDP As Double
                ' dHDP becomes the distance from the cavity center to its tip end. For example, a
                ' drill depth of 10 plus a tip depth of 2 gives 12, with UnitConverter equal to 1.
                dHDP = oUtil.EvaluateCircleDia(oCavData.GetDrillDepth) * UnitConverter

                Dim dEffDepth As Double
                dEffDepth = GetCavTipDepth(oCavData)
                dHDP += dEffDepth
                Dim oPt1 As MathPoint
                oPt1 = CreatePoint(swMathUtil, _
                (oCenterPoint.ArrayData(0) + (dHDP * oAxis.ArrayData(0))), _
                (oCenterPoint.ArrayData(1) + (dHDP * oAxis.ArrayData(1))), _
               (oCenterPoint.ArrayData(2) + (dHDP * oAxis.ArrayData(2))))

                Dim oClickedPt As MathPoint
                ' This is a second point on the new cavity's axis, dFinalDepth from its current
                ' center, so the two points define that axis line for the intersection.
                oClickedPt = CreatePoint(swMathUtil, _
                               (oNewCavityCenterPt.ArrayData(0) + (dFinalDepth * oCavityAxis.ArrayData(0))), _
                               (oNewCavityCenterPt.ArrayData(1) + (dFinalDepth * oCavityAxis.ArrayData(1))), _
                             (oNewCavityCenterPt.ArrayData(2) + (dFinalDepth * oCavityAxis.ArrayData(2))))

                '#Then get the intersection Points
                Dim oPt2 As MathPoint
                Dim oPt3 As MathPoint
                Dim vRnd1 As Double
                Dim vRnd2 As Double

                GetIntersectionPoints(swMathUtil, oCenterPoint, oPt1, oNewCavityCenterPt, oClickedPt, _
                                           oPt2, oPt3, vRnd1, vRnd2)

                'Now extract the actual distance where the cavity outer surface is
                'crossing the cavity. 
                '#This code assumes that we will get the two intersection points for
                'the line crossing the connected cavity axis and passing through the
                'cliked point
                Dim dDistFromCenter As Double
                dDistFromCenter = GetDistanceBetweenPoints(oPt3, oNewCavityCenterPt)
                ' Dividing by UnitConverter and rounding to four places returns the distance to
                ' the unscaled units that GetCavDiaAtDistance takes.
                dDistFromCenter = Math.Round(dDistFromCenter / UnitConverter, 4)
                'This dist is non scaled value
                Dim dCavDia As Double
                dCavDia = GetCavDiaAtDistance(oCavDataConnCavity, dDistFromCenter, True)

                Dim dMoveDistance As Double
                ' The diameter is scaled back to model units and halved. With a wall of 3 and a
                ' diameter of 8, the center moves 3 + 4 = 7 past oPt1, so 19 from the cavity
                ' center in the example above.
                dMoveDistance = dWallThickNess + (dCavDia * UnitConverter / 2)
                oNewCavityCenterPt = CreatePoint(swMathUtil, _
                                          oPt1.ArrayData(0) + dMoveDistance * oAxis.ArrayData(0), _
                                           oPt1.ArrayData(1) + dMoveDistance * oAxis.ArrayData(1), _
                                           oPt1.ArrayData(2) + dMoveDistance * oAxis.ArrayData(2))

                Dim oTempPt As MathPoint
                ' The computed point may not lie on the target face, so it is replaced by the
                ' nearest point on oFaceForCavity.
                oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceForCavity, oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), oNewCavityCenterPt.ArrayData(2))

                'NOW GET THE MODEL CORD OF THIS POINT
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)
                ' The inverse transform expresses the point in oCoordSystem's frame, so the boxes
                ' show local coordinates in display units. Only X and Y are written.
                txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)

                ' Applying the forward transform returns the shared field to model coordinates
                ' before the location is changed.
                oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordSystem.GetTransformation)

                ChangeCavityLocation(False, False)
                oAxis = Nothing
                oCenterPoint = Nothing
                oPt1 = Nothing
                oTempPt = Nothing
            End If
            oCavData = Nothing
        End If

    End Sub

#End Region

End Class
