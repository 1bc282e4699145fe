Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTVirtualFeature975

    ''' <summary>
    ''' Records a cavity as a sketch feature on its face: one sketch point at the centre and an
    ''' attribute "VESTVirtualCavities" holding FeatureCavityStructure (the structure's string),
    ''' AdvanceHoleCavityNormal (-face normal, as the hole code stores it), CavityVersion and
    ''' IsVirtual. CavityData reads such a feature back like a hole cavity.
    ''' </summary>
    Public Module CVirtualFeature

        ''' <summary>
        ''' Name of the attribute definition. Each instance is named "Att" plus the feature's final
        ''' name.
        ''' </summary>
        Public Const ATT_VIRTUAL As String = "VESTVirtualCavities"

        ''' <summary>
        ''' Returns the new sketch feature with the attribute attached. It returns Nothing, writing
        ''' nothing, if any argument is Nothing or no sketch becomes active.
        ''' </summary>
        Public Function CreateRecordedCavity(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal face As Face2, ByVal centre As MathPoint,
                                             ByVal struct As CCavityStructure, ByVal name As String, ByVal isVirtual As Boolean) As Feature
            If app Is Nothing OrElse doc Is Nothing OrElse face Is Nothing OrElse centre Is Nothing OrElse struct Is Nothing Then Return Nothing
            ' The face must be the only selection, because InsertSketch2 opens the sketch on
            ' whatever is selected.
            doc.ClearSelection2(True)
            CType(face, Entity).Select4(False, Nothing)
            doc.InsertSketch2(True)
            Dim sk As Sketch = doc.GetActiveSketch2
            If sk Is Nothing Then Return Nothing
            ' centre is in model coordinates, while CreatePoint2 takes sketch coordinates, so the
            ' point is mapped through ModelToSketchTransform first.
            Dim q As Object = centre.MultiplyTransform(sk.ModelToSketchTransform).ArrayData
            doc.CreatePoint2(q(0), q(1), q(2))
            ' The second call toggles sketch editing off, which commits the sketch as a feature
            ' before it is renamed and tagged.
            doc.InsertSketch2(True)
            ' The sketch COM object also implements Feature, so this cast gives the sketch's
            ' feature.
            Dim feat As Feature = CType(CObj(sk), Feature)
            RecordCavity(app, doc, feat, face, struct, name, isVirtual)
            Return feat
        End Function

        ''' <summary>Names the feature (name, or name-1, name-2... when taken) and writes the cavity
        ''' attribute onto it.</summary>
        Public Sub RecordCavity(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal feat As Feature, ByVal face As Face2,
                                ByVal struct As CCavityStructure, ByVal name As String, ByVal isVirtual As Boolean)
            ' An empty name keeps the default feature name. Otherwise a taken name gets a counter,
            ' for example "P1-A" taken by another feature gives "P1-A-1", then "P1-A-2".
            If Not String.IsNullOrEmpty(name) Then
                Dim n As String = name, i As Integer = 1
                ' A name already held by feat itself counts as free, so re-recording the same
                ' feature keeps its name.
                Do While doc.FeatureByName(n) IsNot Nothing AndAlso doc.FeatureByName(n) IsNot feat
                    n = name & "-" & i : i += 1
                Loop
                feat.Name = n
            End If
            ' All six parameters are declared so every instance shares one layout. Only four are
            ' written here; UpdateChildInfoInParent appends to ChildFeatureIDs, and
            ' AddedOrificeData stays empty.
            Dim def As AttributeDef = app.DefineAttribute(ATT_VIRTUAL)
            For Each p As String In {"CavityVersion", "FeatureCavityStructure", "AdvanceHoleCavityNormal", "IsVirtual", "AddedOrificeData", "ChildFeatureIDs"}
                def.AddParameter(p, swParamType_e.swParamTypeString, 0, 0)
            Next
            def.Register()
            ' The instance name uses feat.Name after renaming, so the renaming above must run
            ' first.
            Dim att As Attribute = def.CreateInstance5(doc, feat, "Att" & feat.Name, 0, swInConfigurationOpts_e.swAllConfiguration)
            If att Is Nothing Then Exit Sub
            Dim nrm As Object = face.Normal
            SetText(att, "CavityVersion", "6.0")
            SetText(att, "FeatureCavityStructure", struct.GetString)
            ' The normal is stored negated. For example, a face normal (0, 0, 1) is stored with
            ' third component "-1". The numbers are joined with ";" and formatted with the current
            ' culture.
            SetText(att, "AdvanceHoleCavityNormal", (-CDbl(nrm(0))) & ";" & (-CDbl(nrm(1))) & ";" & (-CDbl(nrm(2))))
            SetText(att, "IsVirtual", If(isVirtual, "1", "0"))
            doc.ClearSelection2(True)
        End Sub

        Private Sub SetText(ByVal a As Attribute, ByVal name As String, ByVal value As String)
            Dim p As Parameter = a.GetParameter(name)
            ' A parameter missing from the attribute is skipped silently.
            If p IsNot Nothing Then p.SetStringValue2(value, swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub

        ''' <summary>A child structure (slot, undercut, O-ring) of a parent cavity: type, one
        ''' step (dia, depth, angle field), parent ID in Free1, machining ID and net.</summary>
        Public Function ChildStructure(ByVal parent As CavityData, ByVal type As String, ByVal compID As String, ByVal dia As Object, ByVal depth As Object,
                                       ByVal third As Object, ByVal alpha As Object, ByVal machiningID As Object, ByVal net As Object) As CCavityStructure
            Dim s As New CCavityStructure
            ' Each call makes a new GUID. VirtualSlot.SetSlotId and VirtualUC.CavityID can replace
            ' it with a given ID.
            s.CavityID = Guid.NewGuid.ToString
            s.ComponentID = If(compID, "")
            s.CavityType = type
            ' Setting PortApplicationName to the type makes it match the "-SLOT" or "-UC" suffix
            ' the callers add to the feature name.
            s.PortApplicationName = type
            ' Free1 links the child to its parent through the parent's CavityID; it is "" when
            ' there is no parent.
            s.Free1 = If(parent Is Nothing, "", parent.CavityID)
            s.CavityIDMachining = Convert.ToString(machiningID)
            s.AngleAlpha = New Utility().EvaluateCircleDia(alpha)
            ' Only circle 0 is filled, as invariant text, so a Double 12.5 is stored as "12.5".
            ' The third value fills the angle field: slot width or undercut height.
            s.SetCircleDia(0, Convert.ToString(dia, Globalization.CultureInfo.InvariantCulture))
            s.SetCircleDepth(0, Convert.ToString(depth, Globalization.CultureInfo.InvariantCulture))
            s.SetCircleAngle(0, Convert.ToString(third, Globalization.CultureInfo.InvariantCulture))
            ' The port count is "1" only when the net name is non-empty. A net of Nothing converts
            ' to "" and gives "0", but SetPortNetName is called either way.
            s.NumberofPorts = If(Convert.ToString(net) = "", "0", "1")
            s.SetPortNetName(1, Convert.ToString(net))
            Return s
        End Function

        ''' <summary>The point on the parent's face at the parent's centre.</summary>
        Public Function ParentFacePoint(ByVal parent As CavityData, ByVal app As SldWorks, ByRef face As Face2) As MathPoint
            ' Returns Nothing when there is no parent or the parent cannot be prepared for
            ' reading; in that case face is left as the caller passed it.
            If parent Is Nothing OrElse Not parent.PrepareCavityForRead Then Return Nothing
            ' The face is filled through ByRef before the centre point is computed.
            parent.GetCavityFace(face)
            Return parent.getCavityCenterPointOnFace(app.GetMathUtility)
        End Function

    End Module

    ''' <summary>A cavity or footprint recorded without cutting (virtual mode).</summary>
    Public Class VirtualFootprint

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mUnit As swLengthUnit_e
        Private mStruct As CCavityStructure
        ''' <summary>
        ''' Footprint members enumerated by InsertCavity; Nothing means a single cavity with no
        ''' members.
        ''' </summary>
        Private mMembers As Object
        ''' <summary>
        ''' The main cavity feature from the latest InsertCavity call.
        ''' </summary>
        Private mFeature As Feature
        ''' <summary>
        ''' Every feature created, main and members, accumulated across InsertCavity calls.
        ''' </summary>
        Private mFeatures As New List(Of Feature)

        ''' <summary>
        ''' When non-empty, this overrides the structure's ComponentID for the main cavity and every
        ''' member.
        ''' </summary>
        Public Property ComponetID As String = ""

        Public Sub New(ByVal app As Object, ByVal doc As Object, ByVal unit As swLengthUnit_e, ByVal struct As Object, Optional ByVal members As Object = Nothing)
            swApp = app : swModel = doc : mUnit = unit : mMembers = members
            ' A CCavityStructure is used directly, not copied. Another type is copied into a new
            ' structure. Nothing leaves mStruct empty, so InsertCavity does nothing.
            mStruct = TryCast(struct, CCavityStructure)
            If mStruct Is Nothing AndAlso struct IsNot Nothing Then
                mStruct = New CCavityStructure
                CopyAll(struct, mStruct)
            End If
        End Sub

        ''' <summary>
        ''' Copies every readable, non-indexed property of src onto the writable property of the
        ''' same name in dst, then copies the circle data, which is reached only through methods.
        ''' </summary>
        Private Shared Sub CopyAll(ByVal src As Object, ByVal dst As Object)
            For Each p As Reflection.PropertyInfo In src.GetType().GetProperties()
                Dim q As Reflection.PropertyInfo = dst.GetType().GetProperty(p.Name)
                If q Is Nothing OrElse Not q.CanWrite OrElse Not p.CanRead OrElse p.GetIndexParameters.Length > 0 OrElse q.GetIndexParameters.Length > 0 Then Continue For
                Try
                    ' CTypeDynamic converts to the destination type. A property that fails to
                    ' convert or set is skipped on its own, without stopping the rest.
                    q.SetValue(dst, CTypeDynamic(p.GetValue(src, Nothing), q.PropertyType), Nothing)
                Catch ex As Exception
                End Try
            Next
            ' Circles 0 to 12 (13 entries) are copied late-bound. A failure skips only the
            ' remaining calls for that index.
            For i As Short = 0 To 12
                Try
                    CallByName(dst, "SetCircleDia", CallType.Method, i, CallByName(src, "GetCircleDia", CallType.Method, i))
                    CallByName(dst, "SetCircleDepth", CallType.Method, i, CallByName(src, "GetCircleDepth", CallType.Method, i))
                    CallByName(dst, "SetCircleAngle", CallType.Method, i, CallByName(src, "GetCircleAngle", CallType.Method, i))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>The (first) feature recorded by InsertCavity.</summary>
        Public ReadOnly Property GetFeature As Feature
            Get
                Return mFeature
            End Get
        End Property

        ''' <summary>Records the cavity at point on face, and for a footprint each member offset
        ''' by its CavityXDim/CavityYDim in the face's frame turned by angle (degrees).</summary>
        Public Sub InsertCavity(ByVal face As Face2, ByVal point As MathPoint, Optional ByVal angle As Double = 0,
                                Optional ByVal a As Boolean = False, Optional ByVal b As Boolean = False)
            If mStruct Is Nothing Then Exit Sub
            Dim comp As String = If(ComponetID <> "", ComponetID, mStruct.ComponentID)
            If comp <> "" Then mStruct.ComponentID = comp
            ' An ID is generated only when missing, so repeated calls keep the same main ID.
            If String.IsNullOrEmpty(mStruct.CavityID) Then mStruct.CavityID = Guid.NewGuid.ToString
            ' For example, component "P1" with application "A" gives "P1-A", and an empty
            ' application name gives just "P1".
            Dim name As String = comp & If(mStruct.PortApplicationName <> "", "-" & mStruct.PortApplicationName, "")
            mFeature = CreateRecordedCavity(swApp, swModel, face, point, mStruct, name, True)
            If mFeature IsNot Nothing Then mFeatures.Add(mFeature)
            If mMembers Is Nothing Then Exit Sub
            Dim cs As New VESTCavityGraphics975.CoordinateSystem(swApp, swModel)
            ' The frame is built on the face at the main point; its X and Y axes are the in-plane
            ' directions for member offsets.
            cs.GetCoordinateSystemFromFace(face, point, False)
            Dim x As Double() = Vec(cs.XAxis), y As Double() = Vec(cs.YAxis), c As Double() = Vec(point)
            ' k converts member offsets from the user's unit to metres, and the angle is converted
            ' to radians for Cos and Sin.
            Dim u As New Utility, k As Double = Utility.UnitFactor(mUnit), t As Double = angle * Math.PI / 180
            For Each m As Object In CType(mMembers, IEnumerable)
                ' When mStruct was passed in as a CCavityStructure, that same object can appear
                ' among the members and is skipped here.
                If m Is Nothing OrElse m Is mStruct Then Continue For
                Dim s As New CCavityStructure
                CopyAll(m, s)
                ' A member whose ID is empty or repeats the main ID gets a new GUID, so every
                ' recorded cavity has its own ID.
                If s.CavityID = mStruct.CavityID OrElse s.CavityID = "" Then s.CavityID = Guid.NewGuid.ToString
                s.ComponentID = comp
                Dim dx As Double = u.EvaluateCircleDia(s.CavityXDim) * k, dy As Double = u.EvaluateCircleDia(s.CavityYDim) * k
                ' Rotates the offset by t. For example, in mm, CavityXDim "10", CavityYDim "0" and
                ' angle 90 give dx 0.01, then rx ≈ 0 and ry 0.01, so the member sits 10 mm along
                ' the face's Y axis.
                Dim rx As Double = dx * Math.Cos(t) - dy * Math.Sin(t), ry As Double = dx * Math.Sin(t) + dy * Math.Cos(t)
                ' A member with no offset would coincide with the main cavity, so it is not
                ' recorded.
                If Math.Abs(rx) < Utility.Tolerance AndAlso Math.Abs(ry) < Utility.Tolerance Then Continue For
                ' The model point is centre + rx·X + ry·Y, using the face frame's axes.
                Dim p As MathPoint = swApp.GetMathUtility.CreatePoint(New Double() {c(0) + x(0) * rx + y(0) * ry, c(1) + x(1) * rx + y(1) * ry, c(2) + x(2) * rx + y(2) * ry})
                Dim f As Feature = CreateRecordedCavity(swApp, swModel, face, p, s, comp & "-" & s.PortApplicationName, True)
                If f IsNot Nothing Then mFeatures.Add(f)
            Next
        End Sub

        ''' <summary>Writes into the parent's virtual attribute the ID of a child feature
        ''' (parameter "ChildFeatureIDs", ";"-separated).</summary>
        Public Sub UpdateChildInfoInParent(ByVal parentID As Object, ByVal childID As Object)
            ' Every top-level feature whose GetID text matches parentID is processed. On each one,
            ' every attribute sub-feature holding ChildFeatureIDs gets the child appended.
            For Each f As Feature In AllFeaturesOf(swModel)
                If CStr(f.GetID) <> CStr(parentID) Then Continue For
                Dim s As Feature = f.GetFirstSubFeature
                Do While s IsNot Nothing
                    Dim a As Attribute = TryCast(s.GetSpecificFeature2, Attribute)
                    If a IsNot Nothing Then
                        Dim p As Parameter = a.GetParameter("ChildFeatureIDs")
                        If p IsNot Nothing Then
                            Dim v As String = p.GetStringValue
                            ' For example, "" becomes "42", then "42;57". The same ID passed again
                            ' is appended again.
                            p.SetStringValue2(If(v = "", "", v & ";") & CStr(childID), swInConfigurationOpts_e.swAllConfiguration, "")
                        End If
                    End If
                    s = s.GetNextSubFeature
                Loop
            Next
        End Sub

        Private Shared Function AllFeaturesOf(ByVal doc As ModelDoc2) As List(Of Feature)
            Dim res As New List(Of Feature)
            ' Walks the top-level feature tree from FirstFeature through GetNextFeature into a
            ' list, so the loop above iterates a snapshot.
            Dim f As Feature = doc.FirstFeature
            Do While f IsNot Nothing
                res.Add(f) : f = f.GetNextFeature
            Loop
            Return res
        End Function

    End Class

    ''' <summary>A slot of a virtual cavity, recorded as a child cavity (type "SLOT").</summary>
    Public Class VirtualSlot

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mParent As CavityData
        Private mStruct As CCavityStructure

        Public Sub New(ByVal app As Object, ByVal doc As Object, ByVal unit As swLengthUnit_e, ByVal parent As CavityData,
                       ByVal dia As Object, ByVal width As Object, ByVal depth As Object, ByVal alpha As Object,
                       ByVal compID As String, ByVal machiningID As Object, ByVal net As Object)
            swApp = app : swModel = doc : mParent = parent
            ' ChildStructure takes depth before its third field, so width lands in circle 0's
            ' angle field.
            mStruct = ChildStructure(parent, "SLOT", compID, dia, depth, width, alpha, machiningID, net)
        End Sub

        Public Sub SetSlotId(ByVal id As String)
            ' An empty id keeps the GUID set by ChildStructure.
            If Not String.IsNullOrEmpty(id) Then mStruct.CavityID = id
        End Sub

        Public Function CreateSlot(Optional ByVal rebuild As Boolean = True) As Feature
            Return CreateSlotAtLocation(rebuild, Nothing, Nothing)
        End Function

        ''' <summary>At point (model) or, when Nothing, at the parent's centre on its face.</summary>
        Public Function CreateSlotAtLocation(ByVal rebuild As Boolean, ByVal point As MathPoint, ByVal face As Face2) As Feature
            Dim f As Face2 = Nothing
            ' The parent point and face are always computed first, then replaced by any point or
            ' face the caller gave. If neither side supplies both, CreateRecordedCavity returns
            ' Nothing.
            Dim p As MathPoint = ParentFacePoint(mParent, swApp, f)
            If face IsNot Nothing Then f = face
            If point IsNot Nothing Then p = point
            Return CreateRecordedCavity(swApp, swModel, f, p, mStruct, mStruct.ComponentID & "-SLOT", True)
        End Function

    End Class

    ''' <summary>An undercut of a virtual cavity, recorded as a child cavity (type "UC"):
    ''' circle 0 = diameter and depth, its angle field = height; offset in OffsetDistance.</summary>
    Public Class VirtualUC

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        Private mParent As CavityData
        Private mStruct As CCavityStructure

        Public WriteOnly Property CavityID As String
            Set(ByVal value As String)
                ' An empty value is ignored, so the generated GUID stays.
                If Not String.IsNullOrEmpty(value) Then mStruct.CavityID = value
            End Set
        End Property

        Public Sub New(ByVal app As Object, ByVal doc As Object, ByVal unit As swLengthUnit_e, ByVal parent As CavityData,
                       ByVal dia As Object, ByVal height As Object, ByVal offset As Object, ByVal depth As Object, ByVal rotation As Object,
                       ByVal compID As String, ByVal machiningID As Object, ByVal net As Object, ByVal builtIn As Object)
            swApp = app : swModel = doc : mParent = parent
            ' Height goes into circle 0's angle field and rotation into AngleAlpha. The offset is
            ' stored separately below as invariant text.
            mStruct = ChildStructure(parent, "UC", compID, dia, depth, height, rotation, machiningID, net)
            mStruct.OffsetDistance = Convert.ToString(offset, Globalization.CultureInfo.InvariantCulture)
            Try
                ' A builtIn value that cannot convert to Boolean leaves IsBuiltInUC at its
                ' default.
                mStruct.IsBuiltInUC = CBool(builtIn)
            Catch ex As Exception
            End Try
        End Sub

        Public Function CreateUC(Optional ByVal rebuild As Boolean = True) As Feature
            Dim f As Face2 = Nothing
            Dim p As MathPoint = ParentFacePoint(mParent, swApp, f)
            ' Always placed at the parent's centre on its face. The result is Nothing when the
            ' parent cannot be read.
            Return CreateRecordedCavity(swApp, swModel, f, p, mStruct, mStruct.ComponentID & "-UC", True)
        End Function

    End Class

End Namespace
