' Recomputes the working coordinate system held in oCoordinateSystem from up to two picked
' references, each a cavity or an edge, then refreshes the triad, the X and Y text boxes, the Z
' offset and the manipulator. Each reference yields two points on its axis, both taken into the
' frame's local coordinates; comparing their local X and Y decides which coordinate of the new
' origin the reference fixes. Reference 1 is applied first, and its result carries into reference
' 2 through the form field oSelectedFaceOrigin2d. oNewCavityCenterPt is held in model coordinates
' and is only briefly re-expressed in the frame, so its on-screen values follow the new origin and
' axes.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports ELMEDOR.CommonDeclarations
Imports ELMEDOR.MDTools
Imports ELMEDOR.swAPIConstants
Imports ELMEDOR.SolidDisplay
Imports NorveTro.Commands
Imports NorveTro.MDTools
Imports NorveTro.SolidDisplay
Imports ELMEDOR.Graphics
Imports ELMEDOR.MDMaster
Imports ELMEDOR.mdSolidWorks
Imports VESTReadCavityData975.Extensions.classes
Imports VESTReadCavityData975.VeltaZa
Imports ELMEDOR.GlobalVariables


Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses the form's state (oCoordinateSystem, swMathUtil, partDoc, oNewCavityCenterPt), so those
    ''' must be set before the call. For each reference, a picked cavity takes precedence over a
    ''' picked edge.
    ''' </summary>
    Public Sub UpdateReference()

        Dim oCavityZAxis As MathVector
        Dim oReference As MathPoint
        Dim oCurve As Curve
        Dim oCavityCenterPt, oCavityCenterPtLocal, oAxisPt, oPointOnAxis As MathPoint
        Dim oCavity As CavityData
        Dim oCenterVector As MathVector
        Dim oCurveParams As Object
        Dim oTemp As MathPoint

        Try

            ' The frame's own origin in local coordinates, computed once from the frame as it is
            ' on entry. Its Z, and its X or Y where a reference does not fix them, fill the new
            ' origin in both reference blocks, even after reference 1 has moved the frame.
            oReference = oCoordinateSystem.Origin.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
            If Not Reference1Cavity Is Nothing Then
                ' A name containing "BHGroup" selects the face-based CavityData constructor, which
                ' takes its arguments in a different order.
                If Reference1Cavity.Name.Contains("BHGroup") Then
                    oCavity = New CavityData(Reference1CavityFace, swApp, LengthUnit, partDoc)
                Else
                    oCavity = New CavityData(swApp, Reference1Cavity, partDoc, LengthUnit)
                End If
                If CBool(oCavity.PrepareCavityForRead) Then
                    ' Exit Sub here skips the triad refresh and CreateManipulator entirely,
                    ' whereas the same check for reference 2 jumps to RefreshFrame instead.
                    If oCavity.CavityVersion < 2 And Not oCavity.IsVirtual Then
                        MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If

                    If CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "SLOT" Or CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "ORING" Or CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "UNDERCUT" Then
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingGroovesAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                        Exit Sub
                    End If
                    ' Fills oCavityCenterPt, passed by reference, with the cavity center in model
                    ' coordinates.
                    oCavity.CavityCenterModelCord(oCavityCenterPt)


                    oCavityCenterPtLocal = oCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    'Create a point along the cavity axis from the cavity center
                    oCavity.CavityAxis(oCavityZAxis)
                    oCenterVector = oCavityCenterPt.ConvertToVector
                    ' Adding the axis vector to the center's position vector gives a second point
                    ' one axis length along the cavity axis.
                    oCenterVector = oCenterVector.Add(oCavityZAxis)
                    oAxisPt = oCenterVector.ConvertToPoint
                    oCavityCenterPtLocal = oCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                    oPointOnAxis = oAxisPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                    ' Equal local X and Y (within 0.001) mean the axis runs along local Z, so both
                    ' X and Y come from the cavity center. For example, a center at local (10, 5,
                    ' 2) and an axis point at (10, 5, 3) give an origin of (10, 5, oReference Z).
                    If Math.Abs(oCavityCenterPtLocal.ArrayData(0) - oPointOnAxis.ArrayData(0)) < 0.001 And Math.Abs(oCavityCenterPtLocal.ArrayData(1) - oPointOnAxis.ArrayData(1)) < 0.001 Then
                        chkRef1Direction.Tag = "X"
                        oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oCavityCenterPtLocal.ArrayData(0), oCavityCenterPtLocal.ArrayData(1), oReference.ArrayData(2))
                    ElseIf Math.Abs(oCavityCenterPtLocal.ArrayData(0) - oPointOnAxis.ArrayData(0)) < 0.001 Then
                        ' Only X matches, so the axis lies in a plane of constant local X; only X
                        ' is taken from the cavity, and Y stays at the frame origin.
                        oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oCavityCenterPtLocal.ArrayData(0), oReference.ArrayData(1), oReference.ArrayData(2))
                        chkRef1Direction.Tag = "X"
                    ElseIf Math.Abs(oCavityCenterPtLocal.ArrayData(1) - oPointOnAxis.ArrayData(1)) < 0.001 Then
                        ' Only Y matches, so only Y is taken from the cavity; when neither
                        ' matches, oSelectedFaceOrigin2d keeps whatever it already held.
                        oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oReference.ArrayData(0), oCavityCenterPtLocal.ArrayData(1), oReference.ArrayData(2))
                        chkRef1Direction.Tag = "Y"
                    End If
                End If
            ElseIf Not Reference1 Is Nothing Then
                oCurve = Reference1.GetCurve
                ' The first six values are read as two points on the edge, in model coordinates;
                ' the curve object itself is released straight away.
                oCurveParams = Reference1.GetCurveParams2
                oCurve = Nothing


                oCavityCenterPt = CreatePoint(swMathUtil, oCurveParams(0), oCurveParams(1), oCurveParams(2))
                oAxisPt = CreatePoint(swMathUtil, oCurveParams(3), oCurveParams(4), oCurveParams(5))

                oCavityCenterPtLocal = oCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                oPointOnAxis = oAxisPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                ' Y is tested before X here, the reverse of the cavity branch. An edge along local
                ' X (equal Y) therefore fixes the origin's Y, and no direction Tag is set.
                If Math.Abs(oCavityCenterPtLocal.ArrayData(1) - oPointOnAxis.ArrayData(1)) < 0.001 Then
                    oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oReference.ArrayData(0), oCavityCenterPtLocal.ArrayData(1), oReference.ArrayData(2))
                ElseIf Math.Abs(oCavityCenterPtLocal.ArrayData(0) - oPointOnAxis.ArrayData(0)) < 0.001 Then
                    oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oCavityCenterPtLocal.ArrayData(0), oReference.ArrayData(1), oReference.ArrayData(2))
                End If
            End If

            ' Skipped when no reference set an origin, leaving the frame as it was. The field can
            ' still hold a value from an earlier call, in which case that origin is applied again.
            If Not oSelectedFaceOrigin2d Is Nothing Then
                oSelectedFaceOrigin = oSelectedFaceOrigin2d.MultiplyTransform(oCoordinateSystem.GetTransformation)

                'set XEndpoint
                oTemp = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                ' The X axis becomes the direction from the new origin toward the new cavity
                ' center's local X, plus 0.0001 so the vector is never zero when the two coincide.
                ' With an origin X of 10 and a center X of 25, it points along +X; with a center X
                ' of 4, it points along -X.
                oXEndPoint = CreatePoint(swMathUtil, oTemp.ArrayData(0) + 0.0001, oSelectedFaceOrigin2d.ArrayData(1), oSelectedFaceOrigin2d.ArrayData(2))
                oXEndPoint = oXEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)

                'set YEndpoint
                oYEndPoint = CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oTemp.ArrayData(1) + 0.0001, oSelectedFaceOrigin2d.ArrayData(2))
                oYEndPoint = oYEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)

                ' Every point is converted with the frame's current transform before Origin and
                ' the axes are reassigned. Reassigning them changes what GetTransformation
                ' returns.
                oCoordinateSystem.Origin = oSelectedFaceOrigin
                oCoordinateSystem.XAxis = CreateVector(swMathUtil, oXEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oXEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oXEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                oCoordinateSystem.YAxis = CreateVector(swMathUtil, oYEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oYEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oYEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))

            End If

            ' Runs on the frame as reference 1 left it, so the local comparisons below are made
            ' against the updated axes.
            If Not Reference2Cavity Is Nothing Then
                If Reference2Cavity.Name.Contains("BHGroup") Then
                    oCavity = New CavityData(Reference2CavityFace, swApp, LengthUnit, partDoc)
                Else
                    oCavity = New CavityData(swApp, Reference2Cavity, partDoc, LengthUnit)
                End If
                If CBool(oCavity.PrepareCavityForRead) Then

                    ' Leaving here keeps reference 1's changes on oCoordinateSystem and goes on to
                    ' refresh the triad, text fields and manipulator.
                    If oCavity.CavityVersion < 2 And Not oCavity.IsVirtual Then
                        MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                        GoTo RefreshFrame
                    End If

                    If CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "SLOT" Or CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "ORING" Or CommonFunctions.UCaseN(Trim(oCavity.CavityType)) = "UNDERCUT" Then
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                        GoTo RefreshFrame
                    End If

                    oCavity.CavityCenterModelCord(oCavityCenterPt)

                    oCavityCenterPtLocal = oCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    'Create a point along the cavity axis from the cavity center
                    oCavity.CavityAxis(oCavityZAxis)
                    oCenterVector = oCavityCenterPt.ConvertToVector
                    oCenterVector = oCenterVector.Add(oCavityZAxis)
                    oAxisPt = oCenterVector.ConvertToPoint
                    oCavityCenterPtLocal = oCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                    oPointOnAxis = oAxisPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                    ' Y is tested first, as in the edge branch. A cavity whose axis runs along
                    ' local Z matches on Y and therefore fixes only Y, unlike reference 1, which
                    ' fixes both.
                    If Math.Abs(oCavityCenterPtLocal.ArrayData(1) - oPointOnAxis.ArrayData(1)) < 0.001 Then
                        oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oReference.ArrayData(0), oCavityCenterPtLocal.ArrayData(1), oReference.ArrayData(2))
                        chkRef2Direction.Tag = "Y"
                    ElseIf Math.Abs(oCavityCenterPtLocal.ArrayData(0) - oPointOnAxis.ArrayData(0)) < 0.001 Then
                        oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oCavityCenterPtLocal.ArrayData(0), oReference.ArrayData(1), oReference.ArrayData(2))
                        chkRef2Direction.Tag = "X"
                    End If
                End If


                ' Sits outside the PrepareCavityForRead check, so if that fails, the origin
                ' already held is applied again with freshly computed axis directions.
                If Not oSelectedFaceOrigin2d Is Nothing Then
                    oSelectedFaceOrigin = oSelectedFaceOrigin2d.MultiplyTransform(oCoordinateSystem.GetTransformation)


                    'set XEndpoint
                    oTemp = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                    oXEndPoint = CreatePoint(swMathUtil, oTemp.ArrayData(0) + 0.0001, oSelectedFaceOrigin2d.ArrayData(1), oSelectedFaceOrigin2d.ArrayData(2))
                    oXEndPoint = oXEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)

                    'set YEndpoint
                    oYEndPoint = CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oTemp.ArrayData(1) + 0.0001, oSelectedFaceOrigin2d.ArrayData(2))
                    oYEndPoint = oYEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)

                    oCoordinateSystem.Origin = oSelectedFaceOrigin
                    oCoordinateSystem.XAxis = CreateVector(swMathUtil, oXEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oXEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oXEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                    oCoordinateSystem.YAxis = CreateVector(swMathUtil, oYEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oYEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oYEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))

                End If
            ElseIf Not Reference2 Is Nothing Then
                oCurve = Reference2.GetCurve


                oCurveParams = Reference2.GetCurveParams2
                oCurve = Nothing


                oCavityCenterPt = CreatePoint(swMathUtil, oCurveParams(0), oCurveParams(1), oCurveParams(2))
                oAxisPt = CreatePoint(swMathUtil, oCurveParams(3), oCurveParams(4), oCurveParams(5))

                oCavityCenterPtLocal = oCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                oPointOnAxis = oAxisPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                If Math.Abs(oCavityCenterPtLocal.ArrayData(0) - oPointOnAxis.ArrayData(0)) < 0.001 Then
                    ' The other coordinate is read from oSelectedFaceOrigin2d, so an origin must
                    ' already be set. If it is Nothing, the exception is shown by the Catch and
                    ' the triad and text fields are not refreshed.
                    oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oCavityCenterPtLocal.ArrayData(0), oSelectedFaceOrigin2d.ArrayData(1), oCavityCenterPtLocal.ArrayData(2))
                ElseIf Math.Abs(oCavityCenterPtLocal.ArrayData(1) - oPointOnAxis.ArrayData(1)) < 0.001 Then
                    ' The edge fixes Y and its own Z, while X is kept from the origin already set.
                    oSelectedFaceOrigin2d = CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oCavityCenterPtLocal.ArrayData(1), oCavityCenterPtLocal.ArrayData(2))
                End If

                ' The axes are rebuilt here just as in the other blocks, so their signs again
                ' follow where the new cavity center lies relative to the new origin.
                If Not oSelectedFaceOrigin2d Is Nothing Then
                    oSelectedFaceOrigin = oSelectedFaceOrigin2d.MultiplyTransform(oCoordinateSystem.GetTransformation)

                    'set XEndpoint
                    oTemp = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                    oXEndPoint = CreatePoint(swMathUtil, oTemp.ArrayData(0) + 0.0001, oSelectedFaceOrigin2d.ArrayData(1), oSelectedFaceOrigin2d.ArrayData(2))
                    oXEndPoint = oXEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)

                    'set YEndpoint
                    oYEndPoint = CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oTemp.ArrayData(1) + 0.0001, oSelectedFaceOrigin2d.ArrayData(2))
                    oYEndPoint = oYEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)

                    oCoordinateSystem.Origin = oSelectedFaceOrigin
                    oCoordinateSystem.XAxis = CreateVector(swMathUtil, oXEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oXEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oXEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                    oCoordinateSystem.YAxis = CreateVector(swMathUtil, oYEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oYEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oYEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))

                End If

            End If


' Reached by normal flow and by the GoTo jumps from reference 2's checks.
RefreshFrame:
            oCoordinateSystem.showTriad()
            ' The new cavity center is taken into the updated frame only to read its local values,
            ' then converted back at the end so that it stays in model coordinates.
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
            ' Local X is divided by UnitConverter and rounded to nDecimalLocation places. For
            ' example, 0.05 with a UnitConverter of 0.001 and 2 places shows 50.
            txtXVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
            txtYVal.Text = Math.Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
            ' Stored in the frame's raw units, not divided by UnitConverter like the text boxes.
            offsetZfromFace = oNewCavityCenterPt.ArrayData(2)
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)
            ' Clears the user's picked selections so later picks start from an empty selection.
            partDoc.ClearSelection2(True)

            oTemp = Nothing


        Catch ex As Exception
            ' Any failure, including a missing origin in the reference 2 edge branch, skips the
            ' rest of the refresh, but the manipulator is still recreated below.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")

        End Try

        ' This runs after the Catch too, but not after the Exit Sub paths above.
        CreateManipulator()

        ' Releases the COM object references held by the locals; the form fields set above keep
        ' theirs.
        oCurve = Nothing
        oCavity = Nothing
        oCavityCenterPtLocal = Nothing
        oCavityCenterPt = Nothing
        oPointOnAxis = Nothing
        oAxisPt = Nothing
        oCavityZAxis = Nothing
        oCenterVector = Nothing
        oReference = Nothing


    End Sub

End Class
