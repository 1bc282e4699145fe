' Stand-in for SolidWorks (not rebuilt): the application object (SldWorksClass), its frame and status bar, the attribute
' definitions, user preferences, selection filters and the add-in menu items, plus a new block part to work on.
Namespace SolidWorks.Interop.sldworks

    Public Class MenuItemRecord
        Public Property MenuItem As String
        Public Property CallbackFunction As String
        Public Property Callback As Object
        Public Property Cookie As Integer
    End Class

    Public Class SldWorksClass
        Implements SldWorks

        Public ReadOnly Documents As New List(Of PartDocClass)
        Public Property ActiveDocument As PartDocClass
        Public ReadOnly Preferences As New Dictionary(Of Integer, Boolean)
        Public ReadOnly IntegerPreferences As New Dictionary(Of Integer, Integer)
        Public ReadOnly SelectionFilters As New Dictionary(Of Integer, Boolean)
        Public Property ApplySelectionFilter As Boolean
        Public Property FailedFeaturesAllowed As Boolean
        Public ReadOnly Commands As New List(Of Integer)
        Public ReadOnly AddIns As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly FrameObject As New FrameClass()
        Private ReadOnly callbacks As New Dictionary(Of Integer, Object)
        Private ReadOnly items As New List(Of MenuItemRecord)
        Private partCount As Integer

        ' The menu items the add-ins registered: text, callback name and the object called.
        Public ReadOnly Property MenuItems As IReadOnlyList(Of MenuItemRecord)
            Get
                Return items.AsReadOnly()
            End Get
        End Property

        ' A new part holding the three default planes and one block (metres): x from 0 to lengthX, y from -widthY to 0,
        ' z from -heightZ to 0. Faces are named by side: A (+Y), B (+Z), C (-Y), D (-X), E (+X), F (-Z).
        Public Function NewBlockPart(lengthX As Double, widthY As Double, heightZ As Double) As ModelDoc2
            If lengthX <= 0 OrElse widthY <= 0 OrElse heightZ <= 0 Then Return Nothing
            partCount += 1
            Dim doc As New PartDocClass(Me, "Part" & partCount)
            doc.AddFeature(New RefPlaneFeatureClass(doc, "Front Plane") With {.XDir = {1, 0, 0}, .YDir = {0, 1, 0}, .NormalDir = {0, 0, 1}})
            doc.AddFeature(New RefPlaneFeatureClass(doc, "Top Plane") With {.XDir = {1, 0, 0}, .YDir = {0, 0, -1}, .NormalDir = {0, 1, 0}})
            doc.AddFeature(New RefPlaneFeatureClass(doc, "Right Plane") With {.XDir = {0, 0, -1}, .YDir = {0, 1, 0}, .NormalDir = {1, 0, 0}})
            doc.AddFeature(New FeatureClass(doc, "OriginProfileFeature", "Origin"))
            Dim block As New FeatureClass(doc, "Extrusion", "Block")
            Dim body As New BodyClass With {.BoxMin = {0, -widthY, -heightZ}, .BoxMax = {lengthX, 0, 0}}
            body.Features.Add(block)
            doc.Body = body
            Dim lo = body.BoxMin, hi = body.BoxMax
            Dim faces = {
                FaceClass.Planar("A", {0, 1, 0}, {lo(0), hi(1), lo(2)}, {hi(0), hi(1), hi(2)}),
                FaceClass.Planar("B", {0, 0, 1}, {lo(0), lo(1), hi(2)}, {hi(0), hi(1), hi(2)}),
                FaceClass.Planar("C", {0, -1, 0}, {lo(0), lo(1), lo(2)}, {hi(0), lo(1), hi(2)}),
                FaceClass.Planar("D", {-1, 0, 0}, {lo(0), lo(1), lo(2)}, {lo(0), hi(1), hi(2)}),
                FaceClass.Planar("E", {1, 0, 0}, {hi(0), lo(1), lo(2)}, {hi(0), hi(1), hi(2)}),
                FaceClass.Planar("F", {0, 0, -1}, {lo(0), lo(1), lo(2)}, {hi(0), hi(1), lo(2)})}
            For Each f In faces
                f.Owner = block : f.Doc = doc
                block.Faces.Add(f)
            Next
            ' The twelve edges, each shared by the two faces whose boxes both hold it.
            For Each f In faces
                Dim c = f.Corners()
                For i = 0 To 3
                    Dim a = c(i), b = c((i + 1) Mod 4)
                    If doc.Body.Faces.SelectMany(Function(x) x.Edges).Any(Function(e) (Same(e.StartPoint, a) AndAlso Same(e.EndPoint, b)) OrElse (Same(e.StartPoint, b) AndAlso Same(e.EndPoint, a))) Then Continue For
                    Dim edge As New EdgeClass With {.StartPoint = a, .EndPoint = b, .Doc = doc}
                    For Each g In faces
                        If g.Contains(a) AndAlso g.Contains(b) Then edge.Faces.Add(g) : g.Edges.Add(edge)
                    Next
                Next
                doc.AddFacesToBody({f})
            Next
            doc.AddFeature(block)
            Documents.Add(doc)
            ActiveDocument = doc
            Return doc
        End Function

        Private Shared Function Same(a As Double(), b As Double()) As Boolean
            Return Math.Abs(a(0) - b(0)) < 0.0000001 AndAlso Math.Abs(a(1) - b(1)) < 0.0000001 AndAlso Math.Abs(a(2) - b(2)) < 0.0000001
        End Function

        ' A new empty drawing; a test adds views to it (DrawingDocClass.AddView, ViewClass.AddAnnotation).
        Public Function NewDrawing(title As String) As DrawingDocClass
            Dim d As New DrawingDocClass(Me, title)
            Documents.Add(d)
            ActiveDocument = d
            Return d
        End Function

        ' Calls the callback registered for the menu item, by name, on the object its add-in gave, as SolidWorks does.
        Public Sub RunMenuItem(menuItem As String)
            Dim item = items.FirstOrDefault(Function(i) String.Equals(i.MenuItem, menuItem, StringComparison.OrdinalIgnoreCase))
            If item Is Nothing Then Throw New ArgumentException("No such menu item: " & menuItem)
            CallByName(item.Callback, item.CallbackFunction, CallType.Method)
        End Sub

        Public ReadOnly Property ActiveDoc As Object Implements SldWorks.ActiveDoc
            Get
                Return ActiveDocument
            End Get
        End Property

        Public Function AddMenuItem2(DocumentType As Integer, Cookie As Integer, MenuItem As String, Position As Integer, CallbackFunction As String, UpdateFunction As String, HintString As String) As Integer Implements SldWorks.AddMenuItem2
            Dim target As Object = Nothing
            If Not callbacks.TryGetValue(Cookie, target) Then Return -1
            ' SolidWorks takes "Item@Menu"; the item text is the part before the "@".
            items.Add(New MenuItemRecord With {.MenuItem = Split(MenuItem, "@")(0), .CallbackFunction = CallbackFunction, .Callback = target, .Cookie = Cookie})
            Return items.Count - 1
        End Function

        Public Function SetAddinCallbackInfo(ModuleHandle As Long, AddinCallbacks As Object, Cookie As Integer) As Boolean Implements SldWorks.SetAddinCallbackInfo
            If AddinCallbacks Is Nothing Then Return False
            callbacks(Cookie) = AddinCallbacks
            Return True
        End Function

        Public Sub AllowFailedFeatureCreation(Allow As Boolean) Implements SldWorks.AllowFailedFeatureCreation
            FailedFeaturesAllowed = Allow
        End Sub

        Public Function DefineAttribute(Name As String) As Object Implements SldWorks.DefineAttribute
            If String.IsNullOrEmpty(Name) Then Return Nothing
            Return New AttributeDefClass(Name)
        End Function

        Public Function Frame() As Object Implements SldWorks.Frame
            Return FrameObject
        End Function

        Public Function IFrameObject() As Object Implements SldWorks.IFrameObject
            Return FrameObject
        End Function

        Public ReadOnly Property FrameLeft As Integer Implements SldWorks.FrameLeft
            Get
                Return FrameObject.Left
            End Get
        End Property

        Public ReadOnly Property FrameTop As Integer Implements SldWorks.FrameTop
            Get
                Return FrameObject.Top
            End Get
        End Property

        Public ReadOnly Property FrameState As Integer Implements SldWorks.FrameState
            Get
                Return FrameObject.State
            End Get
        End Property

        Public Function GetAddInObject(Clsid As String) As Object Implements SldWorks.GetAddInObject
            Dim o As Object = Nothing
            If Clsid IsNot Nothing Then AddIns.TryGetValue(Clsid, o)
            Return o
        End Function

        ' Faces and other entities of the stand-in are kept objects, so the same entity is the same object.
        Public Function IsSame(Object1 As Object, Object2 As Object) As Integer Implements SldWorks.IsSame
            Return If(Object1 Is Object2, swconst.swObjectEquality.swObjectSame, swconst.swObjectEquality.swObjectNotSame)
        End Function

        Public Function GetApplySelectionFilter() As Boolean Implements SldWorks.GetApplySelectionFilter
            Return ApplySelectionFilter
        End Function

        Public Sub SetApplySelectionFilter(State As Boolean) Implements SldWorks.SetApplySelectionFilter
            ApplySelectionFilter = State
        End Sub

        Public Function GetMathUtility() As Object Implements SldWorks.GetMathUtility
            Return New MathUtilityClass()
        End Function

        Public Function GetModeler() As Object Implements SldWorks.GetModeler
            Return New ModelerClass()
        End Function

        ' The selection types whose filter is on.
        Public Function GetSelectionFilters() As Object Implements SldWorks.GetSelectionFilters
            Dim on_ = SelectionFilters.Where(Function(kv) kv.Value).Select(Function(kv) kv.Key).ToArray()
            If on_.Length = 0 Then Return Nothing
            Return on_
        End Function

        Public Sub SetSelectionFilter(SelType As Integer, State As Boolean) Implements SldWorks.SetSelectionFilter
            SelectionFilters(SelType) = State
        End Sub

        Public Sub SetSelectionFilters(SelType As Object, State As Boolean) Implements SldWorks.SetSelectionFilters
            If SelType Is Nothing Then Exit Sub
            If TypeOf SelType Is Array Then
                For Each t In DirectCast(SelType, Array)
                    SelectionFilters(CInt(t)) = State
                Next
            Else
                SelectionFilters(CInt(SelType)) = State
            End If
        End Sub

        Public Function GetUserPreferenceIntegerValue(UserPreferenceValue As Integer) As Integer Implements SldWorks.GetUserPreferenceIntegerValue
            Dim v = 0
            IntegerPreferences.TryGetValue(UserPreferenceValue, v)
            Return v
        End Function

        Public Function GetUserPreferenceToggle(UserPreferenceToggle As Integer) As Boolean Implements SldWorks.GetUserPreferenceToggle
            Dim v = False
            Preferences.TryGetValue(UserPreferenceToggle, v)
            Return v
        End Function

        Public Sub SetUserPreferenceToggle(UserPreferenceValue As Integer, OnFlag As Boolean) Implements SldWorks.SetUserPreferenceToggle
            Preferences(UserPreferenceValue) = OnFlag
        End Sub

        ' The release this stand-in answers for (SolidWorks 2019 is 27); a test may set an older one.
        Public Property Revision As String = "27.0.0"

        Public Function RevisionNumber() As String Implements SldWorks.RevisionNumber
            Return Revision
        End Function

        ' Commands run by number are recorded; 3113 (flip a selected plane's normal) acts on the selected planes.
        Public Function RunCommand(CommandID As Integer, NewTitle As String) As Boolean Implements SldWorks.RunCommand
            Commands.Add(CommandID)
            If CommandID <> 3113 OrElse ActiveDocument Is Nothing Then Return False
            Dim planes = ActiveDocument.SelectionMgr.Items.Select(Function(i) i.Obj).OfType(Of RefPlaneFeatureClass)().ToList()
            For Each p In planes
                Dim data = DirectCast(p.Definition, RefPlaneFeatureDataClass)
                data.ReverseDirection = True
                p.ModifyDefinition(data, ActiveDocument, Nothing)
            Next
            Return planes.Count > 0
        End Function
    End Class

    ' The main window: its handle (the host may set one), position and state, and the status bar pane.
    Public Class FrameClass
        Implements Frame

        Public Property Handle As IntPtr
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property State As Integer = swconst.swWindowState_e.swWindowNormal
        Public ReadOnly StatusBar As New StatusBarPaneClass()

        Public Function GetHWnd() As Integer
            ' The main window is a real window: without a host one, a hidden one stands for it, so forms it owns can show.
            If Handle = IntPtr.Zero Then Handle = New System.Windows.Forms.Form().Handle
            Return Handle.ToInt32()
        End Function

        Public Function GetStatusBarPane() As Object
            Return StatusBar
        End Function
    End Class

    Public Class StatusBarPaneClass
        Public Property Visible As Boolean
    End Class

End Namespace
