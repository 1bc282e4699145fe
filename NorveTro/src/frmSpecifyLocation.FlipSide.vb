' Mirrors the placed cavity's center to the opposite side when the flip checkbox is ticked on the
' location form. The handler reads the cavity's axis, model center and hole depths. It builds one
' segment along the cavity axis and another from the current center along the form's axis, then
' takes two intersection points from them. The current-side point is reflected through the other,
' snapped onto the insertion face, and its local X and Y are written to the text boxes before the
' location is applied. The checkbox is then cleared, so each tick acts as a one-shot action.
Option Strict Off
Option Explicit On
Imports NorveTro.EnumAndConst
Imports NorveTro.EventsHandler
Imports NorveTro.EnumAndConst.VestEnumsProperty
Imports VESTReadCavityData975.Extensions

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    'to get the cavity centerpoint

    'dFinalDepth is to be used when cavity filling also required!
    'else use dFinalDepth from calcCommon

    Private Sub ChkFlipSide_CheckStateChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles ChkFlipSide.CheckStateChanged
        'calculating intersection point directly from sketch doesn't work nagtive feature
        'so use cavity data centerpointmodel for calculating new center

        If cmdOK.Enabled Then cmdOK.Focus()

        ' Only the checked state does any work. Clearing the box at the end raises this event
        ' again, and that second pass only moves focus.
        If ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Checked Then

            ' Flipping happens only when optWithSide is selected; otherwise the box is simply
            ' cleared.
            If optWithSide.Checked Then

                'steps
                '1.calculate new center using centerpointModel
                '2.assign ocavitydata.CavityAxis to oCavAxis
                '3.intersect the line about cavityxaisis with cavity face 
                'select the farest intersection point from oCAvityDataCavityCenterPointModel
                Dim dCavDepth As Double
                If WallThickCavity IsNot Nothing Then

                    'step1 
                    'for thread cav get the pitch and other info

                    'get thread info
                    Dim oCavityData As New classes.CavityData(swApp, WallThickCavity, partDoc, LengthUnit)
                    ' Everything below needs readable cavity data. If preparation fails, the
                    ' location is left unchanged.
                    If oCavityData.PrepareCavityForRead Then
                        'step 2
                        Dim oCavAxis As SolidWorks.Interop.sldworks.MathVector
                        oCavityData.CavityAxis(oCavAxis)

                        'get center of cav model
                        Dim oCavityCenterModel As SolidWorks.Interop.sldworks.MathPoint
                        oCavityData.CavityCenterModelCord(oCavityCenterModel)

                        'check if cavity is thread?
                        If oCavityData.GetCircleDia(12) <> "" Then

                            'calculate centerpoint
                            Dim dThreadHoletotalDepth As Double = oUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(12)) * UnitConverter

                            dCavDepth = dThreadHoletotalDepth

                        Else
                            Dim dHoletotalDepth As Double = oUtil.EvaluateCircleDia(oCavityData.GetCircleDepth(0)) * UnitConverter

                            'calculate cavity tip depth of non thread cavities 
                            dCavDepth = dHoletotalDepth


                        End If

                        ' Adding the tip depth makes the axis point lie beyond the full hole,
                        ' including its tip.
                        Dim dCavTipDepth As Double = GetCavTipDepth(oCavityData)

                        'thread depth + cavtipDepth
                        dCavDepth = dCavDepth + dCavTipDepth




                        ' This point is reached by walking dCavDepth along the cavity axis from
                        ' the model center. With the center at (0,0,0), axis (0,0,1) and depth
                        ' 0.012, it is (0,0,0.012).
                        Dim oNewCavityCenterPtNearModelFace As SolidWorks.Interop.sldworks.MathPoint = mdlUCS.CreatePoint(swMathUtil, _
                                      oCavityCenterModel.ArrayData(0) + dCavDepth * oCavAxis.ArrayData(0), _
                                      oCavityCenterModel.ArrayData(1) + dCavDepth * oCavAxis.ArrayData(1), _
                                      oCavityCenterModel.ArrayData(2) + dCavDepth * oCavAxis.ArrayData(2))

                        ' The second segment starts at the current center and runs dFinalDepth
                        ' along the form-level oCavityAxis. It is passed together with the
                        ' cavity-axis segment to get the two intersection points.
                        Dim oNewMousePosn As SolidWorks.Interop.sldworks.MathPoint = mdlUCS.CreatePoint(swMathUtil, _
                        oNewCavityCenterPt.ArrayData(0) + dFinalDepth * oCavityAxis.ArrayData(0), _
                                             oNewCavityCenterPt.ArrayData(1) + dFinalDepth * oCavityAxis.ArrayData(1), _
                                             oNewCavityCenterPt.ArrayData(2) + dFinalDepth * oCavityAxis.ArrayData(2))


                        Dim oIntersectionPoint1, oIntersectionPoint2 As SolidWorks.Interop.sldworks.MathPoint
                        Dim dParam1, dParam2 As Double

                        'NOTE:oCAvityAxis from cavitydata is reversed!

                        GetIntersectionPoints(swMathUtil, _
             oCavityCenterModel, oNewCavityCenterPtNearModelFace, oNewCavityCenterPt, oNewMousePosn, oIntersectionPoint1, oIntersectionPoint2, dParam1, dParam2)

                        Dim oMouseToModelnearCavityVec As SolidWorks.Interop.sldworks.MathVector
                        ' Both points are needed to form a direction. If either is missing, the
                        ' model center and the current center take their places and the same
                        ' construction follows.
                        If oIntersectionPoint1 IsNot Nothing And oIntersectionPoint2 IsNot Nothing Then
                            oMouseToModelnearCavityVec = mdlUCS.CreateVector(swMathUtil, _
                                oIntersectionPoint1.ArrayData(0) - oIntersectionPoint2.ArrayData(0), _
                                 oIntersectionPoint1.ArrayData(1) - oIntersectionPoint2.ArrayData(1), _
                                  oIntersectionPoint1.ArrayData(2) - oIntersectionPoint2.ArrayData(2))
                            oMouseToModelnearCavityVec = oMouseToModelnearCavityVec.Normalise

                        Else
                            'if Instersection of mode line with the reference face is not found
                            oIntersectionPoint1 = oCavityCenterModel
                            oIntersectionPoint2 = oNewCavityCenterPt


                            oMouseToModelnearCavityVec = mdlUCS.CreateVector(swMathUtil, _
               oIntersectionPoint1.ArrayData(0) - oIntersectionPoint2.ArrayData(0), _
                oIntersectionPoint1.ArrayData(1) - oIntersectionPoint2.ArrayData(1), _
                 oIntersectionPoint1.ArrayData(2) - oIntersectionPoint2.ArrayData(2))
                            oMouseToModelnearCavityVec = oMouseToModelnearCavityVec.Normalise

                        End If


                        Dim dDistToCavEndPos As Double
                        dDistToCavEndPos = GetDistanceBetweenPoints(oIntersectionPoint1, oIntersectionPoint2)

                        ' Moving twice the distance along the unit vector from point2 reflects
                        ' point2 through point1. With point1 at (0,0,10) and point2 at (0,0,4),
                        ' the vector is (0,0,1), the distance is 6, and the result is (0,0,16).
                        oNewCavityCenterPt = mdlUCS.CreatePoint(swMathUtil, _
                              oIntersectionPoint2.ArrayData(0) + 2 * dDistToCavEndPos * oMouseToModelnearCavityVec.ArrayData(0), _
                               oIntersectionPoint2.ArrayData(1) + 2 * dDistToCavEndPos * oMouseToModelnearCavityVec.ArrayData(1), _
                              oIntersectionPoint2.ArrayData(2) + 2 * dDistToCavEndPos * oMouseToModelnearCavityVec.ArrayData(2))


                        ' The mirrored point can lie off the body, so it is snapped to the nearest
                        ' point on oFaceToInsert.
                        oNewCavityCenterPt = GetNearestPointOnFace(swMathUtil, oFaceToInsert, _
                                                                   oNewCavityCenterPt.ArrayData(0), oNewCavityCenterPt.ArrayData(1), _
                                                                  oNewCavityCenterPt.ArrayData(2))

                        ' The point is converted into the chosen coordinate system only to read X
                        ' and Y. These are divided by UnitConverter back to display units and
                        ' rounded to nDecimalLocation; the implicit Double-to-text assignment
                        ' relies on Option Strict Off.
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                        txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
                        txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
                        ' Transforming back leaves oNewCavityCenterPt in model coordinates, as it
                        ' was before this handler ran.
                        oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)

                        ' This runs only after both the text boxes and oNewCavityCenterPt hold the
                        ' flipped position.
                        ChangeCavityLocation(False, False, False, False)

                        ' These lines drop the local references; only the field oNewCavityCenterPt
                        ' keeps the result.
                        oCavityData = Nothing
                        oCavAxis = Nothing
                        oCavityCenterModel = Nothing

                        oNewCavityCenterPtNearModelFace = Nothing
                        oNewMousePosn = Nothing
                        oMouseToModelnearCavityVec = Nothing

                        oIntersectionPoint1 = Nothing
                        oIntersectionPoint2 = Nothing

                    End If
                End If

            End If
            ' Resetting the box here makes each tick a single request, whether or not the flip
            ' actually ran.
            ChkFlipSide.CheckState = System.Windows.Forms.CheckState.Unchecked

        End If

    End Sub


End Class
