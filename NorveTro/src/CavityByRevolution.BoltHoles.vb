' Turns cavity structure records into bolt-hole records, compares them, and tags bolt-hole faces
' with attribute data. Two routines copy the step, thread and machining fields of a
' CCavityStructure into a BoltHole, one into an array slot and one into a single record. A third
' decides whether two BoltHole records describe the same hole from their step geometry and Free7
' text. The face-tagging routine walks a feature's faces and matches circular edge centres against
' sketch points resolved from persistent references. For each match it attaches an MDToolsGroupBH1
' attribute filled from the matched key. That routine relies on class state prepared elsewhere
' (partDoc, swApp, swMathUtil, swSketch) and, on a normal return, leaves the shared attribute
' fields oSkAttSets, oSkAtt and oSkParam set to Nothing.
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports System.Runtime.InteropServices
Imports NorveTro.CWs
Imports VESTCavityStructure975
Imports VestLocalization
Imports VESTReadCavityData975.Extensions.classes

Partial Public Class CavityByRevolution

#Region "Bolt Hole Sub"

    ''' <summary>
    ''' Returns the first face whose normal points along the axis named by FaceName, checking only
    ''' that one component within 1e-6: A is +Y, B is +Z, C is -Y, D is -X, E is +X and F is -Z. For
    ''' example, a normal of (0, 0.9999995, 0.001) passes A, since it differs from 1 by 5e-7.
    ''' FaceName is trimmed and upper-cased, so " b " selects +Z. Any other letter, or no matching
    ''' face, gives Nothing. FaceName must not be Nothing, because Trim is called on it.
    ''' </summary>
    Function getBlockFaceByName(ByVal faces As Object, ByVal FaceName As String) As Face2
        getBlockFaceByName = Nothing
        Dim normval As Object
        Dim swFace As Face2
        Dim oUtility As New Utility
        Dim iCnt As Integer
        ' faces must be a one-dimensional array. Nothing entries are skipped, and the loop stops
        ' at the first match, so of two faces facing the same way only the earlier is returned.
        For iCnt = LBound(faces) To UBound(faces)
            swFace = faces(iCnt)
            If Not swFace Is Nothing Then
                normval = swFace.Normal
                Select Case FaceName.Trim.ToUpperInvariant
                    Case "A"
                        If Math.Abs(normval(1) - 1) < 0.000001 Then
                            Return swFace
                        End If
                    Case "B"
                        If Math.Abs(normval(2) - 1) < 0.000001 Then
                            Return swFace
                        End If
                    Case "C"
                        If Math.Abs(normval(1) - (-1)) < 0.000001 Then
                            Return swFace
                        End If
                    Case "D"
                        If Math.Abs(normval(0) - (-1)) < 0.000001 Then
                            Return swFace
                        End If
                    Case "E"
                        If Math.Abs(normval(0) - 1) < 0.000001 Then
                            Return swFace
                        End If
                    Case "F"
                        If Math.Abs(normval(2) - (-1)) < 0.000001 Then
                            Return swFace
                        End If
                End Select
            End If
        Next
        getBlockFaceByName = Nothing
    End Function
    ''' <summary>
    ''' Copies one cavity structure into slot IndexofBH of BHs, growing the array first when the
    ''' slot lies past its end. BHs is ByRef because ReDim Preserve replaces the array. For example,
    ''' with UBound 2 and IndexofBH 5 the array becomes six long, and slots 3 and 4 keep default
    ''' values. BHs must already be an array, since UBound is taken on it.
    ''' </summary>
    Private Function PopulateBHs(ByRef BHs() As BoltHole, ByVal IndexofBH As Short, _
                                 ByVal BHCavityStructure As CCavityStructure)
        If IndexofBH > UBound(BHs) Then
            ReDim Preserve BHs(IndexofBH)
        End If

        ' Field names shift between the two types: Circle0, Circle1 and Circle12 map to Step0,
        ' Step1 and Step12, MachineOperation1 and 2 map to MSOperation0 and 1, and MachineTool
        ' maps to MSRemarks.
        BHs(IndexofBH).Step0Dia = BHCavityStructure.Circle0Dia

        BHs(IndexofBH).Step0Depth = BHCavityStructure.Circle0Depth
        BHs(IndexofBH).Step0Angle = BHCavityStructure.Circle0Angle

        BHs(IndexofBH).Step1Dia = BHCavityStructure.Circle1Dia
        BHs(IndexofBH).Step1Depth = BHCavityStructure.Circle1Depth
        BHs(IndexofBH).Step1Angle = BHCavityStructure.Circle1Angle

        BHs(IndexofBH).Step12Dia = BHCavityStructure.Circle12Dia
        BHs(IndexofBH).Step12Depth = BHCavityStructure.Circle12Depth
        BHs(IndexofBH).Step12Angle = BHCavityStructure.Circle12Angle

        BHs(IndexofBH).ThreadStep0 = BHCavityStructure.ThreadCircle
        BHs(IndexofBH).ThreadSize0 = BHCavityStructure.ThreadSize
        BHs(IndexofBH).ThreadClass0 = BHCavityStructure.ThreadClass
        BHs(IndexofBH).ThreadPitch0 = BHCavityStructure.ThreadPitch

        BHs(IndexofBH).ThreadStep1 = BHCavityStructure.ThreadCircle1
        BHs(IndexofBH).ThreadSize1 = BHCavityStructure.ThreadSize1
        BHs(IndexofBH).ThreadClass1 = BHCavityStructure.ThreadClass1
        BHs(IndexofBH).ThreadPitch1 = BHCavityStructure.ThreadPitch1

        BHs(IndexofBH).MSOperation0 = BHCavityStructure.MachineOperation1
        BHs(IndexofBH).MSDia0 = BHCavityStructure.MachineDia1
        BHs(IndexofBH).MSDepth0 = BHCavityStructure.MachineDepth1
        BHs(IndexofBH).MSRemarks0 = BHCavityStructure.MachineTool1

        BHs(IndexofBH).MSOperation1 = BHCavityStructure.MachineOperation2
        BHs(IndexofBH).MSDia1 = BHCavityStructure.MachineDia2
        BHs(IndexofBH).MSDepth1 = BHCavityStructure.MachineDepth2
        BHs(IndexofBH).MSRemarks1 = BHCavityStructure.MachineTool2

        ' Comments takes the structure's Free7, while the record's own Free7 is filled from Free8
        ' below; that Free7 is the one IsBHSame compares.
        BHs(IndexofBH).Comments = BHCavityStructure.Free7

        BHs(IndexofBH).MaxPilotDia = BHCavityStructure.MaxCircle12Dia
        BHs(IndexofBH).CavityID = BHCavityStructure.CavityID
        BHs(IndexofBH).PortAppName = BHCavityStructure.PortApplicationName
        ' Free8 of Nothing and Free8 of empty both store an empty string, so records built here
        ' never hold Nothing in Free7, and IsBHSame sees an empty value rather than a missing one.
        If BHCavityStructure.Free8 Is Nothing Then
            BHs(IndexofBH).Free7 = ""
        ElseIf BHCavityStructure.Free8 = "" Then
            BHs(IndexofBH).Free7 = ""
        Else
            BHs(IndexofBH).Free7 = BHCavityStructure.Free8
        End If
        ' Each record gets a fresh collection holding only its source structure, keyed by
        ' CavityID.
        BHs(IndexofBH).CavityStructures = New CCavityStructs
        BHs(IndexofBH).CavityStructures.Add(BHCavityStructure, BHCavityStructure.CavityID)
    End Function

    ''' <summary>
    ''' Same field mapping as PopulateBHs, applied to one record. BHs is passed ByRef, so when
    ''' BoltHole is a structure the filled values reach the caller's variable.
    ''' </summary>
    Private Sub PopulateABH(ByRef BHs As BoltHole, _
                                 ByVal BHCavityStructure As CCavityStructure)

        BHs.Step0Dia = BHCavityStructure.Circle0Dia
        BHs.Step0Depth = BHCavityStructure.Circle0Depth
        BHs.Step0Angle = BHCavityStructure.Circle0Angle

        BHs.Step1Dia = BHCavityStructure.Circle1Dia
        BHs.Step1Depth = BHCavityStructure.Circle1Depth
        BHs.Step1Angle = BHCavityStructure.Circle1Angle

        BHs.Step12Dia = BHCavityStructure.Circle12Dia
        BHs.Step12Depth = BHCavityStructure.Circle12Depth
        BHs.Step12Angle = BHCavityStructure.Circle12Angle

        BHs.ThreadStep0 = BHCavityStructure.ThreadCircle
        BHs.ThreadSize0 = BHCavityStructure.ThreadSize
        BHs.ThreadClass0 = BHCavityStructure.ThreadClass
        BHs.ThreadPitch0 = BHCavityStructure.ThreadPitch

        BHs.ThreadStep1 = BHCavityStructure.ThreadCircle1
        BHs.ThreadSize1 = BHCavityStructure.ThreadSize1
        BHs.ThreadClass1 = BHCavityStructure.ThreadClass1
        BHs.ThreadPitch1 = BHCavityStructure.ThreadPitch1

        BHs.MSOperation0 = BHCavityStructure.MachineOperation1
        BHs.MSDia0 = BHCavityStructure.MachineDia1
        BHs.MSDepth0 = BHCavityStructure.MachineDepth1
        BHs.MSRemarks0 = BHCavityStructure.MachineTool1

        BHs.MSOperation1 = BHCavityStructure.MachineOperation2
        BHs.MSDia1 = BHCavityStructure.MachineDia2
        BHs.MSDepth1 = BHCavityStructure.MachineDepth2
        BHs.MSRemarks1 = BHCavityStructure.MachineTool2

        BHs.Comments = BHCavityStructure.Free7

        BHs.MaxPilotDia = BHCavityStructure.MaxCircle12Dia
        BHs.CavityID = BHCavityStructure.CavityID
        BHs.PortAppName = BHCavityStructure.PortApplicationName
        BHs.CavityStructures = New CCavityStructs
        BHs.CavityStructures.Add(BHCavityStructure, BHCavityStructure.CavityID)
        If BHCavityStructure.Free8 Is Nothing Then
            BHs.Free7 = ""
        ElseIf BHCavityStructure.Free8 = "" Then
            BHs.Free7 = ""
        Else
            BHs.Free7 = BHCavityStructure.Free8
        End If
    End Sub

    ''' <summary>
    ''' Two records count as the same when the diameters and depths of steps 0, 1 and 12 are exactly
    ''' equal, their angles agree after rounding, and their Free7 values pass the test below.
    ''' Thread, machining, comment and cavity ID fields are not compared, so holes that differ only
    ''' in thread size still match.
    ''' </summary>
    Public Function IsBHSame(ByVal BH1 As BoltHole, ByVal BH2 As BoltHole) As Boolean
        IsBHSame = False
        If Not BH1.Step0Dia = BH2.Step0Dia Then
            Exit Function
        End If

        If Not BH1.Step0Depth = BH2.Step0Depth Then
            Exit Function
        End If

        ' Angles are evaluated through EvaluateToDoubleT and rounded to three decimals. For
        ' example, 45.0004 and 45.0001 both round to 45 and match, while 45.0004 and 45.0006 round
        ' to 45 and 45.001 and do not.
        If Not Math.Round(EvaluateToDoubleT(BH1.Step0Angle), 3) = Math.Round(EvaluateToDoubleT(BH2.Step0Angle), 3) Then
            Exit Function
        End If

        If Not BH1.Step1Dia = BH2.Step1Dia Then
            Exit Function
        End If

        If Not BH1.Step1Depth = BH2.Step1Depth Then
            Exit Function
        End If

        If Not Math.Round(EvaluateToDoubleT(BH1.Step1Angle), 3) = Math.Round(EvaluateToDoubleT(BH2.Step1Angle), 3) Then
            Exit Function
        End If

        If Not BH1.Step12Dia = BH2.Step12Dia Then
            Exit Function
        End If

        If Not BH1.Step12Depth = BH2.Step12Depth Then
            Exit Function
        End If

        If Not Math.Round(EvaluateToDoubleT(BH1.Step12Angle), 3) = Math.Round(EvaluateToDoubleT(BH2.Step12Angle), 3) Then
            Exit Function
        End If

        ' Free7 rule: if both are Nothing, or only one is set and it is not False, the records may
        ' match. If both are set, a BH2 value of False rejects the match whatever BH1 holds;
        ' otherwise the two values must be equal ignoring case. Any exception in this block is
        ' swallowed and the result becomes True.
        Try
            If BH1.Free7 Is Nothing And Not BH2.Free7 Is Nothing Then
                If BH2.Free7.ToUpperInvariant = "False".ToUpperInvariant Then
                    Exit Function
                End If
            ElseIf BH2.Free7 Is Nothing And Not BH1.Free7 Is Nothing Then
                If BH1.Free7.ToUpperInvariant = "False".ToUpperInvariant Then
                    Exit Function
                End If
            ElseIf Not BH2.Free7 Is Nothing And Not BH1.Free7 Is Nothing Then
                If BH2.Free7.ToUpperInvariant = "False".ToUpperInvariant Then
                    Exit Function
                End If
                If Not BH1.Free7.ToUpperInvariant = BH2.Free7.ToUpperInvariant Then
                    Exit Function
                End If
            End If
        Catch ex As Exception
        End Try
        IsBHSame = True
    End Function

    ''' <summary>
    ''' For each face of otempFeat in the same group, looks for a circular edge whose centre
    ''' coincides in the sketch plane with a sketch point from PersistantIDColl, and attaches an
    ''' MDToolsGroupBH1 attribute to that face. Each value in PersistantIDColl is a persistent
    ''' reference to a sketch point. Each key is colon-separated, with cavity ID, port application
    ''' name, machining ID, X dim, Y dim and the dimension flag in that order.
    ''' </summary>
    Public Sub AddAttributesForFPBHs(ByRef otempFeat As Feature, ByRef Sketch As Sketch, ByRef PersistantIDColl As Dictionary(Of String, Object), ByRef FPID As String, ByRef CavityVersion As String, ByRef Face As String)
        Dim otempFace2 As Face2
        Dim swFeat As Feature
        Dim myFaces As Object
        Dim myFace As Object
        Dim MyEdges As Object
        Dim MyEdge As Edge
        Dim myCurv As Curve
        Dim CirDetails As Object
        Dim ArrCirDetails(2) As Double
        Dim mathpt3d As MathPoint
        Dim mathpt As MathPoint
        Dim skptDim As SketchPoint
        Dim IsSkpt As Object
        Dim Skpts As SketchPoint
        Dim FoundObject As Boolean
        FoundObject = False
        Dim skentity As Entity
        Dim intC As Integer
        intC = 0
        Dim intStr As String
        Dim arStr() As String
        Dim eStr As String

        Dim PersistantID As KeyValuePair(Of String, Object)
        Dim errors As Long
        Dim bRet As Boolean
        Dim poData As Object = Nothing
        myFaces = otempFeat.GetFaces
        For Each myFace In myFaces
            otempFace2 = myFace
            ' A face is kept only when its owning feature's name, with the last nine characters
            ' (BHGroup plus two) dropped, trimmed and compared case-insensitively, equals
            ' otempFeat's name cut the same way. For example, Port1-BHGroup-1 and Port1-BHGroup-2
            ' both reduce to Port1- and match. This check sits outside the Try, so a name shorter
            ' than nine characters makes Left throw out of the whole Sub.
            If Not Left(otempFace2.GetFeature().Name, Len(otempFace2.GetFeature().Name) - (Len("BHGroup") + 2)).Trim().ToUpper = Left(otempFeat.Name, Len(otempFeat.Name) - (Len("BHGroup") + 2)).Trim().ToUpper Then
                Continue For
            End If
            ' Any failure on this face, such as a bad persistent reference or a short key,
            ' abandons the face and moves on to the next one.
            Try
                MyEdges = otempFace2.GetEdges
                FoundObject = False
                ' FoundObject is reset for each face. Once it is set, both inner loops stop, so
                ' each face gets at most one attribute, from the first circular edge whose centre
                ' matches.
                For Each MyEdge In MyEdges
                    myCurv = MyEdge.GetCurve()
                    If Not myCurv.IsCircle Then Continue For
                    ' The first three circle parameters are the centre in model space. They become
                    ' a MathPoint and are multiplied by the model-to-sketch transform of the
                    ' sketch held in swSketch, giving coordinates comparable with sketch point X
                    ' and Y.
                    CirDetails = myCurv.CircleParams
                    ArrCirDetails(0) = CirDetails(0)
                    ArrCirDetails(1) = CirDetails(1)
                    ArrCirDetails(2) = CirDetails(2)
                    mathpt3d = swMathUtil.CreatePoint(ArrCirDetails)
                    Transform = swSketch.ModelToSketchTransform
                    mathpt = mathpt3d.MultiplyTransform(Transform)
                    ' Every persistent reference is resolved again for each circular edge, and the
                    ' first entry whose point matches is used.
                    For Each PersistantID In PersistantIDColl
                        IsSkpt = partDoc.Extension.GetObjectByPersistReference3(PersistantID.Value, errors)
                        Skpts = IsSkpt

                        ' Only X and Y are compared, so a centre offset only along the sketch
                        ' normal still matches.
                        If IsTendsToZero(mathpt.ArrayData(0) - Skpts.X) And IsTendsToZero(mathpt.ArrayData(1) - Skpts.Y) Then
                            skentity = otempFace2
                            arStr = PersistantID.Key.Split(":")
                            ' If Select2 fails, no attribute is written, but FoundObject is still
                            ' set below, so the face is not tried again with its other edges.
                            If skentity.Select2(False, 0) Then
                                eStr = "MDToolsGroupBH1" & "-" & arStr(0)
                                ' intC and intStr persist for the whole call, not per face. On the
                                ' first match the name is eStr-1, such as MDToolsGroupBH1-C10-1,
                                ' and intC becomes 2. If that name is reported used, the loop
                                ' appends the counter, giving MDToolsGroupBH1-C10-1-2. Later
                                ' matches start the loop from the previous candidate, and if it is
                                ' used they replace it with eStr plus the next counter, such as
                                ' MDToolsGroupBH1-C20-2.
                                If intC = 0 Then
                                    intC = 1
                                    eStr = eStr & "-" & intC
                                    intC = intC + 1
                                    intStr = eStr
                                End If
                                Do While partDoc.FeatureManager.IsNameUsed(1, intStr) = True
                                    intStr = eStr & "-" & intC
                                    intC = intC + 1
                                Loop
                                eStr = intStr
                                ' The definition is prepared first. An instance is tried; if none
                                ' is returned, the ten string parameters are added and the
                                ' definition registered. If an instance exists without
                                ' HoleCavityID, it is deleted and the definition is filled and
                                ' registered the same way.
                                If swFeat Is Nothing Then
                                    oSkAttSets = swApp.DefineAttribute("MDToolsGroupBH1")
                                    oSkAtt = oSkAttSets.CreateInstance5(partDoc, skentity, eStr, 1, 1)
                                    If oSkAtt Is Nothing Then
                                        bRet = oSkAttSets.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.AddParameter("Free", swParamType_e.swParamTypeString, 0, 0)
                                        bRet = oSkAttSets.Register
                                    Else
                                        oSkParam = oSkAtt.GetParameter("HoleCavityID")
                                        If oSkParam Is Nothing Then
                                            bRet = oSkAtt.Delete(True)
                                            bRet = oSkAttSets.AddParameter("HoleCavityID", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("PortApplicationName", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("HoleFootprintID", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("CavityVersion", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("PersistentID", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("HoleMachiningID", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("CavityXDim", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("CavityYDim", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("IsDimensionFromThisCavity", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.AddParameter("Free", swParamType_e.swParamTypeString, 0, 0)
                                            bRet = oSkAttSets.Register
                                        End If
                                    End If
                                End If
                                ' The instance is created again here after registration, unless the
                                ' first one is usable; that instance receives the values below.
                                If oSkAtt Is Nothing OrElse oSkParam Is Nothing Then
                                    oSkAtt = oSkAttSets.CreateInstance5(partDoc, skentity, eStr, 1, 1)
                                End If
                                ' Values follow the key layout: parts 0 and 1 give cavity ID and
                                ' port application name, FPID and CavityVersion come from the
                                ' arguments, and parts 2 to 5 fill machining ID, X dim, Y dim and
                                ' the dimension flag. With a key of fewer than six parts, the
                                ' values written before the failing index stay on the attribute.
                                oSkParam = oSkAtt.GetParameter("HoleCavityID")
                                bRet = oSkParam.SetStringValue2(arStr(0), 2, "")

                                oSkParam = oSkAtt.GetParameter("PortApplicationName")
                                bRet = oSkParam.SetStringValue2(arStr(1), 2, "")

                                oSkParam = oSkAtt.GetParameter("HoleFootprintID")
                                bRet = oSkParam.SetStringValue2(FPID, 2, "")

                                oSkParam = oSkAtt.GetParameter("CavityVersion")
                                bRet = oSkParam.SetStringValue2(CavityVersion, 2, "")

                                oSkParam = oSkAtt.GetParameter("PersistentID")
                                ' The matched persistent reference is stored in string form
                                ' through StorePersistantIDObjectValuesToString.
                                bRet = oSkParam.SetStringValue2(StorePersistantIDObjectValuesToString(PersistantID.Value), 2, "")

                                oSkParam = oSkAtt.GetParameter("HoleMachiningID")
                                bRet = oSkParam.SetStringValue2(arStr(2), 2, "")

                                oSkParam = oSkAtt.GetParameter("CavityXDim")
                                bRet = oSkParam.SetStringValue2(arStr(3), 2, "")

                                oSkParam = oSkAtt.GetParameter("CavityYDim")
                                bRet = oSkParam.SetStringValue2(arStr(4), 2, "")

                                oSkParam = oSkAtt.GetParameter("IsDimensionFromThisCavity")
                                bRet = oSkParam.SetStringValue2(arStr(5), 2, "")

                                oSkParam = oSkAtt.GetParameter("Free")
                                bRet = oSkParam.SetStringValue2("", 2, "")
                            End If
                            ' Selection is cleared whether or not Select2 succeeded, so the next
                            ' face starts with nothing selected.
                            partDoc.ClearSelection2(True)
                            FoundObject = True
                            Exit For
                        End If
                    Next
                    If FoundObject Then Exit For
                Next
            Catch ex As Exception
            End Try
        Next
        ' The class-level oSkAttSets, oSkAtt and oSkParam are cleared here as well, so they hold
        ' Nothing after a normal return.
        myFace = Nothing
        myFaces = Nothing
        ArrCirDetails = Nothing
        otempFace2 = Nothing
        MyEdge = Nothing
        myCurv = Nothing
        myCurv = Nothing
        oSkAttSets = Nothing
        oSkAtt = Nothing
        oSkParam = Nothing
        swFeat = Nothing
    End Sub

#End Region
End Class
