' Builds and updates cavity features in a SolidWorks part, and provides the geometry helpers they
' use. The added-operation overloads copy up to twelve numbered operation slots, plus orifice
' data, from a CCavityStructure into a CavityData. InsertAngularConnectionHole checks the session,
' fills a plain-drill Cavity and passes it to CreatePlaneAngularConnection. The helpers share
' class state with the rest of CavityByRevolution: swApp, partDoc, swMathUtil, swSelData,
' swDisplayDimension and the port/footprint string fields.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro.EnumAndConst
Imports VESTCavityStructure975
Imports VestLocalization
Imports VESTReadCavityData975.Extensions.classes
Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Builds a fresh CavityData from the active document and LengthUnit, and copies the operations
    ''' only when PrepareCavityForRead succeeds. Slots 1 to 12 are read; a slot whose StepIndex is
    ''' -1 is skipped, and every other slot is passed to AddOperation with False.
    ''' </summary>
    Private Sub UpdateAddedOperations(ByVal oFeature As Feature, ByVal oStructure As CCavityStructure)
        Dim tmpCavitydata As CavityData
        tmpCavitydata = New CavityData(swApp, oFeature, swApp.ActiveDoc, LengthUnit)

        If tmpCavitydata.PrepareCavityForRead Then
            For i = 1 To 12
                Dim addedOperation As CCavityStructure.AddedOperation = oStructure.GetAddedOperation(i)
                If addedOperation.StepIndex <> -1 Then
                    tmpCavitydata.AddOperation(oStructure.GetAddedOperation(i), False)
                End If
            Next
            tmpCavitydata.AddedOrificeData = oStructure.AddedOrificeData
        End If

    End Sub
    ''' <summary>
    ''' Does the same copy as the Feature overload onto a caller-supplied CavityData, with no
    ''' PrepareCavityForRead step, so the caller must have prepared it.
    ''' </summary>
    Private Sub UpdateAddedOperations(ByVal tmpCavitydata As CavityData, ByVal oStructure As CCavityStructure)
        For i = 1 To 12
            Dim addedOperation As CCavityStructure.AddedOperation = oStructure.GetAddedOperation(i)
            If addedOperation.StepIndex <> -1 Then
                tmpCavitydata.AddOperation(oStructure.GetAddedOperation(i), False)
            End If
        Next
        tmpCavitydata.AddedOrificeData = oStructure.AddedOrificeData
    End Sub

    ''' <summary>
    ''' Matches on both type name and feature name, compared through UCaseN so case does not matter.
    ''' Any exception is swallowed before a match is found, so the function then returns the initial
    ''' False.
    ''' </summary>
    Public Function FeatureExistinCollection(ByVal feat As Feature, ByVal featColl() As Feature) As Boolean
        Try
            FeatureExistinCollection = False
            For cnt = LBound(featColl) To UBound(featColl)
                If UCaseN(feat.GetTypeName) = UCaseN(featColl(cnt).GetTypeName) Then
                    If UCaseN(feat.Name) = UCaseN(featColl(cnt).Name) Then
                        FeatureExistinCollection = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Dimensions the angle between two sketch lines. The placement point is the midpoint between
    ''' the end of ol1 and the start of ol2, at sketch z 0. For example, (0.01, 0) and (0, 0.02)
    ''' give (0.005, 0.01, 0), which is then mapped into model space. It returns Nothing after
    ''' showing a message if any call fails.
    ''' </summary>
    Private Function CreateAngularDimension(ByVal ol1 As SketchSegment, ByVal ol2 As SketchSegment, ByRef osketchToModelTransform As MathTransform) As Dimension
        Try
            Dim array(0 To 2) As Double
            Dim bRet As Boolean
            Dim swAnn As Annotation
            Dim swDimTextFormat As TextFormat
            Dim oP1, oP2 As SketchPoint

            oP1 = CObj(ol1).GetEndPoint2
            oP2 = CObj(ol2).GetStartPoint2

            ' The second Select4 appends to the selection (True), so AddDimension2 sees both lines
            ' selected together.
            bRet = ol1.Select4(False, swSelData)
            bRet = ol2.Select4(True, swSelData)
            array(0) = (oP1.X + oP2.X) / 2
            array(1) = (oP1.Y + oP2.Y) / 2
            array(2) = 0

            Dim oPoint As MathPoint = swMathUtil.CreatePoint(array)
            oPoint = oPoint.MultiplyTransform(osketchToModelTransform)
            swDisplayDimension = swApp.ActiveDoc.AddDimension2(oPoint.ArrayData(0), oPoint.ArrayData(1), oPoint.ArrayData(2))
            swAnn = swDisplayDimension.GetAnnotation

            ' Only the last text format of the annotation is changed, to 10 pt.
            swDimTextFormat = swAnn.GetTextFormat(swAnn.GetTextFormatCount - 1)
            swDimTextFormat.CharHeightInPts = 10
            bRet = swAnn.SetTextFormat(swAnn.GetTextFormatCount - 1, False, swDimTextFormat)


            CreateAngularDimension = swDisplayDimension.GetDimension
            swAnn = Nothing
            ol1.DeSelect()
            ol2.DeSelect()
            swDimTextFormat = Nothing
            oP1 = Nothing
            oPoint = Nothing
            oP2 = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, , "CreateAngularDimension")
        End Try
    End Function
    ''' <summary>
    ''' When the data comes from XML, the feature takes the component ID alone; otherwise it takes
    ''' ID-portname, so "C1" and "DH" give "C1-DH". A failed rename is caught by On Error Resume
    ''' Next and reported as False through Err.Number.
    ''' </summary>
    Public Function NameCavity(ByRef strCompId As String, ByRef strPortAppName As String, ByRef oCav As Feature, ByRef IsDataFromXML As Boolean) As Boolean
        On Error Resume Next
        Dim errnumber As Short
        errnumber = 0
        If IsDataFromXML Then
            oCav.Name = strCompId
        Else
            oCav.Name = strCompId + "-" + strPortAppName
        End If
        If Err.Number <> errnumber Then
            NameCavity = False
            Exit Function
        Else
            NameCavity = True
        End If
    End Function

    Public Function IsPointsEqual(ByRef oPoint1 As MathPoint, ByRef oPoint2 As MathPoint) As Boolean
        ' Each coordinate must differ by less than 0.0001; otherwise the function keeps its
        ' default False. And does not short-circuit, so all three comparisons run.
        If Math.Abs(oPoint1.ArrayData(0) - oPoint2.ArrayData(0)) < 0.0001 And Math.Abs(oPoint1.ArrayData(1) - oPoint2.ArrayData(1)) < 0.0001 And Math.Abs(oPoint1.ArrayData(2) - oPoint2.ArrayData(2)) < 0.0001 Then
            IsPointsEqual = True
        End If
    End Function

    ''' <summary>
    ''' The radius shrinks by the horizontal run of an angled step, height × tan(angle), with the
    ''' angle in radians. For example, stepRad 5, height 2 and π/4 give 5 - 2 = 3. Near π/2, where
    ''' the cosine is under 1e-6, the tangent blows up, so the next step's radius is returned
    ''' instead.
    ''' </summary>
    Private Function GetRadius(ByRef dStepRad As Double, ByRef dAngHeight As Double, ByRef dStepAngle As Double, ByRef dNextStepRad As Double) As Double
        Dim dHorizontalLength As Double
        If Math.Abs(Math.Cos(dStepAngle)) < 0.000001 Then
            GetRadius = dNextStepRad
        Else
            dHorizontalLength = dAngHeight * Math.Sin(dStepAngle) / Math.Cos(dStepAngle)
            GetRadius = dStepRad - dHorizontalLength
        End If
    End Function

    ''' <summary>
    ''' Every early exit and any runtime error (through errhand) returns the default False; only a
    ''' completed call to CreatePlaneAngularConnection returns True.
    ''' </summary>
    Public Function InsertAngularConnectionHole(ByRef FaceObj As Face2, ByRef oPoint As MathPoint, ByVal drillDia As Double, ByVal drillDepth As Double, ByVal drillAngle As Double, ByVal AlphaAngle As Double, ByVal BetaAngle As Double, ByVal strFootPrintName As String, ByVal Port1Name As String, ByVal Port1NetName As String) As Boolean
        On Error GoTo errhand
        ' These fields are assigned before validation, so they keep the new values even when the
        ' command then aborts.
        strP1Name = Port1Name
        strP1NetName = Port1NetName
        strComponentFootprintID = strFootPrintName

        If swApp Is Nothing Then
            MsgBox(resManager.GetString("FirstSetTheSolidworksApplicationObjectThenCallThisMethod"), vbCritical + vbOKOnly, "MDTools")
            Exit Function
        End If
        If TypeOf (partDoc) Is IPartDoc Then
        Else
            MsgBox(resManager.GetString("ThisCommandIsOnlyApplicableToPartDocument"), vbCritical + vbOKOnly, "MDTools")
            Exit Function
        End If
        If partDoc Is Nothing Then
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), vbCritical + vbOKOnly, "MDTools")
            Exit Function
        End If

        If CheckDuplicateCompID(swApp, strFootPrintName) Then
            MsgBox(resManager.GetString("CavityIdAlreadyExists") & " " & _
                  resManager.GetString("EnterADifferentCavityId"), _
                  vbInformation + vbOKOnly, "MDTools")
            Exit Function
        End If

        Dim oCavity As VESTManifold975.Cavity
        oCavity = New VESTManifold975.Cavity()

        ' Index 0 holds the single drill step; values are rounded to 6 decimals.
        oCavity.SetCircleDia(0, Math.Round(drillDia, 6))
        oCavity.SetCircleDepth(0, Math.Round(drillDepth, 6))
        oCavity.SetCircleAngle(0, Math.Round(drillAngle, 6))

        oCavity.FootPrintOEMName = "PlainDrill"
        oCavity.CavityType = "DH"

        oCavity.MachineOperation1 = "DRILL"
        oCavity.MachineTool1 = ""
        oCavity.MachineDia1 = "$STEP0"
        oCavity.MachineDepth1 = "$STEP0"

        oCavity.PortApplicationName = "DH"

        oCavity.IsDimensionedFromThisCav = True
        ' BetaAngle is passed before AlphaAngle, so the order must match
        ' CreatePlaneAngularConnection's parameters.
        CreatePlaneAngularConnection(oCavity, FaceObj, oPoint, BetaAngle, AlphaAngle)

        Return True
errhand:
        Err.Clear()
    End Function

    'used to get the point for sketch having perpendicular to selected face.
    Public Function GetPointPerToFace(ByVal oStartPoint As MathPoint, ByVal oNormVect As MathVector, ByRef dLength As Double) As MathPoint
        ' The result is the start point moved one unit along the normalised normal, so start (1,
        ' 2, 3) and normal (0, 0, 5) give (1, 2, 4).
        Dim oUnitVect As MathVector
        oUnitVect = oNormVect.Normalise()
        Dim oMoveVect As MathVector
        oMoveVect = swMathUtil.CreateVector(oStartPoint.ArrayData)
        oMoveVect = oMoveVect.Add(oUnitVect)
        GetPointPerToFace = oMoveVect.ConvertToPoint()
        oUnitVect = Nothing
        oMoveVect = Nothing
    End Function
    'Used to determine which axis to project based on sketch plane to get profile orientation angle 
    Public Function AxisToProject(ByVal oPlSketch As Sketch) As String
        Dim oStartPoint As MathPoint
        Dim oEndPoint As MathPoint
        Dim oProjPoint As MathPoint
        Dim array(2) As Double

        ' Despite the variable name, this holds ModelToSketchTransform; its inverse maps the
        ' sketch origin into model space.
        Dim osketchtomodel As MathTransform = oPlSketch.ModelToSketchTransform
        array(0) = 0
        array(1) = 0
        array(2) = 0

        oStartPoint = swMathUtil.CreatePoint(array)
        oEndPoint = oStartPoint.MultiplyTransform(osketchtomodel.Inverse())
        ' Offsets the model-space origin by 1 along one model axis, maps that point back into
        ' sketch space, and tests whether it lands on the sketch x axis (|x| > 0.0001, |y| <
        ' 1e-7). Axes are tried in the order X, Y, Z, and each offset is undone before the next.
        ' For example, a sketch lying on model XY with aligned axes yields "X". If no axis
        ' qualifies, the result is Nothing.
        array(0) = oEndPoint.ArrayData(0) + 1
        array(1) = oEndPoint.ArrayData(1)
        array(2) = oEndPoint.ArrayData(2)
        oEndPoint.ArrayData = array
        array(0) = array(0) - 1

        oProjPoint = oEndPoint.MultiplyTransform(osketchtomodel)
        If Math.Abs(oProjPoint.ArrayData(0)) > 0.0001 And Math.Abs(oProjPoint.ArrayData(1)) < 0.0000001 Then
            AxisToProject = "X"
            oEndPoint = Nothing
            oStartPoint = Nothing
            osketchtomodel = Nothing
            oProjPoint = Nothing
        Else
            array(1) = array(1) + 1
            oEndPoint.ArrayData = array
            array(1) = array(1) - 1
            oProjPoint = oEndPoint.MultiplyTransform(osketchtomodel)
            If Math.Abs(oProjPoint.ArrayData(0)) > 0.0001 And Math.Abs(oProjPoint.ArrayData(1)) < 0.0000001 Then
                AxisToProject = "Y"
                oEndPoint = Nothing
                oStartPoint = Nothing
                osketchtomodel = Nothing
                oProjPoint = Nothing
            Else
                array(2) = array(2) + 1
                oEndPoint.ArrayData = array
                array(2) = array(2) - 1
                oProjPoint = oEndPoint.MultiplyTransform(osketchtomodel)
                If Math.Abs(oProjPoint.ArrayData(0)) > 0.0001 And Math.Abs(oProjPoint.ArrayData(1)) < 0.0000001 Then
                    AxisToProject = "Z"
                    oEndPoint = Nothing
                    oStartPoint = Nothing
                    osketchtomodel = Nothing
                    oProjPoint = Nothing
                Else
                    oProjPoint = Nothing
                    oEndPoint = Nothing
                    oStartPoint = Nothing
                    osketchtomodel = Nothing
                End If
            End If
        End If
    End Function
End Class
