Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975

Namespace VESTReadCavityData975.Extensions.classes

    ''' <summary>
    ''' One cavity as it stands in the part, read back from what the insert code wrote:
    ''' - an advanced-hole cavity carries attribute "MDToolsS / WCCavityAttributes5_1" with
    '''   FeatureCavityStructure (CCavityStructure.GetString), AdvanceHoleCavityNormal ("x;y;z", the
    '''   hole direction = -face normal) and Free5; its first sub-feature is the placement sketch
    '''   whose first point is the cavity centre;
    ''' - a revolved cavity carries "MDToolsS/WCCavityAttributes3_1" with one parameter per value
    '''   (CircleDia0.. as "dimName;value", empty as " "); its profile sketch starts at the centre
    '''   and ends with the axis line (deepest point to centre);
    ''' - a virtual cavity (virtual mode) is a sketch feature with one point and the same
    '''   FeatureCavityStructure/AdvanceHoleCavityNormal parameters;
    ''' - a slot (VESTCreateSlot975.Slots) is a "Cut" feature with the same parameters, whose sketch
    '''   starts with the slot centre.
    ''' Values are kept in a CCavityStructure; setters write back to the attribute.
    ''' </summary>
    Public Class CavityData

        ''' <summary>
        ''' The kind decides how values are read (one structure string for a hole, virtual cavity or
        ''' slot; one parameter per value for a revolve) and how Save writes them back. It stays
        ''' None until a read succeeds.
        ''' </summary>
        Private Enum Kind
            None
            AdvHole
            Revolve
            Virtual
            Slot
        End Enum

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mFeature As Feature
        Private mAttr As Attribute
        Private mKind As Kind = Kind.None
        ''' <summary>
        ''' Once set, PrepareCavityForRead returns at once. Later changes made to the part by other
        ''' code are not re-read by this instance.
        ''' </summary>
        Private mRead As Boolean
        ''' <summary>
        ''' This is the working copy that every getter reads and every setter changes. For a slot,
        ''' its circle 0 values are in mUnit, not in metres.
        ''' </summary>
        Private mStruct As New CCavityStructure
        ''' <summary>
        ''' This is the stored AdvanceHoleCavityNormal vector. It is Nothing for revolves, and then
        ''' the axis comes from the profile sketch.
        ''' </summary>
        Private mNormal As Double() = Nothing
        ''' <summary>
        ''' This holds dimension names split off "dimName;value" entries, plus the
        ''' AngleAlpha/AngleBeta names and each port's ParametersName, keyed without regard to case.
        ''' Save puts the circle and angle names back in front of their values.
        ''' </summary>
        Private mParamNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private mUnit As swLengthUnit_e = swLengthUnit_e.swMM
        Private mCavityVersion As String = ""
        ''' <summary>
        ''' This is kept apart from mStruct and written by every Save, whatever the kind of cavity.
        ''' </summary>
        Private mAddedOrifice As String = ""
        ''' <summary>
        ''' This is set only when the cavity was given as a face. It changes DisplayName and the
        ''' choice of centre, and it makes ReadHoleFace run.
        ''' </summary>
        Private mFace As Entity
        ''' <summary>
        ''' This is the Steps() text taken at read time. Update compares the current text with it to
        ''' decide whether the advanced hole must be redefined.
        ''' </summary>
        Private mSteps As String

        ''' <summary>The Lite edition flag; this build is the full edition.</summary>
        Public Shared ReadOnly Property IsMDToolsLite As Boolean
            Get
                ' This is a constant; no code path can make it True.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' (app, cavity, doc, unit) or (face, app, unit, doc). The cavity may be its Feature,
        ''' a sub-feature or attribute of it, or its cavity ID / feature name; a face it cut is read
        ''' in the second order only (the first throws, and frmShowID falls back on that).
        ''' </summary>
        Public Sub New(ByVal a As Object, ByVal b As Object, Optional ByVal c As Object = Nothing, Optional ByVal d As Object = Nothing)
            Dim cav As Object
            ' The (face/cavity, app, unit, doc) order is chosen only when b is the application and
            ' a is not. Every other call is read as (app, cavity, doc, unit). For example, (face,
            ' app, 0, doc) takes the second branch and (app, feature) takes the first.
            If Not (TypeOf b Is SldWorks AndAlso Not TypeOf a Is SldWorks) Then
                ' In the first order, a face given as b is refused with an ArgumentException
                ' instead of being read.
                If TypeOf b Is Face2 Then Throw New ArgumentException("A face is read through New CavityData(face, app, unit, doc).")
                swApp = a : cav = b : swModel = TryCast(c, ModelDoc2)
                ' The unit comes in as a number: it is converted with CInt and cast to the enum.
                ' When it is Nothing, millimetres stay in place.
                If d IsNot Nothing Then mUnit = CType(CInt(d), swLengthUnit_e)
            Else
                cav = a : swApp = TryCast(b, SldWorks) : swModel = TryCast(d, ModelDoc2)
                If c IsNot Nothing Then mUnit = CType(CInt(c), swLengthUnit_e)
            End If
            ' Without a document, the application's active document is used. Name lookups in
            ' ResolveFeature and all feature scans depend on it.
            If swModel Is Nothing AndAlso swApp IsNot Nothing Then swModel = TryCast(swApp.ActiveDoc, ModelDoc2)
            mFeature = ResolveFeature(cav)
            ' The face is kept only when the cavity argument was the face itself; a feature,
            ' attribute or name leaves mFace Nothing.
            If TypeOf cav Is Face2 Then mFace = TryCast(cav, Entity)
        End Sub

        ''' <summary>
        ''' An attribute resolves to its entity when that is a Feature, and a face to its owning
        ''' feature, with errors giving Nothing. A string is first tried as a feature name and then
        ''' passed to LayoutVariables.FindCavityFeature; it needs a document. Any other object gives
        ''' Nothing.
        ''' </summary>
        Private Function ResolveFeature(ByVal cav As Object) As Feature
            If cav Is Nothing Then Return Nothing
            If TypeOf cav Is Feature Then Return cav
            If TypeOf cav Is Attribute Then Return TryCast(CType(cav, Attribute).GetEntity2, Feature)
            If TypeOf cav Is Face2 Then
                Try
                    Return CType(cav, Face2).GetFeature
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            If TypeOf cav Is String AndAlso swModel IsNot Nothing Then
                Dim f As Feature = TryCast(swModel.FeatureByName(CStr(cav)), Feature)
                If f IsNot Nothing Then Return f
                Return LayoutVariables.FindCavityFeature(swModel, CStr(cav))
            End If
            Return Nothing
        End Function

#Region "Reading"

        ''' <summary>Reads the cavity's attribute; False when the object is no cavity.</summary>
        Public ReadOnly Property PrepareCavityForRead() As Boolean
            Get
                If mRead Then Return True
                If mFeature Is Nothing Then Return False
                Dim f As Feature = mFeature
                ' The first pass checks the feature itself. When no attribute marks it as a
                ' cavity, the second pass checks its owner feature, so a sketch sub-feature
                ' resolves to the cavity that owns it.
                For pass As Integer = 0 To 1
                    For Each att As Attribute In AttributesOf(f, swModel)
                        Dim s As String = ParamText(att, "FeatureCavityStructure")
                        ' A structure text that is missing, blank or "0" does not mark a cavity,
                        ' and the attribute is then tried as a revolve.
                        If s IsNot Nothing AndAlso s.Trim <> "" AndAlso s.Trim <> "0" Then
                            mAttr = att
                            ' A sketch feature counts as virtual unless its IsVirtual text is
                            ' exactly "0". Any other feature carrying a structure string is taken
                            ' as an advanced hole until the Cut test below.
                            mKind = If(IsSketchFeature(f) AndAlso ParamText(att, "IsVirtual") <> "0", Kind.Virtual, Kind.AdvHole)
                            ' mSteps is taken from the structure as loaded, before any slot
                            ' scaling.
                            mStruct = LoadStruct(s) : mSteps = Steps()
                            ' A Cut feature is a slot. Its circle 0 diameter, depth and angle
                            ' field are stored in metres and are divided here by
                            ' UnitFactor(mUnit); Save multiplies a copy back.
                            If Str(f.GetTypeName2) = "Cut" Then mKind = Kind.Slot : ScaleSlot(mStruct, 1 / Utility.UnitFactor(mUnit))
                            ' A missing normal, or one with fewer than three parts, leaves mNormal
                            ' Nothing, so AxisArray falls back on the sketch.
                            mNormal = ParseVector(ParamText(att, "AdvanceHoleCavityNormal"))
                            mCavityVersion = Str(ParamText(att, "CavityVersion"))
                            mAddedOrifice = Str(ParamText(att, "AddedOrificeData"))
                            ' This runs after the structure is loaded, so the hole values on a
                            ' bolt-hole face replace the group's values.
                            ReadHoleFace()
                            ' mFeature becomes the feature that actually holds the attribute (the
                            ' owner, in the second pass). Later sketch, dimension and rename work
                            ' then targets the cavity and not the sub-feature.
                            mFeature = f : mRead = True : Return True
                        End If
                        ' An attribute that carries a CavityID parameter but no usable structure
                        ' string is a revolve. When one attribute has both, the structure string
                        ' is checked first and wins.
                        If ParamText(att, "CavityID") IsNot Nothing Then
                            mAttr = att : mKind = Kind.Revolve
                            ReadRevolveAttribute(att)
                            mFeature = f : mRead = True : Return True
                        End If
                    Next
                    ' A sub-feature (sketch) of a cavity: try its owner once.
                    Dim owner As Feature = Nothing
                    ' Errors from GetOwnerFeature are swallowed. The loop ends when there is no
                    ' owner or the feature owns itself.
                    Try
                        owner = TryCast(f.GetOwnerFeature, Feature)
                    Catch ex As Exception
                    End Try
                    If owner Is Nothing OrElse owner Is f Then Exit For
                    f = owner
                Next
                ' Nothing is cached on failure, so every later call scans the attributes again.
                Return False
            End Get
        End Property

        ''' <summary>A face of a bolt-hole group reads as its own hole: its attribute holds the hole's ID, port, machining ID and dimensions.</summary>
        Private Sub ReadHoleFace()
            ' This applies only to a cavity given as a face, and an application is needed to
            ' define the attribute sets.
            If mFace Is Nothing OrElse swApp Is Nothing Then Exit Sub
            Dim att As Attribute = Nothing
            ' The two attribute set names are tried in this order and the first one found on the
            ' face wins. Errors from defining or finding a set are ignored.
            For Each setName As String In {"MDToolsGroupBH1", "MDToolsGroupBH"}
                Try
                    att = TryCast(mFace.FindAttribute(swApp.DefineAttribute(setName), 0), Attribute)
                Catch ex As Exception
                End Try
                If att IsNot Nothing Then Exit For
            Next
            If att Is Nothing Then Exit Sub
            ' Each pair maps a face-attribute parameter to a structure member; for example,
            ' HoleCavityID becomes CavityID and HoleMachiningID becomes CavityIDMachining. Values
            ' are trimmed, and a missing parameter leaves the structure's own value.
            For Each n As String() In {({"HoleCavityID", "CavityID"}), ({"PortApplicationName", "PortApplicationName"}), ({"HoleMachiningID", "CavityIDMachining"}), ({"CavityXDim", "CavityXDim"}), ({"CavityYDim", "CavityYDim"})}
                Dim v As String = ParamText(att, n(0))
                If v IsNot Nothing Then LetMember(mStruct, n(1), v.Trim)
            Next
        End Sub

        ''' <summary>
        ''' Forces the lazy read before a getter or setter touches mStruct, and ignores the result.
        ''' On an object that is not a cavity, getters read the default structure, and setters
        ''' change it without storing anything, because Save exits when nothing was read.
        ''' </summary>
        Private Sub R()
            Dim ok As Boolean = PrepareCavityForRead
        End Sub

        ''' <summary>A slot cut stores its diameter, depth and width (circle 0) in metres; they are
        ''' read in the unit asked for and written back in metres.</summary>
        Private Shared Sub ScaleSlot(ByVal st As CCavityStructure, ByVal k As Double)
            ' Each value is converted to a number, scaled by k and rounded to 9 decimals, which
            ' drops floating-point tails. For example, 0.006 with k = 1000 gives "6".
            Dim f As Func(Of Object, String) = Function(v) Math.Round(ToDbl(v) * k, 9).ToString(Globalization.CultureInfo.InvariantCulture)
            st.SetCircleDia(0, f(st.GetCircleDia(0)))
            st.SetCircleDepth(0, f(st.GetCircleDepth(0)))
            st.SetCircleAngle(0, f(st.GetCircleAngle(0)))
        End Sub

        ''' <summary>A structure from its stored string (CCavityStructure.GetString).</summary>
        Friend Shared Function LoadStruct(ByVal s As String) As CCavityStructure
            ' Always builds a fresh structure. Save uses this to make a scaled copy of a slot, so
            ' mStruct keeps values in the user's unit.
            Dim st As New CCavityStructure
            st.SetFromString(s)
            Return st
        End Function

        Private Shared Function IsSketchFeature(ByVal f As Feature) As Boolean
            Dim t As String = Str(f.GetTypeName2)
            ' Both 2D and 3D sketches count as sketch features.
            Return t = "ProfileFeature" OrElse t = "3DProfileFeature"
        End Function

        Private Sub ReadRevolveAttribute(ByVal att As Attribute)
            ' Starts from an empty structure, so any member whose parameter is missing keeps the
            ' structure's default.
            mStruct = New CCavityStructure
            mCavityVersion = Str(ParamText(att, "CavityVersion"))
            ' These values go in by member name through LetMember, and a stored " " stands for "".
            ' Each name must match a CCavityStructure member.
            Dim simple As String() = {"CavityID", "CavityIDMachining", "FPEnvelopeAngle", "CavityName", "ThreadSize", "ThreadPitch",
                "ThreadCircle", "ThreadClass", "ThreadCircle1", "ThreadSize1", "ThreadPitch1", "ThreadClass1", "NumberofPorts",
                "FootPrintOEMName", "PlugPort", "PlugHeadHeight", "InsertionDepth", "MaxPressure", "AssemblyName",
                "PortApplicationName", "EnvelopDimensions", "IsSunCavity", "Step0Dia", "Step0Depth", "Step0Angle", "LSCircleNumber",
                "LSDepth", "IsFootPrint", "CavityXDim", "CavityYDim", "IsDimensionedFromThisCav", "StandardSpotfaceDia",
                "StandardSpotfaceDepth", "MaxCircle12Dia", "Free1", "Free2", "Free3", "Free4", "Free5", "Free6", "Free7", "Free8",
                "Free9", "Free10"}
            For Each n As String In simple
                Dim v As String = ParamText(att, n)
                If v IsNot Nothing Then LetMember(mStruct, n, If(v = " ", "", v))
            Next
            ' Tool-chart values are numbered 1..7 per field, for example ToolChartDepth3.
            For i As Integer = 1 To 7
                For Each n As String In {"ToolChartDepth", "ToolChartDia", "ToolChartOperation", "ToolChartTool"}
                    Dim v As String = ParamText(att, n & i)
                    If v IsNot Nothing Then LetMember(mStruct, n & i, If(v = " ", "", v))
                Next
            Next
            ' The flags are stored as numbers (1 / 0).
            For Each n As String In {"IsFootPrint", "IsSunCavity", "IsDimensionedFromThisCav"}
                Dim p As Parameter = TryCast(att.GetParameter(n), Parameter)
                ' A flag whose string value is blank is read from its number instead, and any
                ' nonzero value is True; for example, 1.0 gives True. A flag with a string value
                ' keeps the text set above.
                If p IsNot Nothing AndAlso Str(p.GetStringValue).Trim = "" Then LetMember(mStruct, n, p.GetDoubleValue <> 0)
            Next
            LetMember(mStruct, "FootPrintID", Clean(ParamText(att, "FOOTPRINTID")))
            ' CavityTypeL is used only when the CavityType parameter is absent, not when it is
            ' blank.
            LetMember(mStruct, "CavityType", Clean(If(ParamText(att, "CavityType"), ParamText(att, "CavityTypeL"))))
            ' AngleAlpha/AngleBeta hold the dimension names; the value is the dimension's.
            For Each n As String In {"AngleAlpha", "AngleBeta"}
                Dim v As String = Clean(ParamText(att, n))
                ' The parameter holds either a number or a dimension name. The name is remembered
                ' here so that Save writes the name back.
                mParamNames(n) = v
                Dim val As Double = DimensionValue(v)
                ' The value comes from this feature's dimension named by the part before "@".
                ' Numeric text is used directly instead.
                If IsNumeric(v) Then val = ToDbl(v)
                ' Beta names the D1 of the cavity's work plane, at 90 - beta to the offset plane.
                Dim wp As Feature = If(n = "AngleBeta" AndAlso v <> "" AndAlso Not IsNumeric(v), TaggedFeature("WORKPLANEID"), Nothing)
                Dim wd As Dimension = If(wp Is Nothing, Nothing, TryCast(wp.Parameter(v.Split("@"c)(0)), Dimension))
                ' The dimension is in radians: the value is 90 minus it in degrees. For example,
                ' 0.5235987756 rad (30°) gives 60.
                If wd IsNot Nothing Then val = Math.Round(90 - wd.SystemValue * 180 / Math.PI, 9)
                LetMember(mStruct, n, val)
            Next
            For i As Short = 0 To 12
                ' Each "dimName;value" entry is split by NameValue, which stores the name under a
                ' key such as "CircleDepth3".
                mStruct.SetCircleDia(i, NameValue(ParamText(att, "CircleDia" & i), "CircleDia" & i))
                mStruct.SetCircleDepth(i, NameValue(ParamText(att, "CircleDepth" & i), "CircleDepth" & i))
                mStruct.SetCircleAngle(i, NameValue(ParamText(att, "CircleAngle" & i), "CircleAngle" & i))
            Next
            For i As Short = 1 To 6
                mStruct.SetPortNetName(i, Clean(ParamText(att, "Port" & i & "NetName")))
                mStruct.SetPortDiameter(i, Clean(ParamText(att, "Port" & i & "Diameter")))
                mStruct.SetPortDepth(i, Clean(ParamText(att, "Port" & i & "Depth")))
                mStruct.SetPortConnectingCavity(i, Clean(ParamText(att, "Port" & i & "ConnectingCavity")))
                ' The ports' ParametersName is only remembered in mParamNames; it does not go into
                ' the structure.
                mParamNames("Port" & i & "ParametersName") = Clean(ParamText(att, "Port" & i & "ParametersName"))
            Next
            For i As Short = 1 To 7
                Dim op As String = ParamText(att, "MachineOperation" & i)
                ' When the operation parameter is missing, the whole step is skipped, and the
                ' tool, diameter and depth are not read either.
                If op Is Nothing Then Continue For
                mStruct.SetMachineOperation(i, Clean(op))
                mStruct.SetMachineTool(i, Clean(ParamText(att, "MachineTool" & i)))
                mStruct.SetMachineDia(i, Clean(ParamText(att, "MachineDia" & i)))
                mStruct.SetMachineDepth(i, Clean(ParamText(att, "MachineDepth" & i)))
            Next
        End Sub

        Private Shared Function Clean(ByVal s As String) As String
            ' Both Nothing and the storage placeholder " " read as "".
            If s Is Nothing Then Return ""
            If s = " " Then Return ""
            Return s
        End Function

        ''' <summary>"dimName;value" -> value, remembering the dimension name.</summary>
        Private Function NameValue(ByVal s As String, ByVal key As String) As String
            ' For example, "D1@Sketch1;12.5" stores "D1@Sketch1" under key and returns "12.5".
            ' Only the first ";" splits. Text without ";" is returned whole and leaves any earlier
            ' name for key unchanged. A stored ";12.5" records the name as "".
            s = Clean(s)
            Dim k As Integer = s.IndexOf(";"c)
            If k < 0 Then Return s
            mParamNames(key) = s.Substring(0, k)
            Return s.Substring(k + 1)
        End Function

        Private Function DimensionValue(ByVal dimName As String) As Double
            If dimName = "" OrElse mFeature Is Nothing Then Return 0
            Try
                ' Only the part before "@" is passed to Feature.Parameter. Any failure, or a
                ' missing dimension, gives 0.
                Dim d As Object = mFeature.Parameter(dimName.Split("@"c)(0))
                If d IsNot Nothing Then Return CDbl(d.Value)
            Catch ex As Exception
            End Try
            Return 0
        End Function

        Private Shared Function ParseVector(ByVal s As String) As Double()
            If s Is Nothing Then Return Nothing
            ' "x;y;z" becomes three doubles. Fewer than three parts gives Nothing, and parts
            ' beyond the third are ignored.
            Dim p As String() = s.Split(";"c)
            If p.Length < 3 Then Return Nothing
            Return {ToDbl(p(0)), ToDbl(p(1)), ToDbl(p(2))}
        End Function

        ''' <summary>Writes the values back to the cavity's attribute; an advanced hole whose steps
        ''' changed is redefined from them.</summary>
        Public Sub Update(Optional ByVal rebuild As Boolean = False)
            If Not PrepareCavityForRead Then Exit Sub
            ' The attribute is written before any redefinition, so the stored values are new even
            ' if the hole redefinition later fails.
            Save()
            ' Only an advanced hole is rebuilt from its steps, and only when the step text differs
            ' from the snapshot. Other field changes leave the geometry alone.
            If mKind = Kind.AdvHole AndAlso Steps() <> mSteps Then RedefineHole()
            If rebuild AndAlso swModel IsNot Nothing Then swModel.EditRebuild3()
        End Sub

        ''' <summary>The steps (circles 0..12) the hole is built from.</summary>
        Private Function Steps() As String
            ' Builds one "dia;depth;angle|" group for each of the 13 rows, for example
            ' "10;5;90|6;20;59|...". Update compares this text with mSteps.
            Dim s As String = ""
            For i As Short = 0 To 12
                s &= mStruct.GetCircleDia(i) & ";" & mStruct.GetCircleDepth(i) & ";" & mStruct.GetCircleAngle(i) & "|"
            Next
            Return s
        End Function

        ''' <summary>The hole's elements from its steps, as CavityByRevolution builds them (without
        ''' the port openings): each step straight down to its depth (rows 1..11 below row 0), a cone
        ''' at its angle down to the next step, the last one ending in its drill point.</summary>
        Private Sub RedefineHole()
            ' Each row with a nonzero diameter gives (diameter, absolute depth, angle) in internal
            ' units. Rows 1..11 have row 0's depth added, because they are measured from the
            ' bottom of row 0. Rows 0 and 12 are taken as stored.
            Dim u As New Utility, rows As New List(Of Double())
            For i As Short = 0 To 12
                Dim d As Double = u.ChangeValueInInternalUnit(GetCircleDia(i), mUnit)
                If d = 0 Then Continue For
                Dim z As Double = u.ChangeValueInInternalUnit(GetCircleDepth(i), mUnit)
                If i > 0 AndAlso i < 12 Then z += u.ChangeValueInInternalUnit(GetCircleDepth(0), mUnit)
                rows.Add({d, z, u.ChangeValueInInternalUnitAngle(GetCircleAngle(i), swAngleUnit_e.swDEGREES)})
            Next
            ' drawn is the depth already reached by the elements added so far. Each new element
            ' starts there.
            Dim els As New List(Of Object), drawn As Double = 0
            For r As Integer = 0 To rows.Count - 1
                Dim last As Boolean = r = rows.Count - 1
                ' A straight element runs from drawn down to the row's depth when that is deeper.
                ' Its drill point is π (flat) for every row except the last, which gets twice its
                ' angle; for example, 59° gives 118°.
                If rows(r)(1) > drawn Then els.Add(HoleElement(True, rows(r)(0), rows(r)(1) - drawn, If(last, 2 * rows(r)(2), Math.PI))) : drawn = rows(r)(1)
                ' No cone follows the last row or a row whose angle is 90°, which is a flat
                ' shoulder.
                If last OrElse Math.Abs(rows(r)(2) - Math.PI / 2) < 0.000000001 Then Continue For
                ' The cone length is the diameter drop divided by 2·tan(angle), capped so it never
                ' passes the next row's depth. For example, 10 to 6 at 45° gives (10 − 6) / 2 = 2.
                ' A wider next row gives a negative length and no cone.
                Dim cone As Double = Math.Min((rows(r)(0) - rows(r + 1)(0)) / (2 * Math.Tan(rows(r)(2))), rows(r + 1)(1) - drawn)
                If cone > 0 Then els.Add(HoleElement(False, rows(r)(0), cone, 2 * rows(r)(2))) : drawn += cone
            Next
            Dim def As AdvancedHoleFeatureData = mFeature.GetDefinition
            ' AccessSelections must run before the elements are replaced, and ModifyDefinition
            ' applies the new definition to the feature.
            def.AccessSelections(swModel, Nothing)
            def.SetNearSideElements(els.ToArray)
            mFeature.ModifyDefinition(def, swModel, Nothing)
            ' The snapshot is refreshed so that the next Update does not redefine the hole again.
            mSteps = Steps()
        End Sub

        ''' <summary>A straight element (angle: its drill point) or a cone (angle: its included angle).</summary>
        Private Function HoleElement(ByVal straight As Boolean, ByVal dia As Double, ByVal depth As Double, ByVal angle As Double) As Object
            ' A straight element is made for a step and a countersink element for a cone.
            Dim e As AdvancedHoleElementData = swModel.Extension.CreateAdvancedHoleElementData(If(straight, swAdvancedHoleElementTypes_e.swAdvancedHoleElementType_Straight, swAdvancedHoleElementTypes_e.swAdvancedHoleElementType_Countersink))
            ' Standard, fastener and size only pick a valid table entry for the unit; the diameter overrides them.
            If mUnit = swLengthUnit_e.swINCHES Then
                e.Standard = 0 : e.FastenerType = If(straight, 18, 16) : e.Size = "1/4"
            Else
                e.Standard = 1 : e.FastenerType = If(straight, 39, 37) : e.Size = If(straight, "Ø5.0", "M5")
            End If
            ' The diameter override makes the given diameter win over the table size, and the
            ' depth is blind.
            e.Orientation = 0 : e.Diameter = dia : e.BlindDepth = depth : e.EndCondition = swEndConditions_e.swEndCondBlind : e.DiameterOverride = True
            If straight Then
                Dim s As StraightElementData = e
                ' With the override set, the drill point uses the given angle instead of the
                ' table's angle.
                s.EndShape = 0 : s.DrillPointAngle = angle : s.DrillPointAngleOverride = True
            Else
                Dim c As CountersinkElementData = e
                ' The override flags make the cone keep the given depth and included angle.
                c.EndConditionOverride = True : c.AngleOverride = True : c.Angle = angle
            End If
            Return e
        End Function

        ''' <summary>Writes the values back to the cavity's attribute (each setter does; the hole
        ''' waits for Update).</summary>
        Private Sub Save()
            ' Nothing is written before a successful read, so setters called on a non-cavity leave
            ' the part unchanged.
            If Not mRead Then Exit Sub
            Select Case mKind
                Case Kind.AdvHole, Kind.Virtual
                    ' A hole or virtual cavity rewrites its whole structure string in one
                    ' parameter.
                    SetParamText(mAttr, "FeatureCavityStructure", mStruct.GetString)
                Case Kind.Slot
                    ' A slot writes a copy scaled back to metres, so mStruct stays in the user's
                    ' unit for further edits.
                    Dim st As CCavityStructure = LoadStruct(mStruct.GetString)
                    ScaleSlot(st, Utility.UnitFactor(mUnit))
                    SetParamText(mAttr, "FeatureCavityStructure", st.GetString)
                Case Kind.Revolve
                    ' A revolve writes back only these named values; for example, CavityName,
                    ' CavityType and FootPrintID are left as stored. An empty value is written as
                    ' " ", the placeholder the reader turns back into "".
                    For Each n As String In {"CavityID", "CavityIDMachining", "FPEnvelopeAngle", "PortApplicationName", "Free1", "Free3",
                                             "Free5", "Free6", "Free7", "Free8", "Free9", "Free10", "EnvelopDimensions", "InsertionDepth",
                                             "ThreadCircle", "ThreadSize", "ThreadPitch", "ThreadClass", "ThreadCircle1", "ThreadSize1",
                                             "ThreadPitch1", "ThreadClass1", "PlugHeadHeight", "MaxPressure", "LSDepth"}
                        ' Each value is read by member name through CallByName, so every listed
                        ' name must be a CCavityStructure property.
                        Dim v As String = Str(CallByName(mStruct, n, CallType.Get))
                        SetParamText(mAttr, n, If(v = "", " ", v))
                    Next
                    ' An angle read from a dimension keeps its name there until it is set.
                    For Each n As String In {"AngleAlpha", "AngleBeta"}
                        ' A remembered dimension name is written back instead of the number until
                        ' the angle setter removes it.
                        SetParamText(mAttr, n, If(PName(n) <> "", PName(n), Str(CallByName(mStruct, n, CallType.Get))))
                    Next
                    For i As Short = 0 To 12
                        ' Each circle is always written as "name;value". With no known name this
                        ' is ";value", which NameValue reads back as the same value.
                        SetParamText(mAttr, "CircleDia" & i, PName("CircleDia" & i) & ";" & Str(mStruct.GetCircleDia(i)))
                        SetParamText(mAttr, "CircleDepth" & i, PName("CircleDepth" & i) & ";" & Str(mStruct.GetCircleDepth(i)))
                        SetParamText(mAttr, "CircleAngle" & i, PName("CircleAngle" & i) & ";" & Str(mStruct.GetCircleAngle(i)))
                    Next
                    For i As Short = 1 To 6
                        ' Only the net, diameter, depth and connecting cavity of each port are
                        ' written; the port type and flow stay in mStruct.
                        SetParamText(mAttr, "Port" & i & "NetName", NonEmpty(mStruct.GetPortNetName(i)))
                        SetParamText(mAttr, "Port" & i & "Diameter", NonEmpty(mStruct.GetPortDiameter(i)))
                        SetParamText(mAttr, "Port" & i & "Depth", NonEmpty(mStruct.GetPortDepth(i)))
                        SetParamText(mAttr, "Port" & i & "ConnectingCavity", NonEmpty(mStruct.GetPortConnectingCavity(i)))
                    Next
                    For i As Short = 1 To 7
                        SetParamText(mAttr, "MachineOperation" & i, NonEmpty(mStruct.GetMachineOperation(i)))
                        SetParamText(mAttr, "MachineTool" & i, NonEmpty(mStruct.GetMachineTool(i)))
                        SetParamText(mAttr, "MachineDia" & i, NonEmpty(mStruct.GetMachineDia(i)))
                        SetParamText(mAttr, "MachineDepth" & i, NonEmpty(mStruct.GetMachineDepth(i)))
                    Next
            End Select
            ' Written for every kind, even when the value is empty.
            SetParamText(mAttr, "AddedOrificeData", mAddedOrifice)
        End Sub

        Private Function PName(ByVal key As String) As String
            Dim s As String = ""
            ' Returns "" for a key with no remembered name.
            mParamNames.TryGetValue(key, s)
            Return s
        End Function

        Private Shared Function NonEmpty(ByVal v As Object) As String
            Dim s As String = Str(v)
            ' Empty text is stored as the " " placeholder.
            Return If(s = "", " ", s)
        End Function

        ''' <summary>Copies this cavity's values into a structure (the structure keeps its own
        ''' CavityID unless keepIDs is False).</summary>
        Public Sub CopyDataInStructure(ByRef oStructure As CCavityStructure, Optional ByVal keepIDs As Boolean = False)
            If Not PrepareCavityForRead Then Exit Sub
            If oStructure Is Nothing Then oStructure = New CCavityStructure
            ' The target's IDs are saved before CopyCommon overwrites them. They are restored only
            ' when keepIDs is True and the target already had a CavityID.
            Dim id As String = oStructure.CavityID, comp As String = oStructure.ComponentID
            CopyCommon(mStruct, oStructure)
            If keepIDs AndAlso Str(id) <> "" Then oStructure.CavityID = id : oStructure.ComponentID = comp
            ' Face letter, centre and axis are worked out from the geometry. The centre and axis
            ' are set only when they could be found.
            oStructure.FaceLocation = FaceLocation
            Dim p As MathPoint = Nothing, v As MathVector = Nothing
            If CavityCenterModelCord(p) Then oStructure.SetCavityCenterModelCord(p)
            If CavityAxis(v) Then oStructure.SetCavityAxis(v)
        End Sub

        ''' <summary>Fills a catalogue object (Cavity, CORing, CUnderCut, CSlot) from this cavity.</summary>
        Public Sub PopulateCavityObject(ByRef oCavity As Object)
            ' An object that is not a cavity, or a Nothing target, leaves the target untouched.
            If Not PrepareCavityForRead OrElse oCavity Is Nothing Then Exit Sub
            CopyCommon(mStruct, oCavity)
        End Sub

#End Region

#Region "Identity and state"

        Public ReadOnly Property swFeature As Feature
            Get
                Return mFeature
            End Get
        End Property

        Public ReadOnly Property IsAdvanceHoleCavity As Boolean
            Get
                Return PrepareCavityForRead AndAlso mKind = Kind.AdvHole
            End Get
        End Property

        Public ReadOnly Property IsVirtual As Boolean
            Get
                Return PrepareCavityForRead AndAlso mKind = Kind.Virtual
            End Get
        End Property

        Public ReadOnly Property IsActiveCavity As Boolean
            Get
                If mFeature Is Nothing Then Return False
                Try
                    ' Suppression is read for the active configuration. A Nothing result, or any
                    ' error, counts as active.
                    Dim s As Object = mFeature.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                    If s Is Nothing Then Return True
                    Return Not CBool(s(0))
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property

        ''' <summary>The feature's name; read from a face, that face's hole: ComponentID-PortApplicationName
        ''' (a bolt hole of a group, as Locate lists it).</summary>
        Public ReadOnly Property DisplayName As String
            Get
                ' A cavity read from a face is named after that face's own hole, for example
                ' "C12-P3", and not after the shared feature.
                If mFace IsNot Nothing AndAlso PortApplicationName <> "" Then Return ComponentID & "-" & PortApplicationName
                If mFeature IsNot Nothing Then Return mFeature.Name
                Return ComponentID
            End Get
        End Property

        Public ReadOnly Property CavityVersion As String
            Get
                ' The attribute's CavityVersion parameter wins over the structure's value.
                If PrepareCavityForRead AndAlso mCavityVersion <> "" Then Return mCavityVersion
                Return Str(mStruct.CavityVersion)
            End Get
        End Property

        Public ReadOnly Property CavityID As String
            Get
                R()
                Return Str(mStruct.CavityID)
            End Get
        End Property

        Public Property ComponentID As String
            Get
                R()
                Dim c As String = Str(mStruct.ComponentID)
                ' With no stored ID, the feature name is used with its "-<PortApplicationName>"
                ' suffix removed; for example, "C12-P" with port "P" gives "C12".
                If c = "" AndAlso mFeature IsNot Nothing Then
                    c = mFeature.Name
                    Dim p As String = Str(mStruct.PortApplicationName)
                    If p <> "" AndAlso c.EndsWith("-" & p) Then c = c.Substring(0, c.Length - p.Length - 1)
                End If
                Return c
            End Get
            Set(ByVal value As String)
                R()
                ' An insert names the feature <ID>-<PortApplicationName>: the name follows the ID.
                Dim name As String = ComponentID & "-" & PortApplicationName
                mStruct.ComponentID = value : Save()
                If mFeature IsNot Nothing AndAlso mFeature.Name = name Then mFeature.Name = value & "-" & PortApplicationName
            End Set
        End Property

        Public ReadOnly Property FootPrintID As String
            Get
                R()
                Return Str(mStruct.FootPrintID)
            End Get
        End Property

        Public ReadOnly Property IsFootPrint As Boolean
            Get
                Return PrepareCavityForRead AndAlso Bool(mStruct.IsFootPrint)
            End Get
        End Property

        Public ReadOnly Property IsDimensionedFromThisCav As Boolean
            Get
                Return PrepareCavityForRead AndAlso Bool(mStruct.IsDimensionedFromThisCav)
            End Get
        End Property

        Public ReadOnly Property IsSunCavity As Boolean
            Get
                Return PrepareCavityForRead AndAlso Bool(mStruct.IsSunCavity)
            End Get
        End Property

        Private Shared Function Bool(ByVal v As Object) As Boolean
            ' Only TRUE, 1, -1 and YES count, after trimming and upper-casing; for example, " yes"
            ' is True and "2" is False.
            Dim s As String = Str(v).Trim.ToUpperInvariant
            Return s = "TRUE" OrElse s = "1" OrElse s = "-1" OrElse s = "YES"
        End Function

        ''' <summary>A built-in undercut / O-ring: the footprint member generated from the cavity
        ''' (Free6 "UC" / "OR").</summary>
        Public ReadOnly Property IsBulitInUC As Boolean
            Get
                R()
                Return Bool(mStruct.IsBuiltInUC)
            End Get
        End Property

        Public ReadOnly Property IsBulitInOR As Boolean
            Get
                R()
                ' Any cavity whose type starts with "OR" and that has a non-empty Free1 counts.
                Return UCase(Str(mStruct.CavityType)).StartsWith("OR") AndAlso Str(mStruct.Free1) <> ""
            End Get
        End Property

        Public ReadOnly Property UpdateNetFlag As String
            Get
                ' Only reports whether the object reads as a cavity, as "1" or "0".
                Return If(PrepareCavityForRead, "1", "0")
            End Get
        End Property

        Public Property AddedOrificeData As String
            Get
                R()
                ' The AddedOrificeData parameter read from the attribute wins over the structure's
                ' member.
                If mAddedOrifice <> "" Then Return mAddedOrifice
                Return Str(mStruct.AddedOrificeData)
            End Get
            Set(ByVal value As String)
                ' The setter updates both copies and saves at once.
                R() : mAddedOrifice = Str(value)
                LetMember(mStruct, "AddedOrificeData", value)
                Save()
            End Set
        End Property

        ''' <summary>Adds a machining operation (CCavityStructure.AddedOperation) to the first free
        ''' slot of 1..12.</summary>
        Public Sub AddOperation(ByVal operation As Object, Optional ByVal save As Boolean = True)
            If Not PrepareCavityForRead Then Exit Sub
            ' The operation goes into the first slot of 1..12 whose StepIndex is -1. When all
            ' twelve slots are taken, it is dropped without notice.
            For i As Short = 1 To 12
                If mStruct.GetAddedOperation(i).StepIndex = -1 Then
                    mStruct.SetAddedOperation(i, CType(operation, CCavityStructure.AddedOperation))
                    Exit For
                End If
            Next
            ' Update both writes the attribute and, for a hole, rebuilds it when the steps
            ' changed.
            If save Then Update(False)
        End Sub

#End Region

#Region "Values from the structure"

        Public Property AngleAlpha As String
            Get
                R() : Return Str(mStruct.AngleAlpha)
            End Get
            Set(ByVal value As String)
                ' The value is converted to a number, and the remembered dimension name is
                ' dropped, so Save then writes the number.
                R() : mStruct.AngleAlpha = ToDbl(value) : mParamNames.Remove("AngleAlpha") : Save()
            End Set
        End Property
        Public Property AngleBeta As String
            Get
                R() : Return Str(mStruct.AngleBeta)
            End Get
            Set(ByVal value As String)
                R() : mStruct.AngleBeta = ToDbl(value) : mParamNames.Remove("AngleBeta") : Save()
            End Set
        End Property
        Public Property CavityIDMachining As String
            Get
                R() : Return Str(mStruct.CavityIDMachining)
            End Get
            Set(ByVal value As String)
                R() : mStruct.CavityIDMachining = value : Save()
            End Set
        End Property
        Public ReadOnly Property CavityName As String
            Get
                R() : Return Str(mStruct.CavityName)
            End Get
        End Property
        Public ReadOnly Property CavityType As String
            Get
                R() : Return Str(mStruct.CavityType)
            End Get
        End Property
        Public ReadOnly Property CavityXDim As String
            Get
                R() : Return Str(mStruct.CavityXDim)
            End Get
        End Property
        Public ReadOnly Property CavityYDim As String
            Get
                R() : Return Str(mStruct.CavityYDim)
            End Get
        End Property
        Public ReadOnly Property EnvelopDimensions As String
            Get
                R() : Return Str(mStruct.EnvelopDimensions)
            End Get
        End Property
        Public ReadOnly Property FootPrintOEMName As String
            Get
                R() : Return Str(mStruct.FootPrintOEMName)
            End Get
        End Property
        Public Property FPEnvelopeAngle As String
            Get
                R() : Return Str(mStruct.FPEnvelopeAngle)
            End Get
            Set(ByVal value As String)
                R() : mStruct.FPEnvelopeAngle = value : Save()
            End Set
        End Property
        Public Property Free1 As String
            Get
                R() : Return Str(mStruct.Free1)
            End Get
            Set(ByVal value As String)
                R() : mStruct.Free1 = value : Save()
            End Set
        End Property
        Public ReadOnly Property Free3 As String
            Get
                R() : Return Str(mStruct.Free3)
            End Get
        End Property
        Public ReadOnly Property Free5 As String
            Get
                R() : Return Str(mStruct.Free5)
            End Get
        End Property
        Public ReadOnly Property Free6 As String
            Get
                R() : Return Str(mStruct.Free6)
            End Get
        End Property
        Public Property Free7 As String
            Get
                R() : Return Str(mStruct.Free7)
            End Get
            Set(ByVal value As String)
                R() : mStruct.Free7 = value : Save()
            End Set
        End Property
        Public Property Free8 As String
            Get
                R() : Return Str(mStruct.Free8)
            End Get
            Set(ByVal value As String)
                ' Written through LetMember by name, unlike the neighbouring setters.
                R() : LetMember(mStruct, "Free8", value) : Save()
            End Set
        End Property
        Public Property Free9 As String
            Get
                R() : Return Str(mStruct.Free9)
            End Get
            Set(ByVal value As String)
                R() : mStruct.Free9 = value : Save()
            End Set
        End Property
        Public ReadOnly Property Free10 As String
            Get
                R() : Return Str(mStruct.Free10)
            End Get
        End Property
        Public Property InsertionDepth As String
            Get
                R() : Return Str(mStruct.InsertionDepth)
            End Get
            Set(ByVal value As String)
                R() : mStruct.InsertionDepth = value : Save()
            End Set
        End Property
        Public ReadOnly Property LSCircleNumber As String
            Get
                R() : Return Str(mStruct.LSCircleNumber)
            End Get
        End Property
        Public Property LSDepth As String
            Get
                R() : Return Str(mStruct.LSDepth)
            End Get
            Set(ByVal value As String)
                R() : mStruct.LSDepth = value : Save()
            End Set
        End Property
        Public ReadOnly Property MaxCircle12Dia As String
            Get
                R() : Return Str(mStruct.MaxCircle12Dia)
            End Get
        End Property
        Public Property MaxPressure As String
            Get
                R() : Return Str(mStruct.MaxPressure)
            End Get
            Set(ByVal value As String)
                R() : mStruct.MaxPressure = value : Save()
            End Set
        End Property
        Public Property PlugHeadHeight As String
            Get
                R() : Return Str(mStruct.PlugHeadHeight)
            End Get
            Set(ByVal value As String)
                R() : mStruct.PlugHeadHeight = value : Save()
            End Set
        End Property
        Public ReadOnly Property PlugPort As String
            Get
                R() : Return Str(mStruct.PlugPort)
            End Get
        End Property
        Public ReadOnly Property NumberOfPorts As Short
            Get
                R()
                ' A value outside the Short range throws OverflowException.
                Dim n As Short = CShort(ToDbl(mStruct.NumberofPorts))
                Return n
            End Get
        End Property
        Public ReadOnly Property NumberOfSteps As Short
            Get
                R()
                Dim n As Short = 0
                ' Counts the non-blank diameters of rows 0..11. The drill row 12 is left out, and
                ' empty rows in between are skipped rather than ending the count.
                For i As Short = 0 To 11
                    If Str(mStruct.GetCircleDia(i)).Trim <> "" Then n += 1S
                Next
                Return n
            End Get
        End Property
        Public Property OffsetDistance As String
            Get
                R() : Return Str(mStruct.OffsetDistance)
            End Get
            Set(ByVal value As String)
                R() : mStruct.OffsetDistance = value : Save()
            End Set
        End Property
        Public ReadOnly Property PortApplicationName As String
            Get
                R() : Return Str(mStruct.PortApplicationName)
            End Get
        End Property
        Public ReadOnly Property PreferredFaces As Integer
            Get
                R() : Return CInt(ToDbl(mStruct.PreferredFaces))
            End Get
        End Property
        Public Property ThreadSize As String
            Get
                R() : Return Str(mStruct.ThreadSize)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadSize = value : Save()
            End Set
        End Property
        Public Property ThreadPitch As String
            Get
                R() : Return Str(mStruct.ThreadPitch)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadPitch = value : Save()
            End Set
        End Property
        Public Property ThreadCircle As String
            Get
                R() : Return Str(mStruct.ThreadCircle)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadCircle = value : Save()
            End Set
        End Property
        Public Property ThreadClass As String
            Get
                R() : Return Str(mStruct.ThreadClass)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadClass = value : Save()
            End Set
        End Property
        Public Property ThreadSize1 As String
            Get
                R() : Return Str(mStruct.ThreadSize1)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadSize1 = value : Save()
            End Set
        End Property
        Public Property ThreadPitch1 As String
            Get
                R() : Return Str(mStruct.ThreadPitch1)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadPitch1 = value : Save()
            End Set
        End Property
        Public Property ThreadCircle1 As String
            Get
                R() : Return Str(mStruct.ThreadCircle1)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadCircle1 = value : Save()
            End Set
        End Property
        Public Property ThreadClass1 As String
            Get
                R() : Return Str(mStruct.ThreadClass1)
            End Get
            Set(ByVal value As String)
                R() : mStruct.ThreadClass1 = value : Save()
            End Set
        End Property

        ' Circles 0..12 (row 0 is the spot face/first step, row 12 the drill).
        Public Function GetCircleDia(ByVal i As Short) As String
            R() : Return Str(mStruct.GetCircleDia(i))
        End Function
        Public Function GetCircleDepth(ByVal i As Short) As String
            R() : Return Str(mStruct.GetCircleDepth(i))
        End Function
        Public Function GetCircleAngle(ByVal i As Short) As String
            R() : Return Str(mStruct.GetCircleAngle(i))
        End Function
        Public Sub SetCircleDia(ByVal i As Short, ByVal v As Object)
            ' The circle setters do not save; the values reach the part only when Update or
            ' another saving setter runs. Circle0Depth and Circle12Depth do save.
            R() : mStruct.SetCircleDia(i, Str(v))
        End Sub
        Public Sub SetCircleDepth(ByVal i As Short, ByVal v As Object)
            R() : mStruct.SetCircleDepth(i, Str(v))
        End Sub
        Public Sub SetCircleAngle(ByVal i As Short, ByVal v As Object)
            R() : mStruct.SetCircleAngle(i, Str(v))
        End Sub
        ''' <summary>The dimension name the revolve profile gave a circle depth ("" for holes).</summary>
        Public Function GetCircleDepthParamName(ByVal i As Short) As String
            ' Holes and virtual cavities never fill mParamNames with circle names, so they always
            ' get "" here.
            R() : Return PName("CircleDepth" & i)
        End Function

        Public ReadOnly Property Circle0Dia As String
            Get
                Return GetCircleDia(0)
            End Get
        End Property
        Public Property Circle0Depth As String
            Get
                Return GetCircleDepth(0)
            End Get
            Set(ByVal value As String)
                SetCircleDepth(0, value) : Save()
            End Set
        End Property
        Public ReadOnly Property Circle0Angle As String
            Get
                Return GetCircleAngle(0)
            End Get
        End Property
        Public ReadOnly Property Circle1Dia As String
            Get
                Return GetCircleDia(1)
            End Get
        End Property
        Public ReadOnly Property Circle1Depth As String
            Get
                Return GetCircleDepth(1)
            End Get
        End Property
        Public ReadOnly Property Circle1Angle As String
            Get
                Return GetCircleAngle(1)
            End Get
        End Property
        Public ReadOnly Property Circle2Dia As String
            Get
                Return GetCircleDia(2)
            End Get
        End Property
        Public ReadOnly Property Circle2Depth As String
            Get
                Return GetCircleDepth(2)
            End Get
        End Property
        Public ReadOnly Property Circle2Angle As String
            Get
                Return GetCircleAngle(2)
            End Get
        End Property
        Public ReadOnly Property Circle3Dia As String
            Get
                Return GetCircleDia(3)
            End Get
        End Property
        Public ReadOnly Property Circle3Depth As String
            Get
                Return GetCircleDepth(3)
            End Get
        End Property
        Public ReadOnly Property Circle3Angle As String
            Get
                Return GetCircleAngle(3)
            End Get
        End Property
        Public ReadOnly Property Circle4Dia As String
            Get
                Return GetCircleDia(4)
            End Get
        End Property
        Public ReadOnly Property Circle4Depth As String
            Get
                Return GetCircleDepth(4)
            End Get
        End Property
        Public ReadOnly Property Circle4Angle As String
            Get
                Return GetCircleAngle(4)
            End Get
        End Property
        Public ReadOnly Property Circle5Dia As String
            Get
                Return GetCircleDia(5)
            End Get
        End Property
        Public ReadOnly Property Circle5Depth As String
            Get
                Return GetCircleDepth(5)
            End Get
        End Property
        Public ReadOnly Property Circle5Angle As String
            Get
                Return GetCircleAngle(5)
            End Get
        End Property
        Public ReadOnly Property Circle6Dia As String
            Get
                Return GetCircleDia(6)
            End Get
        End Property
        Public ReadOnly Property Circle6Depth As String
            Get
                Return GetCircleDepth(6)
            End Get
        End Property
        Public ReadOnly Property Circle6Angle As String
            Get
                Return GetCircleAngle(6)
            End Get
        End Property
        Public ReadOnly Property Circle7Dia As String
            Get
                Return GetCircleDia(7)
            End Get
        End Property
        Public ReadOnly Property Circle7Depth As String
            Get
                Return GetCircleDepth(7)
            End Get
        End Property
        Public ReadOnly Property Circle7Angle As String
            Get
                Return GetCircleAngle(7)
            End Get
        End Property
        Public ReadOnly Property Circle8Dia As String
            Get
                Return GetCircleDia(8)
            End Get
        End Property
        Public ReadOnly Property Circle8Depth As String
            Get
                Return GetCircleDepth(8)
            End Get
        End Property
        Public ReadOnly Property Circle8Angle As String
            Get
                Return GetCircleAngle(8)
            End Get
        End Property
        Public ReadOnly Property Circle9Dia As String
            Get
                Return GetCircleDia(9)
            End Get
        End Property
        Public ReadOnly Property Circle9Depth As String
            Get
                Return GetCircleDepth(9)
            End Get
        End Property
        Public ReadOnly Property Circle9Angle As String
            Get
                Return GetCircleAngle(9)
            End Get
        End Property
        Public ReadOnly Property Circle10Dia As String
            Get
                Return GetCircleDia(10)
            End Get
        End Property
        Public ReadOnly Property Circle10Depth As String
            Get
                Return GetCircleDepth(10)
            End Get
        End Property
        Public ReadOnly Property Circle10Angle As String
            Get
                Return GetCircleAngle(10)
            End Get
        End Property
        Public ReadOnly Property Circle11Dia As String
            Get
                Return GetCircleDia(11)
            End Get
        End Property
        Public ReadOnly Property Circle11Depth As String
            Get
                Return GetCircleDepth(11)
            End Get
        End Property
        Public ReadOnly Property Circle11Angle As String
            Get
                Return GetCircleAngle(11)
            End Get
        End Property
        Public ReadOnly Property Circle12Dia As String
            Get
                Return GetCircleDia(12)
            End Get
        End Property
        Public Property Circle12Depth As String
            Get
                Return GetCircleDepth(12)
            End Get
            Set(ByVal value As String)
                SetCircleDepth(12, value) : Save()
            End Set
        End Property
        Public ReadOnly Property Circle12Angle As String
            Get
                Return GetCircleAngle(12)
            End Get
        End Property

        ' Ports 1..6.
        Public Function GetPortDiameter(ByVal i As Short) As String
            R() : Return Str(mStruct.GetPortDiameter(i))
        End Function
        Public Function GetPortDepth(ByVal i As Short) As String
            R() : Return Str(mStruct.GetPortDepth(i))
        End Function
        Public Function GetPortNetName(ByVal i As Short) As String
            R() : Return Str(mStruct.GetPortNetName(i))
        End Function
        Public Function GetPortType(ByVal i As Short) As String
            R() : Return Str(mStruct.GetPortType(i))
        End Function
        Public Function GetPortFlow(ByVal i As Short) As Double
            ' The stored value is converted with ToDbl.
            R() : Return ToDbl(mStruct.GetPortFlow(i))
        End Function
        Public Function GetPortRank(ByVal i As Short) As Integer
            R() : Return CInt(ToDbl(mStruct.GetPortRank(i)))
        End Function
        Public Sub SetPortNetName(ByVal i As Short, ByVal v As String)
            ' The port setters do not save; a later Update writes them.
            R() : mStruct.SetPortNetName(i, v)
        End Sub
        Public Sub SetPortType(ByVal i As Short, ByVal v As String)
            R() : mStruct.SetPortType(i, v)
        End Sub
        Public Sub SetPortFlow(ByVal i As Short, ByVal v As Double)
            R() : mStruct.SetPortFlow(i, v)
        End Sub
        Public Sub SetPortRank(ByVal i As Short, ByVal v As Object)
            ' Called late-bound by name, and any exception from the call is swallowed.
            R()
            Try
                CallByName(mStruct, "SetPortRank", CallType.Method, i, v)
            Catch ex As Exception
            End Try
        End Sub
        Public Function GetPortConnectingCavity(ByVal i As Short) As String
            R() : Return Str(mStruct.GetPortConnectingCavity(i))
        End Function
        Public Sub SetPortConnectingCavity(ByVal i As Short, ByVal v As Object)
            R() : mStruct.SetPortConnectingCavity(i, Str(v))
        End Sub
        ''' <summary>Sets a port's diameter and depth as given (the form validated them). The caller
        ''' also hands the cavity's profile as loaded (diameter, depth, angle per circle); the port
        ''' values are stored as they are, so nothing here depends on it.</summary>
        Public Sub UpdatePortDimensionWithoutValidation(ByVal i As Short, ByVal dia As Object, ByVal depth As Object, Optional ByVal loadedProfile As Object = Nothing)
            R()
            ' Stored exactly as given and saved at once; loadedProfile is not consulted.
            mStruct.SetPortDiameter(i, Str(dia)) : mStruct.SetPortDepth(i, Str(depth))
            Save()
        End Sub
        Public ReadOnly Property Port1NetName As String
            Get
                Return GetPortNetName(1)
            End Get
        End Property
        Public ReadOnly Property Port2NetName As String
            Get
                Return GetPortNetName(2)
            End Get
        End Property
        Public ReadOnly Property Port3NetName As String
            Get
                Return GetPortNetName(3)
            End Get
        End Property
        Public ReadOnly Property Port4NetName As String
            Get
                Return GetPortNetName(4)
            End Get
        End Property
        Public ReadOnly Property Port5NetName As String
            Get
                Return GetPortNetName(5)
            End Get
        End Property
        Public ReadOnly Property Port6NetName As String
            Get
                Return GetPortNetName(6)
            End Get
        End Property
        Public ReadOnly Property Port1Diameter As String
            Get
                Return GetPortDiameter(1)
            End Get
        End Property
        Public ReadOnly Property Port2Diameter As String
            Get
                Return GetPortDiameter(2)
            End Get
        End Property
        Public ReadOnly Property Port3Diameter As String
            Get
                Return GetPortDiameter(3)
            End Get
        End Property
        Public ReadOnly Property Port4Diameter As String
            Get
                Return GetPortDiameter(4)
            End Get
        End Property
        Public ReadOnly Property Port5Diameter As String
            Get
                Return GetPortDiameter(5)
            End Get
        End Property
        Public ReadOnly Property Port6Diameter As String
            Get
                Return GetPortDiameter(6)
            End Get
        End Property
        Public ReadOnly Property Port1Depth As String
            Get
                Return GetPortDepth(1)
            End Get
        End Property
        Public ReadOnly Property Port2Depth As String
            Get
                Return GetPortDepth(2)
            End Get
        End Property
        Public ReadOnly Property Port3Depth As String
            Get
                Return GetPortDepth(3)
            End Get
        End Property
        Public ReadOnly Property Port4Depth As String
            Get
                Return GetPortDepth(4)
            End Get
        End Property
        Public ReadOnly Property Port5Depth As String
            Get
                Return GetPortDepth(5)
            End Get
        End Property
        Public ReadOnly Property Port6Depth As String
            Get
                Return GetPortDepth(6)
            End Get
        End Property

        ' Machining steps.
        Public Sub SetMachineOperation(ByVal i As Short, ByVal v As Object)
            ' The machining setters do not save. OringGroove follows them with Update(False).
            R() : mStruct.SetMachineOperation(i, Str(v))
        End Sub
        Public Sub SetMachineTool(ByVal i As Short, ByVal v As Object)
            R() : mStruct.SetMachineTool(i, Str(v))
        End Sub
        Public Sub SetMachineDia(ByVal i As Short, ByVal v As Object)
            R() : mStruct.SetMachineDia(i, Str(v))
        End Sub
        Public Sub SetMachineDepth(ByVal i As Short, ByVal v As Object)
            R() : mStruct.SetMachineDepth(i, Str(v))
        End Sub
        Public Function GetMachineOperation(ByVal i As Short) As String
            R() : Return Str(mStruct.GetMachineOperation(i))
        End Function
        Public Function GetMachineTool(ByVal i As Short) As String
            R() : Return Str(mStruct.GetMachineTool(i))
        End Function
        Public Function GetMachineDia(ByVal i As Short) As String
            R() : Return Str(mStruct.GetMachineDia(i))
        End Function
        Public Function GetMachineDepth(ByVal i As Short) As String
            R() : Return Str(mStruct.GetMachineDepth(i))
        End Function
        ''' <summary>Number of the filled added-operation slots (1..12).</summary>
        Public ReadOnly Property NoOfOperationsAdded As Integer
            Get
                R()
                Dim n As Integer = 0
                For i As Short = 1 To 12
                    ' Counts the slots whose StepIndex is not -1, wherever they are among 1..12.
                    If mStruct.GetAddedOperation(i).StepIndex <> -1 Then n += 1
                Next
                Return n
            End Get
        End Property
        Public Function GetAddedOperation(ByVal i As Short) As Object
            R() : Return mStruct.GetAddedOperation(i)
        End Function

        ' Drill (the last row of the profile).
        Public ReadOnly Property GetDrillDia() As String
            Get
                R() : Return Str(mStruct.GetDrillDia)
            End Get
        End Property
        Public ReadOnly Property GetDrillDepth() As String
            Get
                R() : Return Str(mStruct.GetDrillDepth)
            End Get
        End Property
        ''' <summary>Row holding the drill: 12 when a drill row is set, else the last filled row.</summary>
        Public ReadOnly Property GetDrillIndex() As Integer
            Get
                R()
                ' Row 12 wins when it has a diameter; otherwise the last filled row counts. For
                ' example, rows 0..3 filled with row 12 blank gives 3. Nothing filled at all gives
                ' 0.
                If Str(mStruct.GetCircleDia(12)).Trim <> "" Then Return 12
                For i As Short = 11 To 0 Step -1
                    If Str(mStruct.GetCircleDia(i)).Trim <> "" Then Return i
                Next
                Return 0
            End Get
        End Property
        Public Sub SetDrillDepth(ByVal v As Object)
            R() : mStruct.SetDrillDepth(Str(v)) : Save()
        End Sub
        Public Sub SetDrillDia(ByVal v As Object)
            R() : mStruct.SetDrillDia(Str(v)) : Save()
        End Sub
        ''' <summary>Deepest point of the body rows (0..11, rows 1..11 below row 0), in the
        ''' cavity's unit: a drill must reach further.</summary>
        Public ReadOnly Property GetMinDrillDepth As Double
            Get
                R()
                Dim u As New Utility
                ' Row 0's depth is the base, and each filled row 1..11 lies that far deeper; for
                ' example, d0 = 5 and row 2 depth = 20 give 25. The depths are evaluated with
                ' EvaluateCircleDia.
                Dim d0 As Double = u.EvaluateCircleDia(GetCircleDepth(0)), m As Double = d0
                For i As Short = 1 To 11
                    If GetCircleDia(i).Trim = "" Then Continue For
                    m = Math.Max(m, d0 + u.EvaluateCircleDia(GetCircleDepth(i)))
                Next
                Return m
            End Get
        End Property
        Public ReadOnly Property IsFullBoreDepth As Boolean
            Get
                R()
                ' A blank drill depth, or one containing "THRU" in any case, means a through bore.
                Return GetCircleDepth(12).Trim = "" OrElse UCase(GetCircleDepth(12)).Contains("THRU")
            End Get
        End Property

        ''' <summary>Rotation of a footprint (FPEnvelopeAngle, degrees).</summary>
        Public ReadOnly Property GetFootprintRotationAngle() As Double
            Get
                R() : Return ToDbl(mStruct.FPEnvelopeAngle)
            End Get
        End Property

        ''' <summary>An envelope angle brought into 0..360 (or -180..180 when signed).</summary>
        Public Function GetCorrectFPEnvelopeAngle(ByVal angle As Double, Optional ByVal signed As Boolean = False) As Double
            ' VB's Mod keeps the sign, so a negative result is shifted up. For example, -30 gives
            ' 330, and when signed, 330 gives -30. Exactly 180 stays 180, because only values
            ' above 180 are wrapped.
            Dim a As Double = angle Mod 360
            If a < 0 Then a += 360
            If signed AndAlso a > 180 Then a -= 360
            Return a
        End Function

        ''' <summary>Scales a dialog drawing length by the screen's DPI relative to 96.</summary>
        Public Shared Function ChangeDimValueAccordingToDPI(ByVal value As Double, ByVal frm As Control) As Double
            Try
                Using g As Graphics = frm.CreateGraphics()
                    ' The factor is the DPI relative to 96; for example, 144 DPI scales 10 to 15.
                    ' Any failure returns the value unchanged.
                    Return value * g.DpiX / 96.0
                End Using
            Catch ex As Exception
                Return value
            End Try
        End Function

#End Region

#Region "Geometry"

        Private ReadOnly Property MathUtil As MathUtility
            Get
                ' Needs swApp; it is created again on every access.
                Return swApp.GetMathUtility
            End Get
        End Property

        ''' <summary>The sketch holding the centre: the hole's placement sketch, the revolve's
        ''' profile sketch or the virtual cavity's own sketch.</summary>
        Private Function CenterSketch() As Sketch
            If Not PrepareCavityForRead Then Return Nothing
            Try
                ' A virtual cavity's own feature is its sketch. Other kinds use the first sketch
                ' among the feature's sub-features.
                If mKind = Kind.Virtual Then Return mFeature.GetSpecificFeature2
                Dim s As Feature = mFeature.GetFirstSubFeature
                Do While s IsNot Nothing
                    If IsSketchFeature(s) Then Return s.GetSpecificFeature2
                    s = s.GetNextSubFeature
                Loop
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Private Function ToModel(ByVal sk As Sketch, ByVal x As Double, ByVal y As Double, ByVal z As Double) As MathPoint
            Dim p As MathPoint = MathUtil.CreatePoint(New Double() {x, y, z})
            Dim t As MathTransform = sk.ModelToSketchTransform
            ' Sketch coordinates are taken to model coordinates by the inverse of the sketch's
            ' model-to-sketch transform.
            If t IsNot Nothing Then p = p.MultiplyTransform(t.Inverse)
            Return p
        End Function

        ''' <summary>The centre of the cavity on its face, in model coordinates (metres).</summary>
        Public Function CavityCenterModelCord(ByRef oPoint As MathPoint) As Boolean
            Dim sk As Sketch = CenterSketch()
            If sk Is Nothing Then Return False
            Try
                ' A revolve's centre is the start of its first profile segment; the other kinds
                ' use the first sketch point.
                If mKind = Kind.Revolve Then
                    Dim segs As Object = sk.GetSketchSegments
                    Dim sp As Object = CType(segs(0), SketchSegment).GetStartPoint2
                    oPoint = ToModel(sk, sp.X, sp.Y, sp.Z)
                Else
                    Dim pts As Object = sk.GetSketchPoints2
                    Dim p As SketchPoint = pts(0)
                    oPoint = ToModel(sk, p.X, p.Y, p.Z)
                    ' Read from a face of a hole group: the centre of that face's own hole.
                    If mFace IsNot Nothing Then
                        For Each q As SketchPoint In pts
                            Dim m As MathPoint = ToModel(sk, q.X, q.Y, q.Z)
                            If FaceDistance(m) < FaceDistance(oPoint) Then oPoint = m
                        Next
                    End If
                End If
                Return oPoint IsNot Nothing
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Distance from the point to the face the cavity was read from.</summary>
        Private Function FaceDistance(ByVal p As MathPoint) As Double
            ' Uses the face's closest point to p and returns the straight-line distance between
            ' them.
            Dim v As Double() = Vec(p), q As Object = CType(mFace, Face2).GetClosestPointOn(v(0), v(1), v(2))
            Return Math.Sqrt((q(0) - v(0)) ^ 2 + (q(1) - v(1)) ^ 2 + (q(2) - v(2)) ^ 2)
        End Function

        ''' <summary>Unit axis of the cavity pointing into the block (the drilling direction): the
        ''' callers take centre + depth * axis as the point at that depth.</summary>
        Public Function CavityAxis(ByRef oAxis As MathVector) As Boolean
            Dim n As Double() = AxisArray()
            If n Is Nothing Then Return False
            ' AxisArray points out of the block, and its negation gives the drilling direction.
            oAxis = MathUtil.CreateVector(New Double() {-n(0), -n(1), -n(2)})
            Return True
        End Function

        Private Function AxisArray() As Double()
            If Not PrepareCavityForRead Then Return Nothing
            ' The stored normal is the hole direction, so its negation is the outward direction.
            If mNormal IsNot Nothing Then Return {-mNormal(0), -mNormal(1), -mNormal(2)}
            Try
                Dim sk As Sketch = CenterSketch()
                Dim segs As Object = sk.GetSketchSegments
                ' The last profile segment is the axis line, drawn from the deepest point to the
                ' centre. Start-to-end therefore points out of the block.
                Dim ln As SketchSegment = segs(UBound(segs))
                Dim a As Object = ln.GetStartPoint2, b As Object = ln.GetEndPoint2
                Dim pa As Double() = Vec(ToModel(sk, a.X, a.Y, a.Z)), pb As Double() = Vec(ToModel(sk, b.X, b.Y, b.Z))
                Dim v As Double() = {pb(0) - pa(0), pb(1) - pa(1), pb(2) - pa(2)}
                Dim l As Double = Math.Sqrt(Dot(v, v))
                ' A zero-length axis line gives no axis.
                If l = 0 Then Return Nothing
                Return {v(0) / l, v(1) / l, v(2) / l}
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Face letter (A..F) of the block face the cavity is on.</summary>
        Public ReadOnly Property FaceLocation As String
            Get
                Dim n As Double() = AxisArray()
                If n Is Nothing Then Return ""
                Return FaceLetter(n)
            End Get
        End Property

        Public ReadOnly Property ApparentFaceLocation As String
            Get
                Return FaceLocation
            End Get
        End Property

        ''' <summary>The block face the cavity was cut into.</summary>
        Public Function GetCavityFace(ByRef oFace As Face2) As Boolean
            Return GetCavityFace2(oFace)
        End Function

        Public Function GetCavityFace2(ByRef oFace As Face2) As Boolean
            Dim n As Double() = AxisArray()
            If n Is Nothing Then Return False
            Dim c As MathPoint = Nothing
            CavityCenterModelCord(c)
            ' The outward normal and the centre (which may be Nothing) pick the block face.
            oFace = FaceAt(swModel, n, If(c Is Nothing, Nothing, Vec(c)))
            Return oFace IsNot Nothing
        End Function

        ''' <summary>The centre projected along the axis onto the cavity's face.</summary>
        Public Function getCavityCenterPointOnFace(ByVal mathUtility As Object) As MathPoint
            Dim c As MathPoint = Nothing
            If Not CavityCenterModelCord(c) Then Return Nothing
            Dim f As Face2 = Nothing
            If Not GetCavityFace2(f) Then Return c
            Dim p As Double() = Vec(c), n As Double() = AxisArray()
            Dim q As Object = f.GetClosestPointOn(p(0), p(1), p(2))
            ' d is the distance from the centre to the face's closest point, measured along the
            ' outward normal; moving the centre by d·n puts it on the face plane.
            Dim d As Double = (q(0) - p(0)) * n(0) + (q(1) - p(1)) * n(1) + (q(2) - p(2)) * n(2)
            Return CType(mathUtility, MathUtility).CreatePoint(New Double() {p(0) + d * n(0), p(1) + d * n(1), p(2) + d * n(2)})
        End Function

        ''' <summary>Moves the cavity so its centre lies at oPoint (model coordinates); False when
        ''' it has no centre sketch to move.</summary>
        Public Function MoveCavity(ByVal oPoint As Object, Optional ByVal isSun As Object = False) As Boolean
            Dim sk As Sketch = CenterSketch()
            Dim c As MathPoint = Nothing
            If sk Is Nothing OrElse oPoint Is Nothing OrElse Not CavityCenterModelCord(c) Then Return False
            Dim t As MathTransform = sk.ModelToSketchTransform
            Dim a As MathPoint = c, b As MathPoint = oPoint
            ' Both the current centre and the target are taken into sketch coordinates, so the
            ' offset applies in the sketch's own frame.
            If t IsNot Nothing Then a = c.MultiplyTransform(t) : b = CType(oPoint, MathPoint).MultiplyTransform(t)
            Dim pa As Double() = Vec(a), pb As Double() = Vec(b)
            Dim pts As Object = sk.GetSketchPoints2
            If pts Is Nothing Then Return False
            ' Every sketch point shifts by the same offset, so the sketch keeps its shape and only
            ' moves.
            For Each p As SketchPoint In pts
                p.SetCoords(p.X + pb(0) - pa(0), p.Y + pb(1) - pa(1), p.Z + pb(2) - pa(2))
            Next
            ' Each call rebuilds the document when one is set, so moving many members means many
            ' rebuilds.
            If swModel IsNot Nothing Then swModel.EditRebuild3()
            Return True
        End Function

        ''' <summary>Centre of the footprint's parent cavity (or of this cavity).</summary>
        Public Sub GetParentCavityCenterPoint(ByVal app As SldWorks, ByRef oPoint As MathPoint)
            Dim parent As Feature = Nothing
            ' Only a footprint member other than the parent asks the parent for its centre;
            ' everything else uses its own centre.
            If GetFootPrintParentCavity(parent) AndAlso parent IsNot mFeature Then
                Dim pd As New CavityData(swApp, parent, swModel, mUnit)
                pd.CavityCenterModelCord(oPoint)
            Else
                CavityCenterModelCord(oPoint)
            End If
        End Sub

        ''' <summary>Moves a footprint so that this member ends at newPoint: every member moves by
        ''' the same offset.</summary>
        Public Function MoveFootprintUsingChildCavity(ByVal newPoint As MathPoint, Optional ByVal rebuild As Boolean = True) As Boolean
            Dim c As MathPoint = Nothing
            If newPoint Is Nothing OrElse Not CavityCenterModelCord(c) Then Return False
            ' The offset from this member's centre to newPoint is applied to every member of the
            ' footprint.
            Dim delta As Object = newPoint.Subtract(c)
            Dim members As New Collection
            GetAllCavitiesOfFootprint(members)
            ' A cavity outside any footprint moves alone.
            If members.Count = 0 Then members.Add(mFeature)
            Dim ok As Boolean = True
            For Each f As Feature In members
                Dim d As New CavityData(swApp, f, swModel, mUnit)
                Dim p As MathPoint = Nothing
                ' ok is tested last, so one failed move does not stop the remaining members from
                ' moving, but the result turns False.
                ok = d.CavityCenterModelCord(p) AndAlso d.MoveCavity(p.AddVector(delta), False) AndAlso ok
            Next
            Return ok
        End Function

        ''' <summary>Rotates the footprint to the angle stored in oStructure; each member's centre
        ''' turns about the parent centre by the change of FPEnvelopeAngle.</summary>
        Public Sub RotateFootprint(ByVal oStructure As CCavityStructure, ByVal oMembers As CCavityStructure())
            ' The change of angle is converted to radians; for example, 30 to 90 gives π/3.
            Dim delta As Double = (ToDbl(oStructure.FPEnvelopeAngle) - GetFootprintRotationAngle) * Math.PI / 180
            Dim parent As Feature = Nothing, pc As MathPoint = Nothing, ax As MathVector = Nothing
            If Not GetFootPrintParentCavity(parent) Then parent = mFeature
            Dim pd As New CavityData(swApp, parent, swModel, mUnit)
            If Not pd.CavityCenterModelCord(pc) OrElse Not pd.CavityAxis(ax) Then Exit Sub
            ' The angle turns about the face normal, the opposite of the axis.
            Dim rot As MathTransform = MathUtil.CreateTransformRotateAxis(pc, ax, -delta)
            Dim members As New Collection
            GetAllCavitiesOfFootprint(members)
            For Each f As Feature In members
                Dim d As New CavityData(swApp, f, swModel, mUnit)
                Dim p As MathPoint = Nothing
                If d.CavityCenterModelCord(p) Then d.MoveCavity(p.MultiplyTransform(rot), False)
                ' Every member saves the new angle, even one whose centre could not be found and
                ' which therefore did not move.
                d.FPEnvelopeAngle = Str(oStructure.FPEnvelopeAngle)
            Next
        End Sub

#End Region

#Region "Footprint and child features"

        ''' <summary>Adds the features of every cavity of this cavity's footprint.</summary>
        Public Sub GetAllCavitiesOfFootprint(ByRef oColl As Collection)
            If oColl Is Nothing Then oColl = New Collection
            ' A cavity with no footprint ID adds nothing.
            If Not PrepareCavityForRead OrElse FootPrintID = "" Then Exit Sub
            ' Every feature in the part is read as a cavity to compare footprint IDs, so the cost
            ' grows with the part's size.
            For Each f As Feature In AllFeatures(swModel)
                Dim d As New CavityData(swApp, f, swModel, mUnit)
                If d.PrepareCavityForRead AndAlso d.FootPrintID = FootPrintID Then oColl.Add(f)
            Next
        End Sub

        ''' <summary>The footprint's parent cavity: the member that is no child (Free1 empty) or
        ''' the first member.</summary>
        Public Function GetFootPrintParentCavity(ByRef oParent As Feature) As Boolean
            If Not IsFootPrint Then Return False
            Dim members As New Collection
            GetAllCavitiesOfFootprint(members)
            For Each f As Feature In members
                Dim d As New CavityData(swApp, f, swModel, mUnit)
                ' The parent is the member flagged IsDimensionedFromThisCav. Without one, the
                ' first member is used; Collection indexes start at 1.
                If d.PrepareCavityForRead AndAlso Bool(d.mStruct.IsDimensionedFromThisCav) Then oParent = f : Return True
            Next
            If members.Count > 0 Then oParent = members(1) : Return True
            Return False
        End Function

        ''' <summary>Cavities whose Free1 names this cavity as their parent, by type prefix.</summary>
        Private Function Children(ByVal typePrefix As String) As Collection
            Dim res As New Collection
            If Not PrepareCavityForRead Then Return res
            For Each f As Feature In AllFeatures(swModel)
                If f Is mFeature Then Continue For
                Dim d As New CavityData(swApp, f, swModel, mUnit)
                ' A cavity is a child when its Free1 equals this CavityID or this feature's
                ' numeric ID, and its type starts with the prefix in any case.
                If d.PrepareCavityForRead AndAlso d.Free1 <> "" AndAlso
                   (d.Free1 = CavityID OrElse d.Free1 = mFeature.GetID.ToString) AndAlso
                   UCase(d.CavityType).StartsWith(typePrefix) Then res.Add(d)
            Next
            Return res
        End Function

        Private mAttachedUCs As Collection

        ''' <summary>The undercuts attached now: kept (PopulateAttachedUCs, called before an edit)
        ''' or looked up.</summary>
        Private Function AttachedUCs() As Collection
            ' A kept list is returned until it is replaced; without one, every call searches the
            ' part again.
            If mAttachedUCs IsNot Nothing Then Return mAttachedUCs
            Return Children("UC")
        End Function

        ''' <summary>Reads the undercuts attached to this cavity and keeps them, so the ones found
        ''' before an edit are the ones handled after it.</summary>
        Public Sub PopulateAttachedUCs()
            mAttachedUCs = Children("UC")
        End Sub

        ''' <summary>The undercuts attached to this cavity, as their features.</summary>
        Public ReadOnly Property GetAllUnderCutsAttachedToCavity As Collection
            Get
                Dim res As New Collection
                For Each d As CavityData In AttachedUCs()
                    res.Add(d.swFeature)
                Next
                Return res
            End Get
        End Property
        ''' <summary>The undercuts of this cavity as mUndercutData (circle 0 gives diameter and
        ''' depth, its angle field the height; OffsetDistance, Free10 = parent port, AngleAlpha =
        ''' rotation).</summary>
        Public ReadOnly Property GetUndercutsAttachedWithThisCavity As Collection
            Get
                Dim res As New Collection
                For Each d As CavityData In AttachedUCs()
                    ' Circle 0 of the undercut gives its diameter, depth and height. Free10 is
                    ' converted to a port index and AngleAlpha to the rotation.
                    res.Add(New VESTReadCavityData975.mUndercutData With {
                        .Diameter = d.Circle0Dia, .Depth = d.Circle0Depth, .Height = d.Circle0Angle,
                        .Offset = d.OffsetDistance, .IsBuiltInCavity = d.IsBulitInUC,
                        .ParentCavityPortIndex = CInt(ToDbl(d.Free10)), .Rotation = ToDbl(d.AngleAlpha)})
                Next
                Return res
            End Get
        End Property
        Public ReadOnly Property GetAllORingGroovesAttachedToCavity As Collection
            Get
                Return Children("OR")
            End Get
        End Property
        Public ReadOnly Property GetAllSlotsAttachedToThisCavityVM As Collection
            Get
                Return Children("SL")
            End Get
        End Property

        ''' <summary>Slot sketches tagged for this cavity ("SLOT..." sketches whose reference ID is
        ''' this cavity's).</summary>
        Public ReadOnly Property GetAllSlotSketchesAttachedToCavity() As Collection
            Get
                Dim res As New Collection
                For Each f As Feature In AllFeatures(swModel)
                    ' Sketches named "SLOT..." are matched on their REFFEATUREID against this
                    ' CavityID.
                    If IsSketchFeature(f) AndAlso UCase(f.Name).StartsWith("SLOT") AndAlso RefId(f) = CavityID Then res.Add(f.GetSpecificFeature2)
                Next
                Return res
            End Get
        End Property

        Private Function RefId(ByVal f As Feature) As String
            For Each a As Attribute In AttributesOf(f, Nothing)
                ' The first attribute that has REFFEATUREID decides. A feature without one gives
                ' "", which matches a cavity whose ID is also empty.
                Dim v As String = ParamText(a, "REFFEATUREID")
                If v IsNot Nothing Then Return v
            Next
            Return ""
        End Function

        ''' <summary>The last feature tagged for this cavity: an attribute named prefix... on it holds this
        ''' cavity's ID as REFFEATUREID (CavityByRevolution.AddRefIDToFeature). An attribute on a feature
        ''' is listed among that feature's sub-features, so those are searched too.</summary>
        Private Function TaggedFeature(ByVal prefix As String, Optional ByVal id As String = Nothing) As Feature
            Dim res As Feature = Nothing
            Dim all As New List(Of Feature)
            ' Walks every feature and, recursively, its sub-features, so attributes listed under a
            ' feature are reached.
            Dim walk As Action(Of Feature) = Sub(x)
                                                 all.Add(x)
                                                 Dim s As Feature = x.GetFirstSubFeature
                                                 Do While s IsNot Nothing
                                                     walk(s)
                                                     s = s.GetNextSubFeature
                                                 Loop
                                             End Sub
            AllFeatures(swModel).ForEach(walk)
            For Each f As Feature In all
                ' Only Attribute features whose names start with the prefix, in any case, are
                ' considered.
                If Not UCase(f.Name).StartsWith(UCase(prefix)) OrElse Str(f.GetTypeName2) <> "Attribute" Then Continue For
                Dim a As Attribute = TryCast(f.GetSpecificFeature2, Attribute)
                ' There is no early exit, so the last matching feature wins. The default ID is
                ' this cavity's CavityID.
                If a IsNot Nothing AndAlso TypeOf a.GetEntity2 Is Feature AndAlso ParamText(a, "REFFEATUREID") = If(id, Str(mStruct.CavityID)) Then res = a.GetEntity2
            Next
            Return res
        End Function

        ''' <summary>Finds a sketch of this cavity (or tagged with id) tagged or named with prefix; True when found.</summary>
        Private Function TaggedSketch(ByVal prefix As String, ByRef oSketch As Sketch, Optional ByVal id As String = Nothing) As Boolean
            If Not PrepareCavityForRead Then Return False
            ' The search order is: a tagged feature that is a sketch, then a part sketch with the
            ' prefix and a matching REFFEATUREID, then the cavity's own sub-feature sketch with
            ' the prefix.
            Dim t As Feature = TaggedFeature(prefix, id)
            If t IsNot Nothing AndAlso IsSketchFeature(t) Then oSketch = t.GetSpecificFeature2 : Return True
            For Each f As Feature In AllFeatures(swModel)
                If Not IsSketchFeature(f) Then Continue For
                If UCase(f.Name).StartsWith(UCase(prefix)) AndAlso RefId(f) = If(id, CavityID) Then oSketch = f.GetSpecificFeature2 : Return True
            Next
            Dim s As Feature = Nothing
            Try
                s = mFeature.GetFirstSubFeature
            Catch ex As Exception
            End Try
            Do While s IsNot Nothing
                ' The final fallback matches the name prefix only, without checking any ID.
                If IsSketchFeature(s) AndAlso UCase(s.Name).StartsWith(UCase(prefix)) Then oSketch = s.GetSpecificFeature2 : Return True
                s = s.GetNextSubFeature
            Loop
            Return False
        End Function

        Public Function GetCavitySelectionSketch(ByRef oSketch As Sketch) As Boolean
            ' Falls back on the centre sketch when no "Cavity-ID" sketch is tagged.
            If TaggedSketch("Cavity-ID", oSketch) Then Return True
            oSketch = CenterSketch()
            Return oSketch IsNot Nothing
        End Function
        Public Function GetFootPrintSelectionSketch(ByRef oSketch As Sketch) As Boolean
            Return IsFootPrint AndAlso TaggedSketch("FOOTPRINT", oSketch, FootPrintID)
        End Function
        Public Function GetCavityOffsetSketch(ByRef oSketch As Sketch) As Boolean
            If TaggedSketch("PLANEPLACEMENTSKETCH", oSketch) Then Return True
            ' An upright advanced-hole footprint parent is placed by its own hole sketch.
            If IsAdvanceHoleCavity AndAlso IsFootPrint AndAlso FootPrintID = CavityID Then oSketch = CenterSketch()
            Return oSketch IsNot Nothing
        End Function
        Public Function GetParentCavityOffsetSketchForFootPrint(ByRef oSketch As Sketch) As Boolean
            Dim parent As Feature = Nothing
            If Not GetFootPrintParentCavity(parent) Then Return False
            Return New CavityData(swApp, parent, swModel, mUnit).GetCavityOffsetSketch(oSketch)
        End Function
        Public Function GetFootPrintEnvelopeSketch(ByRef oSketch As Sketch) As Boolean
            ' "EID-" sketches are tried only when no "FPENVELOPE" sketch is found.
            Return TaggedSketch("FPENVELOPE", oSketch) OrElse TaggedSketch("EID-", oSketch)
        End Function
        Public Function GetAssyEnvelopeSketch(ByRef oSketch As Sketch) As Boolean
            Return TaggedSketch("ASSYENVELOPE", oSketch)
        End Function
        Public Function GetEnvelopeSketch(ByVal kind As Object) As Sketch
            Dim s As Sketch = Nothing
            ' kind selects the assembly envelope when Bool reads it as true, for example 1 or
            ' "TRUE", or when it is "ASSY" in any case. Any other value selects the footprint
            ' envelope.
            If Bool(kind) OrElse Str(kind).ToUpperInvariant = "ASSY" Then GetAssyEnvelopeSketch(s) Else GetFootPrintEnvelopeSketch(s)
            Return s
        End Function
        Public Sub GetSlotSketch(ByRef oSketch As Sketch)
            TaggedSketch("SLOT", oSketch)
        End Sub
        Public Function GetCavityOffsetPlane(ByRef oPlane As RefPlane) As Boolean
            For Each f As Feature In AllFeatures(swModel)
                ' Only reference planes named "OFFSETPLANEID..." whose REFFEATUREID is this
                ' CavityID qualify, and the first one found is returned.
                If Str(f.GetTypeName2) = "RefPlane" AndAlso UCase(f.Name).StartsWith("OFFSETPLANEID") AndAlso RefId(f) = CavityID Then
                    oPlane = f.GetSpecificFeature2 : Return True
                End If
            Next
            Return False
        End Function
        Public ReadOnly Property GetProfileSketchName As String
            Get
                Dim sk As Sketch = CenterSketch()
                Return If(sk Is Nothing, "", sk.Name)
            End Get
        End Property
        Public Sub GetFPParentCavityCenterSketchPoint(ByRef oPoint As SketchPoint)
            Dim parent As Feature = Nothing
            ' Asks the footprint parent for its first centre-sketch point; a cavity that is not a
            ' footprint leaves oPoint unchanged.
            If GetFootPrintParentCavity(parent) Then Call New CavityData(swApp, parent, swModel, mUnit).GetFPNonParentCavityCenterSketchPoint(oPoint)
        End Sub
        Public Sub GetFPNonParentCavityCenterSketchPoint(ByRef oPoint As SketchPoint)
            Dim sk As Sketch = CenterSketch()
            If sk Is Nothing Then Exit Sub
            Dim pts As Object = sk.GetSketchPoints2
            ' An empty sketch leaves oPoint unchanged.
            If pts IsNot Nothing AndAlso UBound(pts) >= 0 Then oPoint = pts(0)
        End Sub

#End Region

    End Class

End Namespace
