Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VEST.MDTools.Extensions
Imports System.Windows.Media
Imports MD.Tools.DBUtility.DModule


Partial Public Class CavityByRevolution

    
    ' Note:
    ' This class should only be used by VestMDTools.dll
    ' This is a genric mutator class that is used to modify or create a geometry by revolution (cylinder, sphere and radially symetric cone)

    ' Note: Toolkit defines two types of Sketch Datum points; Vertical Point, Horizontal Point
    'Arbitrary points are not suitable for constraints


    ''' <summary>
    ''' Returns True only when PortEnd lies strictly between CylinderDepth and TotalStepDepth and is
    ''' not within IsTendsToZero of either one. For example, with depths 10 and 20, a PortEnd of 15
    ''' gives True, while 10 or 20 give False. If TotalStepDepth is not greater than CylinderDepth,
    ''' the result is always False.
    ''' </summary>
    Private Function CheckPortExistsInBetwennStepAndEndInMiddleCone(ByVal CylinderDepth As Double, ByVal TotalStepDepth As Double, ByVal PortEnd As Double) As Boolean
        If TotalStepDepth > CylinderDepth Then
            If Not IsTendsToZero(PortEnd - CylinderDepth) And Not IsTendsToZero(TotalStepDepth - PortEnd) Then
                'this is to avoid while we are creating offset hole on exsiting port applications
                If PortEnd > CylinderDepth And PortEnd < TotalStepDepth Then
                    Return True
                End If
            End If
        End If
        Return False

    End Function
    

    ''' <summary>
    ''' InsertOffsetHole - Inserts the offset hole into the cavity base (call go3DGeomInsOffsetHole function)
    ''' </summary>
    ''' <param name="oOffsetHoleFormObj">The instance of the form so we can get the user inputs</param>
    ''' <param name="offsetHoleCavity">The data for the offset hole 'port' to insert as a structure</param>
    ''' <param name="oface">The face the offset hole is on</param>
    ''' <param name="oPoint">The insertion point of the offset hole cavity</param>
    ''' <param name="netName">The offset port netName to insert this cavity</param>
    ''' <param name="dAngleBeta">The angle in radians from the positive Z axis</param>
    ''' <param name="dAngleAlpha">The angle in radians from the positive X axis</param>
    ''' <remarks></remarks>
    Private Sub CreateOffsetHole(ByRef oOffsetHoleFormObj As FInsertOffsetHole, _
                                 ByRef offsetHoleCavity As VESTManifold975.Cavity, _
                                 ByRef oface As Face2, _
                                 ByRef oPoint As MathPoint, _
                                 ByVal netName As String, _
                                 Optional ByRef dAngleBeta As Double = 0, _
                                 Optional ByRef dAngleAlpha As Double = 0)


        Dim bHoleToBePlaced As Boolean
        Dim bUndoStarted As Boolean = False
        Dim oCavData As VESTCavityStructure975.CCavityStructure


        Try

            'Get component footprint ID
            strComponentFootprintID = Trim(oOffsetHoleFormObj.txtComponentID.Text)


            ' Create the interal data structure oCavData from the 'port' numbers provided.
            oCavData = New VESTCavityStructure975.CCavityStructure
            ' The port data is copied first, and the angles and net name are then written over it.
            CopyDataInStructure(offsetHoleCavity, oCavData, False, True)

            ' Now that we have created a basic structure add the new info.
            oCavData.AngleAlpha = dAngleAlpha ' angle from the positive X Axis.
            oCavData.AngleBeta = dAngleBeta ' angle from the positive Z Axis.
            oCavData.Port1NetName = netName


            ' Insert the cavity.
            partDoc.Extension.StartRecordingUndoObject()
            bUndoStarted = True
            oModelView.SuppressWaitCursorDuringRedraw = False


            ' Prevent the database from being automaticaly updated until we are done.
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)

            'block the screen from flickering
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            oModelView.EnableGraphicsUpdate = False


            'Create the Axis planes
            Call CreateAxisPlanes

            ' Only a positive AngleBeta takes the advance path. Zero or a negative angle is
            ' inserted as a normal hole.
            If oCavData.AngleBeta > 0 Then
                bHoleToBePlaced = True
            End If

            ' Insert the cavity into the mnaifold part.

            ' Note: Always pass VESTCavityVersion variable while communicating with dll's
            If CavityVersion > "5.0" Then
                'VESTCavity 5.0
                'Advance Footprint 
                If bHoleToBePlaced And Not oCavData.IsFootPrint Then

                    If Not CreateCavityFromStructureData(oface, oPoint, oCavData, strComponentFootprintID, _
                                                 "Att" & strComponentFootprintID & "-" & oCavData.PortApplicationName, _
                                                 Nothing, False, Nothing, "", False) Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
                        oCavData = Nothing
                        Exit Sub
                    End If
                Else
                    ' Normal Hole
                    If Not CreateCavityFromStructureDataHole(oface, oPoint, oCavData, strComponentFootprintID, _
                                                "Att" & strComponentFootprintID & "-" & oCavData.PortApplicationName, _
                                                Nothing, False, Nothing, "", False, False) Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
                        oCavData = Nothing
                        Exit Sub
                    End If
                End If
            Else
                If CavityVersion > "2.0" Then
                    'VESTCavity 4.0
                    If Not CreateCavityFromStructureData(oface, oPoint, oCavData, strComponentFootprintID, _
                                "Att" & strComponentFootprintID & "-" & oCavData.PortApplicationName, _
                                Nothing, False, Nothing, "", False) Then
                        partDoc.FeatureManager.EnableFeatureTree = True
                        partDoc.FeatureManager.EnableFeatureTreeWindow = True
                        oModelView.EnableGraphicsUpdate = True
                        partDoc.SetDisplayWhenAdded(True)
                        partDoc.SetAddToDB(False)
                        oModelView.SuppressWaitCursorDuringRedraw = True
                        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
                        oCavData = Nothing
                        Exit Sub
                    End If
                End If
            End If


            ' The new feature is looked up by the footprint ID and port application name. If no
            ' feature has that name, ConstrainCavity does nothing.
            If oOffsetHoleFormObj.chkISConstrained.CheckState = CheckState.Checked Then
                ' Get a handle on the new feature name.
                ConstrainCavity(Trim(strComponentFootprintID) & "-" & oCavData.PortApplicationName)
                ' A rebuild is needed so the new dimensions or relations move the cavity before
                ' display is turned back on.
                partDoc.EditRebuild3()
            End If

            ' These calls reverse the suppression steps above, and the undo record is closed last
            ' so that it covers the constraint and rebuild work.
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)

            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            oModelView.SuppressWaitCursorDuringRedraw = True
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))

            oCavData = Nothing

        Catch ex As Exception
            If bUndoStarted Then
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                partDoc.FeatureManager.EnableFeatureTree = True
                partDoc.FeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("InsertOffsetHole"))
            End If
            MsgBox(Err.Description, vbCritical, "MDTools")
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' ConstrainCavity - constrains the cavity to the vertext sketch point geometry. This allows the user to
    ''' Move the vertext point and have the cavity follow around when he rebuilds the MD. Note: it is not
    ''' Necessary to constrain surface cavities, this function is only for internal cavities.
    ''' </summary>
    ''' <param name="str">The application cavity name.</param>
    ''' <remarks></remarks>
    Private Sub ConstrainCavity(ByVal str As String)
        Dim I As Short
        Dim NewCavData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim returnValue As Object
        Dim oNewCavFeat As Feature
        Dim oCavSkLine As Sketch
        Dim oDest As SketchPoint = Nothing
        Dim oMDCavVextexMathPoint As MathPoint
        Dim oVertexSketch As Sketch = Nothing

        oCavSkLine = Nothing
        oMDCavVextexMathPoint = Nothing

        Dim oSktPoint As SketchPoint
        'Note: swSelData, Attname are global
        Dim oPoint1 As Object
        Dim oSkMathTrans As MathTransform
        Dim bFound As Boolean = False


        ' If no feature has this name, the whole method is skipped and only the cleanup below
        ' runs.
        oNewCavFeat = CObj(partDoc).FeatureByName(str)
        If Not oNewCavFeat Is Nothing Then
            NewCavData = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oNewCavFeat, partDoc, LengthUnit)

            ' selectedCavityData is the global variable.
            If NewCavData.PrepareCavityForRead Then
                ' Free1 is set only when the new cavity data could be prepared for reading.
                NewCavData.Free1 = selectedCavityData.CavityID
            End If

            ' The footprint branch runs only for a cavity on a footprint that is not itself the
            ' footprint cavity.
            If selectedCavityData.IsFootPrint And selectedCavityData.CavityID <> selectedCavityData.FootPrintID Then
                'if the cavities are on footprint, constraint internal cavity surface vertex and the selected surface footprint vertext
                'find perpendicular distance of MD_CavityGeom vextex from the FootPrint_CavityGeom Sketch object
                selectedCavityData.GetFootPrintSelectionSketch(oCavSkLine)
                ' The cavity vertex comes in model coordinates, while oDest.X/Y/Z are sketch
                ' coordinates. Only after this transform can the two be compared in the loop
                ' below.
                oSkMathTrans = oCavSkLine.ModelToSketchTransform

                'GET THE CAVITY VERTEX
                '*********************
                selectedCavityData.CavityCenterModelCord(oMDCavVextexMathPoint)


                'transform this point to footprint sketch point
                oMDCavVextexMathPoint = oMDCavVextexMathPoint.MultiplyTransform(oSkMathTrans)


                'GET THE CAVITY SKETCH
                '*********************
                oPoint1 = oCavSkLine.GetSketchPoints
                For I = 0 To UBound(oPoint1)
                    oDest = oPoint1(I)
                    If IsTendsToZero(oMDCavVextexMathPoint.ArrayData(0) - oDest.X) And _
                       IsTendsToZero(oMDCavVextexMathPoint.ArrayData(1) - oDest.Y) And _
                       IsTendsToZero(oMDCavVextexMathPoint.ArrayData(2) - oDest.Z) Then
                        bFound = True
                        I = UBound(oPoint1) + 1 'terminate the for loop
                    End If
                Next I
                oSkMathTrans = Nothing
                If bFound Then


                'GET THE CAVITY Vextex SKETCH  
                '****************************


                NewCavData.GetCavitySelectionSketch(oVertexSketch)
                oPoint1 = oVertexSketch.GetSketchPoints

                'The sketch points are records of Missing face in the cavity profile.
                'This face points are instumental in locating the face. To constrain
                'the cavity profile to these faces the missing face distance from the surface of
                'the manifold is calculated. This length is then used to find the missing face 
                'points that is to be constrained to the surface of the manifold.

                oSktPoint = oPoint1(0)

                'Go to sketch edit mode for the cavity base
                '*****************************************
                otempFeat = oVertexSketch
                ' The sketch feature is selected and then opened, so the dimensions below are
                ' added inside the cavity's vertex sketch.
                otempFeat.Select2(False, 0)
                partDoc.EditSketch()

                'Create constraint between center point of cavity and two sketch sketch geom
                '****************************************************************************
                swSelData = swSelMgr.CreateSelectData
                oSktPoint.Select4(False, swSelData)
                oDest.Select4(True, swSelData)

                ' The dimension is placed at the midpoint of the two points. For example, (0,0,0)
                ' and (0.02,0.01,0) put it at (0.01,0.005,0).
                returnValue = partDoc.AddHorizontalDimension2((oSktPoint.X + oDest.X) / 2, (oSktPoint.Y + oDest.Y) / 2, (oSktPoint.Z + oDest.Z) / 2)
                ' When no horizontal dimension is created, a vertical relation ties the points
                ' instead, which holds their horizontal offset at zero.
                If returnValue Is Nothing Then
                    oSktPoint.Select4(False, swSelData)
                    oDest.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgVERTPOINTS")
                End If

                ' The selection is rebuilt before each call. Select4 with False clears whatever
                ' was selected and starts with the sketch point, and True appends the destination.
                swSelData = swSelMgr.CreateSelectData
                oSktPoint.Select4(False, swSelData)
                oDest.Select4(True, swSelData)


                returnValue = partDoc.AddVerticalDimension2((oSktPoint.X + oDest.X) / 2, (oSktPoint.Y + oDest.Y) / 2, (oSktPoint.Z + oDest.Z) / 2)
                ' When no vertical dimension is created, a horizontal relation ties the points
                ' instead, which holds their vertical offset at zero.
                If returnValue Is Nothing Then
                    oSktPoint.Select4(False, swSelData)
                    oDest.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgHORIZPOINTS")
                End If
                End If

            Else
                selectedCavityData.GetCavitySelectionSketch(oCavSkLine)

                'GET THE CAVITY SKETCH
                '*********************
                oPoint1 = oCavSkLine.GetSketchPoints
                ' Outside a footprint, the first point of the selected cavity's sketch serves as
                ' the reference point.
                oDest = oPoint1(0)

                'GET THE CAVITY Vextex SKETCH  
                '****************************


                NewCavData.GetCavitySelectionSketch(oVertexSketch)
                oPoint1 = oVertexSketch.GetSketchPoints

                'The sketch points are records of Missing face in the cavity profile.
                'This face points are instumental in locating the face. To constrain
                'the cavity profile to these faces the missing face distance from the surface of
                'the manifold is calculated. This length is then used to find the missing face 
                'points that is to be constrained to the surface of the manifold.

                oSktPoint = oPoint1(0)

                'Go to sketch edit mode for the cavity base
                '*****************************************
                otempFeat = oVertexSketch
                otempFeat.Select2(False, 0)
                partDoc.EditSketch()

                'Create constraint between center point of cavity and two sketch sketch geom
                '****************************************************************************
                swSelData = swSelMgr.CreateSelectData
                oSktPoint.Select4(False, swSelData)
                oDest.Select4(True, swSelData)

                returnValue = partDoc.AddHorizontalDimension2((oSktPoint.X + oDest.X) / 2, (oSktPoint.Y + oDest.Y) / 2, (oSktPoint.Z + oDest.Z) / 2)
                If returnValue Is Nothing Then
                    oSktPoint.Select4(False, swSelData)
                    oDest.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgVERTPOINTS")
                End If

                swSelData = swSelMgr.CreateSelectData
                oSktPoint.Select4(False, swSelData)
                oDest.Select4(True, swSelData)
                returnValue = partDoc.AddVerticalDimension2((oSktPoint.X + oDest.X) / 2, (oSktPoint.Y + oDest.Y) / 2, (oSktPoint.Z + oDest.Z) / 2)
                If returnValue Is Nothing Then
                    oSktPoint.Select4(False, swSelData)
                    oDest.Select4(True, swSelData)
                    partDoc.SketchAddConstraints("sgHORIZPOINTS")
                End If

                partDoc.EditRebuild3()
            End If

            ' Update runs only for advance hole cavities.
            If NewCavData.IsAdvanceHoleCavity Then
                ' Update does slightly different stuff for advance cavities.
                NewCavData.Update(False)
            End If

        End If

        oNewCavFeat = Nothing
        returnValue = Nothing
        NewCavData = Nothing
        oSktPoint = Nothing
        oDest = Nothing
        oVertexSketch = Nothing
        oCavSkLine = Nothing
        oSkMathTrans = Nothing
        oMDCavVextexMathPoint = Nothing

    End Sub
    '********************************************************************************
    ' Name: AddRefIDToFeature
    '
    'Input Arguments
    ' otempFeat - feature that gets the attribute.
    ' Attname - name of the attribute.
    ' CavityID - reference feature ID to store.
    '
    'Description: Adds the reference feature ID attribute to a feature
    '********************************************************************************
    Public Function AddRefIDToFeature(ByRef otempFeat As Feature, _
                                      ByRef Attname As String, _
                                      ByRef CavityID As String) As Boolean
        'Add the Reference Feature ID (Parent)
        ' Information for the Master Source Cavity i.e. The cavity from which other cavities
        ' Are instanced from.
        Dim bRet As Boolean
        Dim i As Short = 1
        Dim Ent As Entity
        Dim AttSetName As String = Attname
        ' This finds a free feature name by adding a counter. For example, if "AttA" is taken it
        ' tries "AttA-1", then "AttA-2", and so on.
        While partDoc.FeatureManager.IsNameUsed(swFeatMgrItemType_e.swFeatMgrItemFeature, AttSetName)
            AttSetName = Attname & "-" & i
            i += 1
        End While

        Ent = otempFeat
        ' Selection appends to whatever is already selected. If selection fails, nothing is
        ' written and the function returns False.
        If otempFeat.Select2(True, 0) Then
            oSkAttSets = swApp.DefineAttribute("VestMDTools")
            oSkAtt = oSkAttSets.CreateInstance5(partDoc, Ent, AttSetName, 1, swInConfigurationOpts_e.swThisConfiguration)
            ' When no instance comes back, the REFFEATUREID parameter is added and the definition
            ' registered before a second attempt.
            If oSkAtt Is Nothing Then
                bRet = oSkAttSets.AddParameter("REFFEATUREID", swParamType_e.swParamTypeString, 0, 0)
                bRet = oSkAttSets.Register()
                oSkAtt = oSkAttSets.CreateInstance5(partDoc, Ent, AttSetName, 1, swInConfigurationOpts_e.swThisConfiguration)
                oSkParam = oSkAtt.GetParameter("REFFEATUREID")
            Else
                oSkParam = oSkAtt.GetParameter("REFFEATUREID")
                ' An existing instance without REFFEATUREID is deleted and created again, so the
                ' value below always has a parameter to go into.
                If oSkParam Is Nothing Then
                    bRet = oSkAtt.Delete(True)
                    bRet = oSkAttSets.AddParameter("REFFEATUREID", swParamType_e.swParamTypeString, 0, 0)
                    bRet = oSkAttSets.Register()
                    oSkAtt = oSkAttSets.CreateInstance5(partDoc, Ent, AttSetName, 1, swInConfigurationOpts_e.swThisConfiguration)
                    oSkParam = oSkAtt.GetParameter("REFFEATUREID")
                End If
            End If
            bRet = oSkParam.SetStringValue2(CavityID, 2, "")

            AddRefIDToFeature = True
            oSkAtt = Nothing
            oSkAttSets = Nothing
        End If


        Ent = Nothing

    End Function

    '********************************************************************************
    ' Name: ConvertSketchPointtoMathPoint
    '
    'Input Arguments
    ' oSktPt - the sketch point to convert.
    ' oMathPt - receives the math point.
    '
    'Description: converts A sketch point datum to a math point
    '********************************************************************************
    Public Sub ConvertSketchPointtoMathPoint(ByRef oSktPt As SketchPoint, ByRef oMathPt As MathPoint)
        'Convert the sketch point to a mathpoint.
        Dim dPoints(2) As Double

        dPoints(0) = oSktPt.X
        dPoints(1) = oSktPt.Y
        dPoints(2) = oSktPt.Z
        ' X, Y and Z are copied without any transform, so the point stays in the sketch's own
        ' coordinates.
        oMathPt = swMathUtil.CreatePoint(dPoints)
    End Sub
    Public Function CreateInterMediateFPPlane(ByVal oModelDoc As ModelDoc2, _
                                             ByVal oCavitySketchPoint As SketchPoint, _
                                             ByVal oLargestHorizontalLineEndPoint As SketchPoint, _
                                             ByVal oManifoldFace As Face2) As RefPlane

        Dim Bval As Boolean = False
        Dim oEnt As Entity
        Dim oRefPlane As RefPlane = Nothing
        oEnt = oManifoldFace
        Try
            ' The two points and the face are appended to any existing selection with marks 0, 1
            ' and 2, which InsertRefPlane reads as its three references.
            Bval = oCavitySketchPoint.Select2(True, 0)
            Bval = oLargestHorizontalLineEndPoint.Select2(True, 1)
            Bval = oEnt.Select2(True, 2)

            ' The result is Nothing when the plane cannot be built or any call throws.
            oRefPlane = oModelDoc.FeatureManager.InsertRefPlane(4, 0, 4, 0, 2, 0)
            If Not oRefPlane Is Nothing Then
                Return oRefPlane
            End If
            Return oRefPlane
        Catch ex As Exception
            Return oRefPlane
        End Try
    End Function
    Public Function GetSecondLargestHoriZontalLine(ByRef swApp As SldWorks, ByVal oCavData As VESTReadCavityData975.Extensions.classes.CavityData, _
                                                   ByRef oCylinderAxis As SketchSegment, ByRef oEndSketchPoint As SketchPoint) As SketchSegment
        Try
            'cavity starts from mating face to end face
            'supporter member will start from end face mating face top and ends with center axis
            'length will be different for curve shape
            'this line will repeat twice Start face to mid point face mid to end
            'while in supporting member same line will extends upt to end face
            'to skeep start face we avoid it as we are not checking for start and end fact in SM

            Dim strProfileName As String = Nothing
            If oCavData.PrepareCavityForRead Then
                strProfileName = oCavData.GetProfileSketchName
            End If

            ' This reads the active document, not partDoc. If the active document is not a part,
            ' or the profile feature is not found, the code fails here or on the next line and the
            ' Catch returns Nothing.
            Dim oFeat As Feature = CType(swApp.ActiveDoc, SolidWorks.Interop.sldworks.PartDoc).FeatureByName(strProfileName)
            Dim oSk As Sketch = oFeat.GetSpecificFeature
            Dim oSkSegs() As SketchSegment = Nothing, oStartPoint As SketchPoint = Nothing, oLargestLine As SketchLine = Nothing
            Dim i As Integer = 0
            Dim SecondFaceFound As Boolean = False
            Dim rLine As SketchLine
            Dim oEndPoint As SketchPoint
            rLine = Nothing
            oEndPoint = Nothing

            ' The outer loop stops at the first segment that carries a horizontal relation.
            ' oSkSegs therefore holds one element, and that same segment is both returned and
            ' written to oCylinderAxis.
            For Each oLine As SketchSegment In oSk.GetSketchSegments
                For Each rel As SketchRelation In oLine.GetRelations
                    If rel.GetRelationType() = swConstraintType_e.swConstraintType_HORIZONTAL Then
                        ReDim Preserve oSkSegs(i)
                        oSkSegs(i) = oLine
                        i = i + 1
                        SecondFaceFound = True
                        Exit For
                    End If
                Next

                If SecondFaceFound Then
                    rLine = oLine
                    Exit For
                End If
            Next
            ' oEndSketchPoint is written only when a horizontal segment was found. Otherwise the
            ' caller's value is left unchanged.
            If Not rLine Is Nothing Then
                oEndPoint = rLine.GetEndPoint2()
                oEndSketchPoint = oEndPoint
            End If
            If Not oSkSegs Is Nothing Then
                oCylinderAxis = oSkSegs(0)
                Return oCylinderAxis
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    

End Class
