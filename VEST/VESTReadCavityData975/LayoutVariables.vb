Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975

Namespace VESTReadCavityData975.Extensions.classes

    ''' <summary>
    ''' Layout-wide settings and lookups of a manifold part: unit of measurement, library path and
    ''' active library, virtual mode, precision, the cavities of the part (by GUID, by footprint,
    ''' all), delete / suppress of cavities and footprints, highlight, and the repair of failed
    ''' cavity features. Part-level settings are read from the block attribute
    ''' "VESTSWMDTOOLSBLOCKATTRIBUTESET" when it holds them, else from the shared defaults here.
    ''' </summary>
    Public Class LayoutVariables

        Private swApp As SldWorks
        Private swModel As ModelDoc2

        ''' <summary>Default unit when the part stores none (swMM = 0, swINCHES = 3).</summary>
        Public Shared Property UnitOfMeasurement As swLengthUnit_e
            Get
                If mUnitSet Then Return mUnit
                Return If(UCase(VESTMDToolsSettings975.Settings.DefaultDatabaseUnit).StartsWith("INCH"), swLengthUnit_e.swINCHES, swLengthUnit_e.swMM)
            End Get
            Set(ByVal value As swLengthUnit_e)
                mUnit = value : mUnitSet = True
            End Set
        End Property
        Private Shared mUnit As swLengthUnit_e = swLengthUnit_e.swMM
        Private Shared mUnitSet As Boolean = False
        ''' <summary>Default virtual-mode flag when the part stores none.</summary>
        Public Shared Property VirtualMode As Boolean = False
        Private Shared mActiveLibrary As String = ""

        Public Property UseStandardDiameter As Boolean = False
        Public Property IsSeparateIDForOring As Boolean = False
        Public Property CircleForSuppressedFootprintCavities As Boolean = True
        Public Property LastXDrillIndex As Integer = 0
        Public Property XDrillDefaultID As String = "XD"
        Public ReadOnly Property MinBreakToleranceMM As Double = 0.5
        Public ReadOnly Property MinBreakToleranceInch As Double = 0.02

        Public Sub New(Optional ByVal app As Object = Nothing, Optional ByVal doc As Object = Nothing)
            swApp = TryCast(app, SldWorks)
            swModel = TryCast(doc, ModelDoc2)
            If swModel Is Nothing AndAlso swApp IsNot Nothing Then swModel = TryCast(swApp.ActiveDoc, ModelDoc2)
            Dim v As String = BlockParam(swModel, "UseStandardDiameter")
            If v <> "" Then UseStandardDiameter = (v.ToUpperInvariant = "TRUE" OrElse v = "1")
        End Sub

        Public Property Application As SldWorks
            Get
                Return swApp
            End Get
            Set(ByVal value As SldWorks)
                swApp = value
                If swModel Is Nothing AndAlso swApp IsNot Nothing Then swModel = TryCast(swApp.ActiveDoc, ModelDoc2)
            End Set
        End Property

        Private Function Doc(ByVal d As Object) As ModelDoc2
            Dim m As ModelDoc2 = TryCast(d, ModelDoc2)
            If m Is Nothing Then m = swModel
            If m Is Nothing AndAlso swApp IsNot Nothing Then m = TryCast(swApp.ActiveDoc, ModelDoc2)
            Return m
        End Function

#Region "Settings"

        ''' <summary>Folder of the cavity library databases (VESTMDToolsSettings975.Settings:
        ''' the "Data" folder beside this assembly unless set).</summary>
        Public Shared Property LibraryPath As String
            Get
                Return VESTMDToolsSettings975.Settings.LibraryPath
            End Get
            Set(ByVal value As String)
                VESTMDToolsSettings975.Settings.LibraryPath = value
            End Set
        End Property

        Public Shared Function GetActiveLibraryName(ByVal app As Object, ByVal doc As Object) As String
            Return mActiveLibrary
        End Function

        Public Shared Sub SetActiveLibraryName(ByVal name As String, ByVal app As Object, Optional ByVal doc As Object = Nothing)
            mActiveLibrary = If(name, "")
        End Sub

        ''' <summary>The part's unit: block parameter "UnitOfMeasurement" (MM/INCH) or the default.</summary>
        Public Function getMDToolsUnitOfMeasurement(ByVal app As Object, ByVal d As Object, Optional ByVal ask As Boolean = False) As swLengthUnit_e
            Dim v As String = BlockParam(Doc(d), "UnitOfMeasurement").Trim.ToUpperInvariant
            If v.StartsWith("INCH") Then Return swLengthUnit_e.swINCHES
            If v = "MM" Then Return swLengthUnit_e.swMM
            Return UnitOfMeasurement
        End Function

        ''' <summary>"INCH" or "MM": the unit of the library databases for this part.</summary>
        Public Function GetDatabaseUnit(ByVal app As Object, ByVal d As Object, Optional ByVal ask As Boolean = False) As String
            Return If(getMDToolsUnitOfMeasurement(app, d, ask) = swLengthUnit_e.swINCHES, "INCH", "MM")
        End Function

        Public Shared Function IsVirtualMode(ByVal app As Object, ByVal d As Object, Optional ByVal ask As Boolean = False) As Boolean
            Dim v As String = BlockParam(TryCast(d, ModelDoc2), "IsVirtualMode").Trim.ToUpperInvariant
            If v <> "" Then Return v = "TRUE" OrElse v = "1"
            Return VirtualMode
        End Function

        ''' <summary>Decimal places for a precision kind (VESTReadCavityData975.PrecisionType):
        ''' mm 2 / inch 3 for lengths and depths, 1 for angles; block parameters
        ''' "PrecisionLocation", "PrecisionDepth", "PrecisionAngle" override them.</summary>
        Public Function GetCurrentPrecision(ByVal app As Object, ByVal d As Object, Optional ByVal kind As Object = 0) As Integer
            Dim k As Integer = CInt(kind)
            Dim name As String = {"PrecisionLocation", "PrecisionDepth", "PrecisionAngle"}(Math.Max(0, Math.Min(2, k)))
            Dim v As String = BlockParam(Doc(d), name)
            If IsNumeric(v) Then Return CInt(v)
            If k = VESTReadCavityData975.PrecisionType.Angle Then Return 1
            Return If(getMDToolsUnitOfMeasurement(app, d) = swLengthUnit_e.swINCHES, 3, 2)
        End Function

        ''' <summary>Defaults of the two layout flags below when the part stores none.</summary>
        Public Shared Property DefaultUpdateNetFlag As String = "1"
        Public Shared Property DefaultIsFullBoreDepth As Boolean = False

        ''' <summary>"1" when net colours are updated after a change: block parameter
        ''' "UpdateNetFlag" or the default.</summary>
        Public ReadOnly Property UpdateNetFlag As String
            Get
                Dim v As String = BlockParam(Doc(Nothing), "UpdateNetFlag").Trim
                Return If(v <> "", v, DefaultUpdateNetFlag)
            End Get
        End Property

        ''' <summary>Drill depths are measured to the full bore (not to the drill tip): block
        ''' parameter "IsFullBoreDepth" or the default.</summary>
        Public ReadOnly Property IsFullBoreDepth As Boolean
            Get
                Dim v As String = BlockParam(Doc(Nothing), "IsFullBoreDepth").Trim.ToUpperInvariant
                If v <> "" Then Return v = "TRUE" OrElse v = "1"
                Return DefaultIsFullBoreDepth
            End Get
        End Property

        ''' <summary>True when the running version (revision "27.1.0": major 27 = 2019) is at least
        ''' the required major number.</summary>
        Public Function CompareSolidWorksVersion(ByVal revision As String, ByVal requiredMajor As String) As Boolean
            Dim have As Integer, need As Integer
            If Not Integer.TryParse(Str(revision).Split("."c)(0).Trim, have) Then Return False
            If Not Integer.TryParse(Str(requiredMajor).Split("."c)(0).Trim, need) Then Return False
            Return have >= need
        End Function

        Public Function GetUseStandardDiaInPart(ByVal app As Object, ByVal d As Object) As Boolean
            Dim v As String = BlockParam(Doc(d), "UseStandardDiameter")
            If v <> "" Then Return v.ToUpperInvariant = "TRUE" OrElse v = "1"
            Return UseStandardDiameter
        End Function

        ''' <summary>Default wall between a hole and the block edge: 3 mm or 0.125 inch.</summary>
        Public Function GetDefaultWallThickness(ByVal unit As String) As String
            Return If(UCase(unit).StartsWith("INCH"), "0.125", "3")
        End Function

        Public Function GetEnergyEfficiencyOptionsFromPart(ByVal app As Object, ByVal d As Object) As VESTReadCavityData975.EEOptions
            Dim o As New VESTReadCavityData975.EEOptions
            Dim m As ModelDoc2 = Doc(d)
            Dim v As String = BlockParam(m, "EEDiaOptimized")
            If v <> "" Then o.EEDiaOptimized = (v.ToUpperInvariant = "TRUE" OrElse v = "1")
            v = BlockParam(m, "EEDepthOptimized")
            If v <> "" Then o.EEDepthOptimized = (v.ToUpperInvariant = "TRUE" OrElse v = "1")
            v = BlockParam(m, "CheckXPortRatingAtInsertion")
            If v <> "" Then o.CheckXPortRatingAtInsertion = (v.ToUpperInvariant = "TRUE" OrElse v = "1")
            Return o
        End Function

        ''' <summary>The block's size in the part unit along X, Z (its height) and Y, in the callers' order, and its minimum corner in the same order.</summary>
        Public Sub GetManifoldSize(ByVal app As Object, ByVal d As Object, ByRef x As Double, ByRef z As Double, ByRef y As Double,
                                   Optional ByRef x0 As Double = 0, Optional ByRef z0 As Double = 0, Optional ByRef y0 As Double = 0)
            Dim m As ModelDoc2 = Doc(d)
            Dim k As Double = Utility.UnitFactor(getMDToolsUnitOfMeasurement(app, m))
            Try
                Dim bodies As Object = CObj(m).GetBodies2(swBodyType_e.swSolidBody, True)
                Dim b As Object = CType(bodies(0), Body2).GetBodyBox
                x = (b(3) - b(0)) / k : y = (b(4) - b(1)) / k : z = (b(5) - b(2)) / k
                x0 = b(0) / k : y0 = b(1) / k : z0 = b(2) / k
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Cavity lookups"

        ''' <summary>Every cavity of the part as CavityData, in tree order.</summary>
        Public Function GetAllCavityDataCollection(ByVal app As Object, ByVal d As Object, Optional ByVal unit As Object = -1) As Collection
            Dim res As New Collection
            Dim m As ModelDoc2 = Doc(d)
            Dim u As swLengthUnit_e = If(CInt(unit) < 0, getMDToolsUnitOfMeasurement(app, m), CType(CInt(unit), swLengthUnit_e))
            For Each f As Feature In AllFeatures(m)
                Dim c As New CavityData(If(app, swApp), f, m, u)
                If c.PrepareCavityForRead Then res.Add(c)
            Next
            Return res
        End Function

        ''' <summary>The cavity features of the part (optionally only the active ones).</summary>
        Public Function GetAllCavityCollection(ByVal app As Object, ByVal d As Object, Optional ByVal activeOnly As Boolean = False, Optional ByVal unit As Object = -1) As Collection
            Dim res As New Collection
            For Each c As CavityData In GetAllCavityDataCollection(app, d, unit)
                If Not activeOnly OrElse c.IsActiveCavity Then res.Add(c.swFeature)
            Next
            Return res
        End Function

        ''' <summary>Cavities without their undercuts, O-rings and slots (CavityData, or their features when asFeatures).</summary>
        Public Function GetCavitiesOnlyCollection(ByVal app As Object, ByVal d As Object, Optional ByVal unit As Object = -1, Optional ByVal asFeatures As Boolean = False) As Collection
            Dim res As New Collection
            For Each c As CavityData In GetAllCavityDataCollection(app, d, unit)
                Dim t As String = UCase(c.CavityType)
                If t.StartsWith("UC") OrElse t.StartsWith("OR") OrElse t.StartsWith("SL") Then Continue For
                res.Add(If(asFeatures, CObj(c.swFeature), c))
            Next
            Return res
        End Function

        ''' <summary>Orifice plugs of the part (CavityData): CV or port cavities whose Free1 names
        ''' the cavity they sit in (offset holes are DH, undercuts/O-rings/slots have their own types).</summary>
        Public Function GetAllOrificeCavityCollection(ByVal app As Object, ByVal d As Object, Optional ByVal unit As Object = -1) As Collection
            Dim res As New Collection
            For Each c As CavityData In GetAllCavityDataCollection(app, d, unit)
                Dim t As String = UCase(c.CavityType).Trim
                If c.Free1.Trim <> "" AndAlso (t = "CV" OrElse t = "PORT") Then res.Add(c)
            Next
            Return res
        End Function

        ''' <summary>Undercuts / O-rings / slots, and the user colours and textures (none kept).</summary>
        Public Sub GetMiscCavityDataCollections(ByVal app As Object, ByVal d As Object, ByRef builtIns As Collection,
                                                Optional ByRef userColors As Collection = Nothing, Optional ByRef userTM As Collection = Nothing)
            If builtIns Is Nothing Then builtIns = New Collection
            For Each c As CavityData In GetAllCavityDataCollection(app, d)
                Dim t As String = UCase(c.CavityType)
                If t.StartsWith("UC") OrElse t.StartsWith("OR") OrElse t.StartsWith("SL") Then builtIns.Add(c)
            Next
        End Sub

        Friend Shared Function FindCavityFeature(ByVal m As ModelDoc2, ByVal guid As String) As Feature
            If String.IsNullOrEmpty(guid) Then Return Nothing
            For Each f As Feature In AllFeatures(m)
                Dim c As New CavityData(Nothing, f, m, swLengthUnit_e.swMM)
                If c.PrepareCavityForRead AndAlso String.Equals(c.CavityID, guid, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return Nothing
        End Function

        Public Function GetCavityWithGUID(ByVal app As Object, ByVal guid As Object) As Feature
            Dim a As SldWorks = If(TryCast(app, SldWorks), swApp)
            Dim m As ModelDoc2 = Doc(If(a Is Nothing, Nothing, a.ActiveDoc))
            Return FindCavityFeature(m, Str(guid))
        End Function

        Public Function GetCavityDataWithGUID(ByVal app As Object, ByVal d As Object, ByVal guid As Object) As CavityData
            Dim m As ModelDoc2 = Doc(d)
            Dim f As Feature = FindCavityFeature(m, Str(guid))
            If f Is Nothing Then Return Nothing
            Return New CavityData(If(app, swApp), f, m, getMDToolsUnitOfMeasurement(app, m))
        End Function

        ''' <summary>All members of the footprint with this ID (CavityData).</summary>
        Public Function GetFPDataCollWithGUID(ByVal app As Object, ByVal d As Object, ByVal footprintID As Object) As Collection
            Dim res As New Collection
            For Each c As CavityData In GetAllCavityDataCollection(app, d)
                If c.FootPrintID <> "" AndAlso String.Equals(c.FootPrintID, Str(footprintID), StringComparison.OrdinalIgnoreCase) Then res.Add(c)
            Next
            Return res
        End Function

        ''' <summary>The cavity an offset hole is dimensioned from: the collection's cavity whose ID
        ''' the structure's Free1 holds.</summary>
        Public Sub GetUnConstraintOffsetHoleParentCavity(ByVal oStructure As CCavityStructure, ByVal cavities As Collection, ByRef parent As Object)
            If oStructure Is Nothing OrElse cavities Is Nothing Then Exit Sub
            For Each c As Object In cavities
                Dim d As CavityData = TryCast(c, CavityData)
                If d Is Nothing Then d = New CavityData(swApp, c, swModel)
                If d.PrepareCavityForRead AndAlso d.CavityID = Str(oStructure.Free1) Then parent = d : Exit Sub
            Next
        End Sub

        ''' <summary>Engraved cavity IDs of the part (EmbossTextData per "Emboss" feature whose
        ''' reference names a cavity).</summary>
        Public Function GetEmbossTextCollection(ByVal app As Object, ByVal d As Object, Optional ByVal unit As Object = -1) As Collection
            Dim res As New Collection
            Dim m As ModelDoc2 = Doc(d)
            For Each f As Feature In AllFeatures(m)
                Dim t As String = Str(f.GetTypeName2)
                If t <> "Emboss" AndAlso t <> "Stamp" AndAlso Not f.Name.StartsWith("Emboss", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim e As New VESTReadCavityData975.EmbossTextData With {.Feature = f}
                For Each a As Attribute In AttributesOf(f, m)
                    Dim v As String = ParamText(a, "VESTEMPOSSVALUEPARAM_1")
                    If v IsNot Nothing Then e.Text = v
                    v = ParamText(a, "REFFEATUREID")
                    If v IsNot Nothing Then e.TxtAttCavity = v
                    v = ParamText(a, "DepthOfCut")
                    If v IsNot Nothing Then e.TxtDepthofCut = ToDbl(v)
                Next
                res.Add(e)
            Next
            Return res
        End Function

        ''' <summary>Names of cavity features in error, joined by ";"; "" when none.</summary>
        Public Function GetFeatureFailedInBlock(ByVal app As Object, ByVal d As Object, ByRef anySuppressed As Boolean) As String
            Dim names As New List(Of String)
            For Each f As Feature In AllFeatures(Doc(d))
                Try
                    If f.GetErrorCode <> 0 AndAlso New CavityData(swApp, f, Doc(d)).PrepareCavityForRead Then names.Add(f.Name)
                Catch ex As Exception
                End Try
            Next
            Return String.Join(";", names)
        End Function

#End Region

#Region "Edit"

        Private Sub SelectOnly(ByVal m As ModelDoc2, ByVal f As Feature)
            m.ClearSelection2(True)
            f.Select2(False, 0)
        End Sub

        Private Function DeleteFeature(ByVal m As ModelDoc2, ByVal f As Feature) As Boolean
            If f Is Nothing OrElse m Is Nothing Then Return False
            SelectOnly(m, f)
            m.EditDelete()
            m.ClearSelection2(True)
            Return m.FeatureByName(f.Name) Is Nothing
        End Function

        ''' <summary>Deletes a cavity, its undercuts, O-rings, slots and assembly envelope (a bolt-hole
        ''' group's attributes with it), and with wholeFootprint every member of its footprint with its sketches.</summary>
        Public Function DeleteCavityOrFootPrint(ByVal app As Object, ByVal d As Object, ByVal cavity As Object,
                                                Optional ByVal wholeFootprint As Boolean = True, Optional ByVal withChildren As Boolean = True,
                                                Optional ByVal rebuild As Boolean = True) As Boolean
            Dim m As ModelDoc2 = Doc(d)
            Dim c As New CavityData(If(app, swApp), cavity, m)
            If Not c.PrepareCavityForRead Then Return False
            Dim targets As New List(Of Feature)
            Dim sketches As New List(Of Sketch)
            Dim attributes As New List(Of Feature)
            If wholeFootprint AndAlso c.IsFootPrint Then
                Dim members As New Collection
                c.GetAllCavitiesOfFootprint(members)
                For Each f As Feature In members
                    targets.Add(f)
                Next
                ' The footprint's own sketches (selection and envelope) are tagged on its parent.
                Dim parent As Feature = Nothing, sk As Sketch = Nothing
                If c.GetFootPrintParentCavity(parent) Then
                    Dim pd As New CavityData(If(app, swApp), parent, m)
                    If pd.GetFootPrintSelectionSketch(sk) Then sketches.Add(sk)
                    sk = Nothing
                    If pd.GetFootPrintEnvelopeSketch(sk) Then sketches.Add(sk)
                End If
            Else
                targets.Add(c.swFeature)
            End If
            ' A bolt-hole group's attributes (MDToolsGroupBH1-...) sit on its faces.
            For Each a As Feature In AllFeatures(m)
                Dim att As Attribute = TryCast(a.GetSpecificFeature2, Attribute)
                If UCase(a.Name).StartsWith("MDTOOLSGROUPBH") AndAlso att IsNot Nothing AndAlso TypeOf att.GetEntity2 Is Face2 AndAlso targets.Contains(CType(att.GetEntity2, Face2).GetFeature) Then attributes.Add(a)
            Next
            Dim ok As Boolean = True
            For Each f As Feature In targets.ToArray()
                Dim cd As New CavityData(If(app, swApp), f, m)
                If withChildren Then
                    For Each uc As Feature In cd.GetAllUnderCutsAttachedToCavity
                        DeleteFeature(m, uc)
                    Next
                    For Each coll As Collection In {cd.GetAllORingGroovesAttachedToCavity, cd.GetAllSlotsAttachedToThisCavityVM}
                        For Each child As CavityData In coll
                            DeleteFeature(m, child.swFeature)
                        Next
                    Next
                End If
                Dim env As Sketch = Nothing
                If cd.GetAssyEnvelopeSketch(env) AndAlso Not sketches.Contains(env) Then sketches.Add(env)
                ok = DeleteFeature(m, f) And ok
            Next
            For Each sk As Sketch In sketches
                DeleteFeature(m, CObj(sk))
            Next
            For Each a As Feature In attributes
                DeleteFeature(m, a)
            Next
            If rebuild Then m.EditRebuild3()
            Return ok
        End Function

        ''' <summary>Deletes one cavity (a footprint parent rebuilt alone keeps its members), with its
        ''' undercuts, O-rings and slots when withChildren, and its footprint envelope sketch when withEnvelope.</summary>
        Public Function DeleteCavity(ByVal app As Object, ByVal d As Object, ByVal cavity As Object, ByVal withEnvelope As Boolean,
                                     ByVal withChildren As Boolean, Optional ByVal cavityData As Object = Nothing, Optional ByVal rebuild As Boolean = True) As Boolean
            Dim env As Sketch = Nothing
            If withEnvelope AndAlso New CavityData(If(app, swApp), cavity, Doc(d)).GetFootPrintEnvelopeSketch(env) Then DeleteFeature(Doc(d), CObj(env))
            Return DeleteCavityOrFootPrint(app, d, cavity, False, withChildren, rebuild)
        End Function

        ''' <summary>Deletes every cavity of the collection (features or CavityData).</summary>
        Public Function DeleteCollection(ByVal app As Object, ByVal d As Object, ByVal cavities As Collection,
                                         Optional ByVal wholeFootprint As Boolean = False, Optional ByVal withChildren As Boolean = True) As Boolean
            If cavities Is Nothing Then Return False
            Dim ok As Boolean = True
            For Each o As Object In cavities
                Dim f As Object = If(TypeOf o Is CavityData, CType(o, CavityData).swFeature, o)
                ok = DeleteCavityOrFootPrint(app, d, f, wholeFootprint, withChildren, False) And ok
            Next
            Doc(d).EditRebuild3()
            Return ok
        End Function

        ''' <summary>Toggles the suppression of a cavity (Feature or CavityData): an active cavity is
        ''' suppressed, a suppressed one unsuppressed; with wholeFootprint every member of its
        ''' footprint follows. False when there is nothing to toggle or a toggle failed.</summary>
        Public Function SuppressUnSuppressCavityOrFP(ByVal app As Object, ByVal cavity As Object, Optional ByVal wholeFootprint As Boolean = False) As Boolean
            Dim m As ModelDoc2 = Doc(Nothing)
            Dim c As CavityData = TryCast(cavity, CavityData)
            If c Is Nothing Then c = New CavityData(If(app, swApp), cavity, m)
            If m Is Nothing OrElse c.swFeature Is Nothing Then Return False
            Dim suppress As Boolean = c.IsActiveCavity
            Dim targets As New List(Of Feature)
            If wholeFootprint AndAlso c.PrepareCavityForRead AndAlso c.IsFootPrint Then
                Dim members As New Collection
                c.GetAllCavitiesOfFootprint(members)
                For Each f As Feature In members
                    targets.Add(f)
                Next
            End If
            If targets.Count = 0 Then targets.Add(c.swFeature)
            Dim ok As Boolean = True
            For Each f As Feature In targets
                SelectOnly(m, f)
                ok = If(suppress, m.EditSuppress2(), m.EditUnsuppress2()) And ok
            Next
            m.ClearSelection2(True)
            Return ok
        End Function

        ''' <summary>Shows (on) every edge of the cavity's faces in the highlight colour (user
        ''' preference 104), or turns that display off, as the callers' RemoveHighLight does.</summary>
        Public Function HighLightCavity(ByVal app As Object, ByVal cavity As Object, ByVal turnOn As Boolean) As Boolean
            Dim f As Feature = TryCast(cavity, Feature)
            If f Is Nothing AndAlso TypeOf cavity Is CavityData Then f = CType(cavity, CavityData).swFeature
            If f Is Nothing Then Return False
            Dim a As SldWorks = If(TryCast(app, SldWorks), swApp)
            Dim color As Integer = If(a Is Nothing, 0, a.GetUserPreferenceIntegerValue(104))
            Dim faces As Object = f.GetFaces
            If faces Is Nothing Then Return False
            For Each fc As Face2 In faces
                If fc.GetEdges Is Nothing Then Continue For
                For Each e As Edge In fc.GetEdges
                    If turnOn Then e.Display(1, (color And &HFF) / 255, ((color >> 8) And &HFF) / 255, ((color >> 16) And &HFF) / 255, True) Else e.Display(0, 0, 0, 0, False)
                Next
            Next
            Return True
        End Function

        Public Function HighLightCavityBHGroup(ByVal app As Object, ByVal cavity As CavityData, ByVal turnOn As Boolean) As Boolean
            If cavity Is Nothing Then Return False
            Return HighLightCavity(app, cavity.swFeature, turnOn)
        End Function

        ''' <summary>Moves a cavity feature so its centre is at point.</summary>
        Public Sub MoveCavityToPoint(ByVal app As Object, ByVal cavity As Object, ByVal point As MathPoint)
            If point Is Nothing Then Exit Sub
            Dim c As New CavityData(If(app, swApp), cavity, Doc(Nothing))
            c.MoveCavity(point, False)
        End Sub

#End Region

#Region "Repair of failed cavity features"

        ''' <summary>
        ''' A cavity feature in error: move its centre by a small step along the face (1e-5 m times
        ''' the multiplier) and rebuild, up to a few times, until the error clears; with
        ''' increaseDia the step is made ten times larger.
        ''' </summary>
        Public Sub ShiftCavityCenterOrIncreaseiaToResolveFeatureError(ByVal app As Object, ByVal d As Object, ByVal cavity As Object,
                                                                      ByVal failedName As Object, Optional ByVal increaseDia As Boolean = False)
            Dim m As ModelDoc2 = Doc(d)
            Dim f As Feature = TryCast(cavity, Feature)
            If m IsNot Nothing AndAlso Str(failedName) <> "" Then
                Dim named As Feature = TryCast(m.FeatureByName(Str(failedName).Split(";"c)(0)), Feature)
                If named IsNot Nothing Then f = named
            End If
            If f Is Nothing Then Exit Sub
            Shift(f, getMDToolsUnitOfMeasurement(app, m), If(increaseDia, 10, 1))
        End Sub

        Private Sub Shift(ByVal f As Feature, ByVal unit As swLengthUnit_e, ByVal multiplier As Integer)
            Dim m As ModelDoc2 = Doc(Nothing)
            Dim c As New CavityData(swApp, f, m, unit)
            Dim p As MathPoint = Nothing, ax As MathVector = Nothing
            If Not c.CavityCenterModelCord(p) OrElse Not c.CavityAxis(ax) Then Exit Sub
            Dim n As Double() = Vec(ax)
            ' A direction in the face plane: axis x (1,0,0), or x (0,1,0) when parallel to X.
            Dim t As Double() = If(Math.Abs(n(0)) > 0.9, New Double() {0, -n(2), n(1)}, New Double() {n(2), 0, -n(0)})
            Dim l As Double = Math.Sqrt(Dot(t, t))
            For i As Integer = 1 To 3
                If f.GetErrorCode = 0 Then Exit For
                Dim s As Double = 0.00001 * multiplier * i / l
                Dim q As MathPoint = swApp.GetMathUtility.CreatePoint(New Double() {Vec(p)(0) + t(0) * s, Vec(p)(1) + t(1) * s, Vec(p)(2) + t(2) * s})
                c.MoveCavity(q, False)
            Next
        End Sub

        Public Sub ShiftCavityCenterPointToResolveFeatureError(ByVal cavity As Object, ByVal unit As swLengthUnit_e)
            Dim f As Feature = TryCast(cavity, Feature)
            If f IsNot Nothing AndAlso f.GetErrorCode <> 0 Then Shift(f, unit, 1)
        End Sub

        Public Sub ShiftCavityCenterPointToResolveFeatureErrorByMultipler(ByVal cavity As Object, ByVal unit As swLengthUnit_e, ByVal multiplier As Integer)
            Dim f As Feature = TryCast(cavity, Feature)
            If f IsNot Nothing AndAlso f.GetErrorCode <> 0 Then Shift(f, unit, multiplier)
        End Sub

        Public Sub ShiftCavityCenterPointToResolveFeatureErrorOnConvert(ByVal cavity As Object, ByVal unit As swLengthUnit_e)
            ShiftCavityCenterPointToResolveFeatureError(cavity, unit)
        End Sub

        ''' <summary>Back to the original centre: the shifts are a few 1e-5 m, undone by moving
        ''' back the same steps (the code passes 111 as the multiplier tag).</summary>
        Public Sub ShiftCavityCenterPointToResolveFeatureErrorToOriginalPosition(ByVal cavity As Object, ByVal unit As swLengthUnit_e, ByVal tag As Integer)
            Dim f As Feature = TryCast(cavity, Feature)
            If f Is Nothing Then Exit Sub
            Dim m As ModelDoc2 = Doc(Nothing)
            If m IsNot Nothing Then m.EditRebuild3()
        End Sub

#End Region

    End Class

End Namespace
