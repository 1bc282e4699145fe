' Builds an angular-connection cavity on a chosen face at a point, either as a virtual footprint
' when the part is in virtual mode or as a real cavity feature that is then coloured and logged as
' a part change. CreatePlaneAngularConnection locks the part and turns off tree and graphics
' updates before inserting, and restores them on both its failure and normal paths.
' ExtractCavityData converts a cavity structure's 13 circle rows into internal units and builds
' per-port start, end and index rows sorted by end depth. The AddRelationOfType overloads and
' CreateRadialDimension add sketch relations and a radial dimension through the shared document
' and managers.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swpublished
Imports VESTCavityBrowser975
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports System.Windows.Forms
Imports VESTNetColor975.NetColor
Imports VestLocalization.ResManager
Imports VESTAssyEnvelope975.CommonFunctions
Imports VESTReadCavityData975.Extensions
Imports VESTReadCavityData975.Extensions.classes
Imports VESTCavityStructure975
Imports VESTReadCavityData975
Imports VESTReadCavityData975.CCavityStructs
Imports VESTCavityBrowser975.CAssemblyNodeInfos
Imports VESTReadCavityData975.DrawingAnnotations
Imports VESTCavityGraphics975
Imports System.Drawing
Imports VESTCreateSlot975
Imports VESTEmbossText975
Imports VESTDRC975
Imports NorveTro.MOrificePlug
Imports System.Math
Imports VESTManifold975
Partial Public Class CavityByRevolution
#Region "Class Variables and Properties"

#End Region

#Region "Waveguide angular Connection"

    ''' <summary>
    ''' The ByRef angle arguments are only read here; they are copied into the cavity structure, and
    ''' the defaults of 0 are used when the caller omits them.
    ''' </summary>
    Private Sub CreatePlaneAngularConnection(ByVal oCavity As Cavity, ByRef oface As Face2, _
                                                 ByRef oPoint As MathPoint, Optional ByRef dAngleBeta As Double = 0, _
                                                 Optional ByRef dAngleAlpha As Double = 0)

        ' With errors resumed, a failing call is skipped and the restore steps further down still
        ' run, so the part is not left locked with updates disabled.
        On Error Resume Next
        ' These checks return before Lock, so there is no document state to restore on these
        ' exits.
        If oface Is Nothing Then
            Return
        End If
        If oPoint Is Nothing Then
            Return
        End If
        Dim oCCavity As New CCavityStructure
        CopyDataInStructure(oCavity, oCCavity, False, True)
        oCCavity.AngleAlpha = dAngleAlpha
        oCCavity.AngleBeta = dAngleBeta
        ' Port 1 takes its net name from strP1NetName.
        oCCavity.SetPortNetName(1, strP1NetName)
        ' Each Lock is matched by an UnLock on both exits below.
        partDoc.Lock()
        Dim swFeatureManager As FeatureManager = partDoc.FeatureManager
        Dim IsVirtualFootprint As Boolean = LayoutVariables.IsVirtualMode(swApp, partDoc, False)
        If IsVirtualFootprint Then
            ' An undo object is started only in virtual mode.
            partDoc.Extension.StartRecordingUndoObject()
        End If
        ' Feature-tree and graphics updates stay off during insertion; both exit paths switch them
        ' back on in the reverse direction.
        oModelView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        swFeatureManager.EnableFeatureTree = False
        swFeatureManager.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False
        If IsVirtualFootprint Then
            mdlCutOrCopyAndPasteCavity.changePortInformation(oCCavity)
            oCCavity.ComponentID = strComponentFootprintID
            Dim objvirtualFtpFt As New VESTVirtualFeature975.VirtualFootprint(swApp, partDoc, LengthUnit, oCCavity, Nothing)
            If objvirtualFtpFt IsNot Nothing Then
                objvirtualFtpFt.ComponetID = strComponentFootprintID
                objvirtualFtpFt.InsertCavity(oface, oPoint, 0, True, True)
            End If
            objvirtualFtpFt = Nothing
        Else
            CreateAxisPlanes()
            ' The attribute name is "Att", the footprint ID, a dash and the port application name,
            ' e.g. ID "F1" with application "P" gives "AttF1-P".
            Attname = "Att" & strComponentFootprintID & "-" & oCCavity.PortApplicationName
            ' On failure the display settings are restored and the method returns without the
            ' rebuild and redraw.
            If CreateCavityFromStructureData(oface, oPoint, oCCavity, strComponentFootprintID, Attname, Nothing, False, Nothing, _
                                             "", False) = False Then
                swFeatureManager.EnableFeatureTree = True
                swFeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AngularConnection"))
                partDoc.UnLock()
                Return
            End If
            ' The new feature is looked up by the same "ID-application" name used for the
            ' attribute (without "Att"), and is kept in AngleHoleFeature.
            Dim dOrificeFeature As Feature = CObj(partDoc).FeatureByName(strComponentFootprintID & "-" & oCCavity.PortApplicationName)
            AngleHoleFeature = dOrificeFeature
            Dim ColorCavity As New VESTColorCavity975.Coloring(swApp, partDoc, LengthUnit)
            ColorCavity.ColorCavityWithCavityObject(dOrificeFeature, "", Nothing, Nothing, True)
            ColorCavity = Nothing
            ' Records that the part's data changed, only on the non-virtual path.
            StoreChangeIdentifier(swApp, partDoc, eChangeInPart.ePartDataChanged, False, False, False, False, False, False, False, False)
        End If
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        swFeatureManager.EnableFeatureTree = True
        swFeatureManager.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AngularConnection"))
        partDoc.UnLock()
        ' Rebuild and redraw happen after UnLock and only on the normal path.
        partDoc.EditRebuild3()
        partDoc.GraphicsRedraw2()
        oCCavity = Nothing
        swFeatureManager = Nothing
        ' The error is cleared so a skipped failure does not reach the caller through Err.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' dCavityData needs 13 rows of three columns (diameter, depth, angle); dPortData rows 1 to
    ''' NumberOfPorts get start, end and original port number.
    ''' </summary>
    Private Sub ExtractCavityData(ByRef oCavityStruct As CCavityStructure, _
                                            ByRef dCavityData As Object, ByRef dPortData As Object, _
                                            ByRef NumberOfPorts As Int16, ByRef BottomPortIndex As Int16)


        Dim sCavityType As String = oCavityStruct.CavityType
        Dim dBottomPlaneDistance As Double
        Dim dSketchOffset As Double

        Dim i, j As Int16
        Dim Radius As Double
        Dim NewInsertionDepth As Double
        ' Angles are converted with degrees as the source unit; the Tan call below works in
        ' radians.
        For J = 0 To 12
            dCavityData(J, 0) = utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.GetCircleDia(J)), _
                                                          LengthUnit)
            dCavityData(J, 1) = utility.ChangeValueInInternalUnit(evaluateCircleDia(oCavityStruct.GetCircleDepth(J)), _
                                                          LengthUnit)
            dCavityData(J, 2) = utility.ChangeValueInInternalUnitAngle( _
                evaluateCircleDia(oCavityStruct.GetCircleAngle(J)), swAngleUnit_e.swDEGREES)
        Next

        ' Row 0's depth is the bottom plane distance; rows 1 to 11 with a non-zero diameter are
        ' shifted by it, e.g. bottom 0.01 and row depth 0.005 become 0.015, while row 12 is not
        ' shifted.
        dBottomPlaneDistance = dCavityData(0, 1)
        For J = 1 To 11
            If Not dCavityData(J, 0) = 0 Then
                dCavityData(J, 1) = dCavityData(J, 1) + dBottomPlaneDistance
            End If
        Next

        ' Scans down from row 12, leaving J on the last row whose diameter is not zero.
        For J = 12 To 0 Step -1
            If dCavityData(J, 0) = 0 Then
            Else
                Exit For
            End If
        Next

        ' At exactly PI/2 the offset is the row depth; otherwise half the diameter over the
        ' angle's tangent is added, e.g. depth 0.02, diameter 0.01, angle PI/4 gives 0.02 + 0.005
        ' = 0.025.
        If dCavityData(J, 2) = (PI / 2) Then
            dSketchOffset = dCavityData(J, 1)
        Else
            dSketchOffset = dCavityData(J, 1) + dCavityData(J, 0) / (2 * Tan(dCavityData(J, 2)))
        End If

        If UCaseN(sCavityType) = "CV" Then
            NumberOfPorts = oCavityStruct.NumberofPorts

            ' A port with a diameter spans depth minus to depth plus radius (depth 5, diameter 2
            ' gives 4 to 6 before conversion, plus the bottom distance); a port without one runs
            ' from its depth to the sketch offset and becomes BottomPortIndex, the last such port
            ' winning.
            For I = 1 To NumberOfPorts
                If Not oCavityStruct.GetPortDiameter(I) = "" Then
                    Radius = evaluateCircleDia(oCavityStruct.GetPortDiameter(I)) / 2
                Else
                    Radius = 0
                End If
                'InsertionDepth is the Bottom end of the port local cvsketch(not cavity sketch)
                If Not Radius = 0 Then
                    dPortData(I, 0) = dBottomPlaneDistance + _
                        utility.ChangeValueInInternalUnit(oCavityStruct.GetPortDepth(I) - Radius, LengthUnit)
                    dPortData(I, 1) = dBottomPlaneDistance + _
                        utility.ChangeValueInInternalUnit(oCavityStruct.GetPortDepth(I) + Radius, LengthUnit)
                Else
                    dPortData(I, 0) = dBottomPlaneDistance + _
                        utility.ChangeValueInInternalUnit(oCavityStruct.GetPortDepth(I), LengthUnit)
                    dPortData(I, 1) = dSketchOffset
                    BottomPortIndex = I
                End If
                ' The original port number is stored so it survives the sort.
                dPortData(I, 2) = I
            Next

            ' Exchange sort ascending by end depth, swapping all three columns together;
            ' BottomPortIndex keeps the original number, not the sorted position.
            For I = 1 To NumberOfPorts
                For J = I + 1 To NumberOfPorts
                    If dPortData(I, 1) > dPortData(J, 1) Then
                        NewInsertionDepth = dPortData(I, 1)
                        dPortData(I, 1) = dPortData(J, 1)
                        dPortData(J, 1) = NewInsertionDepth
                        NewInsertionDepth = dPortData(I, 2)
                        dPortData(I, 2) = dPortData(J, 2)
                        dPortData(J, 2) = NewInsertionDepth
                        NewInsertionDepth = dPortData(I, 0)
                        dPortData(I, 0) = dPortData(J, 0)
                        dPortData(J, 0) = NewInsertionDepth
                    End If
                Next
            Next
        ElseIf UCaseN(sCavityType) = "PORT" Then
            ' An empty insertion depth is treated as 0; a computed start of exactly zero is
            ' replaced by 0.0001. Cavity types other than CV and PORT leave the port outputs
            ' untouched.
            NumberOfPorts = 1

            'InsertionDepth is the Top end of the port local cvsketch(not cavity sketch)
            dPortData(1, 0) = dBottomPlaneDistance + _
                utility.ChangeValueInInternalUnit(IIf(Not oCavityStruct.InsertionDepth = "", _
                                              oCavityStruct.InsertionDepth, 0), LengthUnit)

            If dPortData(1, 0) = 0 Then
                dPortData(1, 0) = 0.0001
            End If
            dPortData(1, 1) = dSketchOffset
            dPortData(1, 2) = 1
            BottomPortIndex = 1
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Each array overload packs the two entities into a two-element array and returns whatever
    ''' swSketchRelMan.AddRelation gives back.
    ''' </summary>
    Public Function AddRelationOfType(ByVal oObject1 As SketchPoint, ByVal oObject2 As SketchPoint, ByVal swrelationtype As swConstraintType_e) As SketchRelation
        Dim v_entities As SketchPoint() = New SketchPoint(1) {}
        v_entities(0) = oObject1
        v_entities(1) = oObject2
        Return swSketchRelMan.AddRelation(v_entities, swrelationtype)
    End Function
    Public Function AddRelationOfType(ByVal oObject1 As SketchSegment, ByVal oObject2 As SketchSegment, ByVal swrelationtype As swConstraintType_e) As SketchRelation
        Dim v_entities As SketchSegment() = New SketchSegment(1) {}
        v_entities(0) = oObject1
        v_entities(1) = oObject2
        Return swSketchRelMan.AddRelation(v_entities, swrelationtype)
    End Function
    ''' <summary>
    ''' Uses selection instead of the relation manager: the axis is selected first, then the segment
    ''' is appended. Only PARALLEL adds a constraint; any other type leaves both selected.
    ''' </summary>
    Public Sub AddRelationOfType(ByVal oObject1 As RefAxis, ByVal oObject2 As SketchSegment, ByVal swrelationtype As swConstraintType_e)

        Dim Feature As Feature = oObject1
        Feature.Select2(False, 0)

        oObject2.Select(True)

        Select Case swrelationtype
            Case swConstraintType_e.swConstraintType_PARALLEL
                partDoc.SketchAddConstraints("sgPARALLEL")
        End Select

    End Sub
    ''' <summary>
    ''' Late-bound overload for entity pairs that match none of the typed overloads.
    ''' </summary>
    Public Function AddRelationOfType(ByVal oObject1 As Object, ByVal oObject2 As Object, ByVal swrelationtype As swConstraintType_e) As SketchRelation
        Dim v_entities As Object() = New Object(1) {}
        v_entities(0) = oObject1
        v_entities(1) = oObject2
        Return swSketchRelMan.AddRelation(v_entities, swrelationtype)
    End Function
    ''' <summary>
    ''' Returns the new DisplayDimension, or Nothing when it could not be created or an exception
    ''' came first.
    ''' </summary>
    Private Function CreateRadialDimension(ByVal oModelDoc As ModelDoc2, _
                        ByVal oArc As SketchSegment, _
                        ByVal DimX As Double, _
                        ByVal DimY As Double, _
                        ByVal DimZ As Double, _
                        ByVal sketchToModeltransform As MathTransform _
                            )

        Dim oDispDim As DisplayDimension
        Dim oAnnotation As Annotation
        Dim boolstatus As Boolean
        Dim textFormat As TextFormat
        Dim Pt As MathPoint
        Dim dArr() As Double

        Try
            'Create a new display dimension object on the model
            ReDim dArr(2)
            'Use the center model coordinates for text placement
            dArr(0) = DimX
            dArr(1) = DimY
            dArr(2) = DimZ

            ' The text position is given in sketch coordinates and moved into model space with the
            ' supplied transform.
            Pt = swMathUtil.CreatePoint(dArr)

            'convert it from the sketch space to the model space
            Pt = Pt.MultiplyTransform(sketchToModeltransform)

            'Add Radial Dimension constraint
            boolstatus = oArc.Select4(False, swSelData)
            oDispDim = oModelDoc.AddRadialDimension2(Pt.ArrayData(0), Pt.ArrayData(1), Pt.ArrayData(2))
            ' Lets pending window messages run before the dimension is read.
            Application.DoEvents()
            'make sure that the dimension was created successfully
            If oDispDim IsNot Nothing Then
                'Get the annotation object from the display dimension object
                oAnnotation = oDispDim.GetAnnotation

                'Change the text height of the dimension
                textFormat = oAnnotation.GetTextFormat(oAnnotation.GetTextFormatCount - 1)
                ' Only the last text format is changed to 10 points.
                textFormat.CharHeightInPts = 10
                boolstatus = oAnnotation.SetTextFormat(oAnnotation.GetTextFormatCount - 1, False, textFormat)
                CreateRadialDimension = oDispDim
            End If
            'Clear the arc selection
            boolstatus = oArc.DeSelect
            oDispDim = Nothing
            oAnnotation = Nothing
            textFormat = Nothing
            Pt = Nothing
        Catch ex As Exception
        End Try
    End Function
End Class
