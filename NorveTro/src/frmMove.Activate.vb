' Prepares the move form for the selected cavity each time the form is activated, and returns
' False when the cavity cannot be moved. It reads the database unit to size the scroll bars, then
' loads and checks the cavity data. It finds the cavity centre, builds a coordinate system on the
' cavity face and shows the centre's X and Y in that system in the distance boxes. It then draws
' preview graphics, either for the footprint or for the single cavity, and adds a manipulator.
' Form fields such as oCavData, oCoordSystem, oCavityCenter, oNewCavityCenter and oGraphics are
' filled here in order, because each later step reads what earlier steps set.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTCavityGraphics975


Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

    '----------#Variables added for code cleanup -----
    '--------------------------------------------------------- 

    '#Variable added for code enhancement

#End Region

#Region "Functions"

    ''' <summary>
    ''' This function called when form is activated.
    ''' </summary>

    Private Function CopyActivate() As Boolean
        ' Starts as True; each rejecting path sets it to False before jumping to cleanup, which
        ' returns it.
        Dim bResult As Boolean = True
        'The variables and structures created to save cavity data
        Dim currentFPDataStruct As New CCavityStructure
        Dim FPdatastruct1 As New CCavityStructs
        Dim oParentCavCenterPoint As MathPoint
        Dim oSlotParentCenterPoint As MathPoint
        Dim strDbunit As String
        ' The unit string picks the scroll bar sizing branch below and the LengthUnit used by
        ' every later conversion.
        strDbunit = oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True)

        '--------------------------------------------------------

        If UCaseN(Trim(strDbunit)) = "MM" Then
            LengthUnit = swLengthUnit_e.swMM
            Dim nScrollMaxIncrement As Short
            nScrollMaxIncrement = 50
            ' A WinForms scroll bar can only reach Maximum minus LargeChange plus one, so Maximum
            ' is moved by the change in LargeChange to keep that limit. For example, Maximum 100
            ' with LargeChange 10 reaches 91; the new Maximum 100+50-10=140 with LargeChange 50
            ' still reaches 91.
            ScrX.Maximum = ScrX.Maximum + nScrollMaxIncrement - ScrX.LargeChange
            ScrX.LargeChange = nScrollMaxIncrement
            nScrollMaxIncrement = 50
            ScrY.Maximum = ScrY.Maximum + nScrollMaxIncrement - ScrY.LargeChange
            ScrY.LargeChange = nScrollMaxIncrement
            ScrX.SmallChange = 10
            ScrY.SmallChange = 10
        Else
            Dim npow As Integer
            npow = 1
            ' npow scales the inch increments: nDecimalLocation 1 gives large 50 and small 10, 0
            ' gives large 500 and small 100, and any other value gives 25 and 5.
            If mdlFunctions.nDecimalLocation = 1 Then
                npow = 2
            ElseIf mdlFunctions.nDecimalLocation = 0 Then
                npow = 20
            End If
            LengthUnit = swLengthUnit_e.swINCHES
            Dim nScrollMaxIncrement As Short
            nScrollMaxIncrement = 25 * npow
            ScrX.Maximum = ScrX.Maximum + nScrollMaxIncrement - ScrX.LargeChange
            ScrX.LargeChange = nScrollMaxIncrement

            nScrollMaxIncrement = 25 * npow
            ScrY.Maximum = ScrY.Maximum + nScrollMaxIncrement - ScrY.LargeChange
            ScrY.LargeChange = nScrollMaxIncrement

            ScrX.SmallChange = 5 * npow
            ScrY.SmallChange = 5 * npow
        End If

        ' The cavity is read from the selected face when there is one, and from oCav otherwise.
        If Not oCavface Is Nothing Then
            oCavData = New CavityData(oCavface, swApp, LengthUnit, partDoc)
        Else
            oCavData = New CavityData(swApp, oCav, partDoc, LengthUnit)
        End If
        ' If the cavity cannot be prepared, control goes straight to cleanup without a message and
        ' bResult keeps its current value.
        If (oCavData.PrepareCavityForRead) Then
            ' Non-virtual cavities whose evaluated version is below 2 are turned away; the form
            ' closes and bMoveformUnloaded is set.
            If (evaluateCircleDia(oCavData.CavityVersion) < 2) And Not (oCavData.IsVirtual) Then
                bResult = False
                MsgBox(resManager.GetString("OldVersionCavity") + vbCrLf + resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                EnumAndConst.bMoveformUnloaded = True
                Me.Close()
                GoTo cleanup
            End If
            If UCaseN(oCavData.CavityType) = "UNDERCUT" Or UCaseN(oCavData.CavityType) = "ORING" Then
                bResult = False
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                EnumAndConst.bMoveformUnloaded = True
                Me.Close()
                GoTo cleanup
            End If

            oCavData.GetParentCavityCenterPoint(swApp, oParentCavCenterPoint)
        Else
            GoTo cleanup
        End If
        ' Non-sun cavities take their centre in model coordinates through the ByRef argument, and
        ' the Boolean result is ignored. Sun cavities take a centre point on the face.
        If oCavData.IsSunCavity = False Then
            If (oCavData.CavityCenterModelCord(oCavityCenter)) Then

            End If

        Else
            oCavityCenter = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility())
        End If

        ' For a slot, Free1 holds the parent cavity ID. The parent is looked up by that ID in the
        ' active document, and its centre becomes the origin that slot distances are measured
        ' from.
        If oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
            IsSlotSelected = True
            Dim LayoutVar As LayoutVariables
            Dim strParentCavityID As String
            strParentCavityID = oCavData.Free1
            If (strParentCavityID <> String.Empty) Then
                LayoutVar = New LayoutVariables(swApp, partDoc)
                pCavityData = LayoutVar.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, strParentCavityID)
                LayoutVar = Nothing
                If pCavityData Is Nothing Then
                    bResult = False
                    MsgBox(resManager.GetString("ErrorInAccessingParentCavity"), MsgBoxStyle.Critical, "MDTools")
                    EnumAndConst.bMoveformUnloaded = True
                    Me.Close()
                    GoTo cleanup
                End If
                If pCavityData.IsSunCavity = False Then
                    If (pCavityData.CavityCenterModelCord(oSlotParentCenterPoint)) Then

                    End If
                Else
                    oSlotParentCenterPoint = pCavityData.getCavityCenterPointOnFace(swApp.GetMathUtility())
                End If
                ChangeFormToMoveSlot()
            End If
        End If

        'Face Name
        Dim strFaceName1 As String
        strFaceName1 = oCavData.FaceLocation

        ' The coordinate system is built from the cavity face, so X and Y below are in-plane
        ' offsets on that face.
        oCoordSystem = New CoordinateSystem(swApp, partDoc)
        Call oCavData.GetCavityFace2(oface)

        EnumAndConst.strFaceName = strFaceName1
        oCoordSystem.GetCoordinateSystemFromFace(oface, Nothing, True)

        oCoordSystem.DoNotShow(1017)
        If oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
            ' For slots the origin moves to the parent centre, so the shown distances are relative
            ' to the parent cavity.
            oCoordSystem.Origin = oSlotParentCenterPoint
        End If

        oCoordSystem.showTriad()
        ' Multiplying by the inverse transform puts the model-space centre into face coordinates.
        ' The 5-decimal values are kept as strings to restore later; the boxes show values rounded
        ' to nDecimalLocation.
        oNewCavityCenter = oCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse) 'THis si the new cavity center as per our coord sys
        Dim strMoveXdistance As String = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(0), LengthUnit), 5)
        Dim strMoveYdistance As String = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(1), LengthUnit), 5)
        txtDistX.Text = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(0), LengthUnit), mdlFunctions.nDecimalLocation)
        txtDistY.Text = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(1), LengthUnit), mdlFunctions.nDecimalLocation)

        ' The centre is read again from model coordinates for every cavity type, so for sun
        ' cavities it is no longer the on-face point used above.
        oCavData.CavityCenterModelCord(oCavityCenter) 'Center of cavity (used to create the triad and manipulator)
        oNewCavityCenter = oCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse) 'THis si the new cavity center as per our coord sys
        faceNormal = swMathUtil.CreateVector(oface.Normal)
        ' For sun cavities, the offset distance is converted to internal units and taken off the
        ' local Z. Other cavities keep the local Z unchanged.
        If (oCavData.IsSunCavity) Then 'This membervariable will store the distance between cavity face and the cavity surface (offset distance)
            offsetZfromFace = oNewCavityCenter.ArrayData(2) - (oUtil.ChangeValueInInternalUnit(evaluateCircleDia(oCavData.OffsetDistance), LengthUnit))
        Else
            offsetZfromFace = oNewCavityCenter.ArrayData(2)
        End If
        ' Each box's Tag keeps a copy of the distance first shown in it.
        txtDistX.Tag = txtDistX.Text
        txtDistY.Tag = txtDistY.Text

        ' Transforming back leaves oNewCavityCenter in model coordinates when this method ends.
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)
        '8302================================================================================================================================

        Try
            ' An ArgumentOutOfRangeException here leads to a check of whether the wrong face was
            ' picked; other exceptions show their message, set False and let setup go on.
            InitilizeScrolBars()
        Catch ex As ArgumentOutOfRangeException
            Dim bAreNotCoplanarEdges As Boolean
            Dim strFacenotFound As String
            strFacenotFound = resManager.GetString("Incorrectfacefound") + resManager.GetString("Thisproblemnormallyoccurswhenastampingtextcutsthemanifoldedges") + vbCrLf + resManager.GetString("Pleaseresolvetheissueandtryagain")
            bAreNotCoplanarEdges = True
            Try
                Dim dBox As Object
                Dim dCalc1 As Double
                ' GetBox gives two corners as x1,y1,z1,x2,y2,z2, and the largest axis extent is
                ' kept. For example, a face spanning 0.1 in X and less in Y and Z gives 0.1.
                dBox = oface.GetBox
                dCalc1 = Math.Abs(dBox(0) - dBox(3))
                If Math.Abs(dBox(1) - dBox(4)) > dCalc1 Then
                    dCalc1 = Math.Abs(dBox(1) - dBox(4))
                End If
                If Math.Abs(dBox(2) - dBox(5)) > dCalc1 Then
                    dCalc1 = Math.Abs(dBox(2) - dBox(5))
                End If

                ' A face whose largest extent is over 0.06 skips the emboss check and shows no
                ' message.
                If dCalc1 > 0.06 Then
                    bAreNotCoplanarEdges = False
                    GoTo skip1
                End If

                Dim edEdge As Edge

                Dim edGe As Object
                Dim face1 As Face2
                Dim face2 As Face2

                ' Counts the face's edges where either adjacent face belongs to an Emboss feature;
                ' fewer than two such edges clear the flag.
                edGe = oface.GetEdges()
                Dim nCount As Integer
                nCount = 0
                For Each edEdge In edGe
                    edEdge.IGetTwoAdjacentFaces2(face1, face2)
                    If LCase(face1.GetFeature.GetTypeName) = LCase("Emboss") Or LCase(face2.GetFeature.GetTypeName) = LCase("Emboss") Then
                        nCount = nCount + 1
                    End If
                Next
                If nCount < 2 Then
                    bAreNotCoplanarEdges = False
                End If
skip1:
            Catch ex1 As Exception
            End Try

            ' The flag stays True if the box and edge checks find nothing that clears it, or if
            ' any exception occurs inside them. In that case the message is shown, the form closes
            ' and False is returned. Otherwise setup goes on.
            If bAreNotCoplanarEdges Then
                MsgBox(strFacenotFound, MsgBoxStyle.Critical, "MDTools")
            End If

            If bAreNotCoplanarEdges Then
                Me.Close()
            End If

            If bAreNotCoplanarEdges Then
                bResult = False
                GoTo cleanup
            End If
        Catch ex As Exception
            bResult = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        bRequiredUpdate = False
        '===================================================================================================================================
        If oCavData.IsFootPrint Then
            Try

                Dim LayoutVar As New LayoutVariables(Nothing, Nothing) '#replacedfunction : Replaced 'makehighlight(oFp)' function
                LayoutVar.HighLightCavity(swApp, oCavData.swFeature, True)
                LayoutVar = Nothing
            Catch ex As Exception

            End Try

            ' When the footprint ID equals the cavity's own ID, this cavity supplies the footprint
            ' data itself. Otherwise the parent is read into oCav and prepared separately, and
            ' either failure stops with bInvalidFootprint set.
            If oCavData.FootPrintID = oCavData.CavityID Then
                '#Function Modified : Replaced function 'PopulateFPDataNew' with 'PopulateFPDataNewV2'
                PopulateFPDataNewV2(swApp, partDoc, oCavData, FPdatastruct1, LengthUnit, oSuppressedCavColl, False, False)
                CopyDataInStructureFromCavity(oCavData, currentFPDataStruct, False, True)
                If oCavData.IsVirtual Or oCavData.IsAdvanceHoleCavity Then
                    ' Only virtual or advance-hole cavities overwrite the envelope angle with the
                    ' footprint rotation angle.
                    currentFPDataStruct.FPEnvelopeAngle = oCavData.GetFootprintRotationAngle
                End If
            Else
                If Not oCavData.GetFootPrintParentCavity(oCav) Then
                    oCavData = Nothing 'Traz289B
                    bResult = False
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    bInvalidFootprint = True
                    GoTo cleanup
                End If

                Dim oParentCavity As New CavityData(swApp, oCav, partDoc, LengthUnit)
                If Not oParentCavity.PrepareCavityForRead Then
                    bResult = False
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    bInvalidFootprint = True
                    GoTo cleanup
                End If
                oParentCavity.GetParentCavityCenterPoint(swApp, oParentCavCenterPoint)
                '#Function Modified : Replaced function 'PopulateFPDataNew' with 'PopulateFPDataNewV2'
                PopulateFPDataNewV2(swApp, partDoc, oParentCavity, FPdatastruct1, LengthUnit, oSuppressedCavColl, False, False)
                CopyDataInStructureFromCavity(oParentCavity, currentFPDataStruct, False, True)
                If oCavData.IsVirtual Or oCavData.IsAdvanceHoleCavity Then
                    currentFPDataStruct.FPEnvelopeAngle = oParentCavity.GetFootprintRotationAngle
                End If
                oParentCavity = Nothing
            End If
            '---
            If Not oGraphics Is Nothing Then
                ' Any earlier preview is cleaned up before a new one is created, so graphics from
                ' a previous activation are not left behind.
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            '--- Need to create FP graphics with the data read from struct through PopulatefpdataNew
            oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)

            ' Footprint graphics are drawn from the two filled structures, placed with the parent
            ' centre and the cavity face.
            oGraphics.CreateGraphicsFromData(Nothing, currentFPDataStruct, FPdatastruct1, oParentCavCenterPoint, oface, False, False)
            oGraphics.showGraphics()
            FPdatastruct1 = Nothing
            currentFPDataStruct = Nothing
        Else
            If Not oGraphics Is Nothing Then
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            If oGraphics Is Nothing Then
                oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)
            End If


            ' Slots use their own preview. Sun cavities are built and moved with display updates
            ' switched off, and the text boxes are then set back to the 5-decimal values.
            If oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
                DrawSlotPreviewGraphics(oCavityCenter)
            Else
                If oCavData.IsSunCavity = False Then
                    oGraphics.CreateGraphicsFromData(oCavData, Nothing, Nothing, Nothing, Nothing, False, False)
                    oGraphics.showGraphics()
                Else

                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    Try
                        oGraphics.CreateGraphicsFromData(oCavData, Nothing, Nothing, Nothing, Nothing, False, False)
                        changeCavityLocation(False, False, False, True)
                        txtDistX.Text = strMoveXdistance
                        txtDistY.Text = strMoveYdistance
                    Catch ex As Exception
                    End Try
                    ' Runs even if building the preview fails, because the exception above is
                    ' swallowed, so the view is always switched back on and redrawn.
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    partDoc.GraphicsRedraw2()
                End If
            End If
        End If
        ' Resets the shared origin index to 0 before the manipulator is created.
        EnumAndConst.nOriginIndex = 0
        DoCPURelax()

        '-----------------------------------------------------
        Dim oCavCenter As MathPoint
        Dim daryCavCenter(2) As Double

        ' The manipulator centre is chosen the same way as the first centre: on the face for sun
        ' cavities, in model coordinates otherwise.
        If oCavData.IsSunCavity Then
            oCavCenter = oCavData.getCavityCenterPointOnFace(swMathUtil)
        Else
            oCavData.CavityCenterModelCord(oCavCenter)
        End If
        daryCavCenter(0) = oCavCenter.ArrayData(0)
        daryCavCenter(1) = oCavCenter.ArrayData(1)
        daryCavCenter(2) = oCavCenter.ArrayData(2)


        If Not oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
            Dim oNewPtModel As MathPoint
            ' Copying the coordinates into an array gives a second point at the same place, so the
            ' manipulator gets two separate point objects.
            oNewPtModel = swMathUtil.CreatePoint(daryCavCenter)

            CreateManipulator(swApp, partDoc, oCavCenter, oNewPtModel, LengthUnit)
            oNewPtModel = Nothing
        End If

        '-----------------------------------------------------
        If oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
            ' bFlag is cleared while the boxes are written and set again afterwards. For slots,
            ' the absolute boxes are zero and the incremental boxes hold the offset from the
            ' parent centre.
            bFlag = False
            txtDistX.Text = 0
            txtDistY.Text = 0
            txtIncDistX.Text = Math.Round(CDbl(strMoveXdistance), 5)
            txtIncDistY.Text = Math.Round(CDbl(strMoveYdistance), 5)
            bFlag = True
        Else
            txtDistX.Text = strMoveXdistance
            txtDistY.Text = strMoveYdistance
        End If
        '-----------------------------------------------------
cleanup:
        ' Every exit path, including the early rejections, comes through here.
        Return bResult 'CopyActivate
    End Function
#End Region
End Class
