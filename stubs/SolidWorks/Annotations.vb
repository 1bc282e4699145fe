' Stand-in for SolidWorks (not rebuilt): notes, annotations, text formats, attributes and their parameters, and the
' drawing views a drawing document holds. Everything keeps the values set on it.
Namespace SolidWorks.Interop.sldworks

    Public Class TextFormatClass
        Implements TextFormat

        Public Property Bold As Boolean Implements TextFormat.Bold
        Public Property CharHeight As Double Implements TextFormat.CharHeight
        Public Property Italic As Boolean Implements TextFormat.Italic
        Public Property Strikeout As Boolean Implements TextFormat.Strikeout
        Public Property TypeFaceName As String = "Century Gothic" Implements TextFormat.TypeFaceName
        Public Property Underline As Boolean Implements TextFormat.Underline
        Public Property HeightInPoints As Integer = 10

        Public WriteOnly Property CharHeightInPts As Integer Implements TextFormat.CharHeightInPts
            Set(value As Integer)
                HeightInPoints = value
                CharHeight = value * 0.0254 / 72
            End Set
        End Property

        Public Function Copy() As TextFormatClass
            Return DirectCast(MemberwiseClone(), TextFormatClass)
        End Function
    End Class

    ' The annotation of a note or of a display dimension: position, layer, colour, leader, text format.
    Public Class AnnotationClass
        Implements Annotation

        Public ReadOnly Doc As PartDocClass
        ' The note or display dimension this annotation belongs to.
        Public ReadOnly Owner As Object
        Public Property Position As Double() = {0, 0, 0}
        Public Property LayerName As String = ""
        Public Property ColorValue As Integer
        Public Property Leader As Object()
        Public Property Format As TextFormatClass = New TextFormatClass()
        Public Property Name As String

        Public Sub New(doc As PartDocClass, owner As Object)
            Me.Doc = doc : Me.Owner = owner
        End Sub

        Public WriteOnly Property Color As Integer Implements Annotation.Color
            Set(value As Integer)
                ColorValue = value
            End Set
        End Property

        Public Function GetName() As String Implements Annotation.GetName
            If TypeOf Owner Is DisplayDimensionClass Then Return DirectCast(Owner, DisplayDimensionClass).Dimension.ShortName
            Return Name
        End Function

        Public Function GetSpecificAnnotation() As Object Implements Annotation.GetSpecificAnnotation
            Return Owner
        End Function

        Public Function GetTextFormat(Index As Integer) As Object Implements Annotation.GetTextFormat
            Return Format.Copy()
        End Function

        Public Function GetTextFormatCount() As Integer Implements Annotation.GetTextFormatCount
            Return 1
        End Function

        Public Function AnnotationType() As Integer Implements Annotation.GetType
            If TypeOf Owner Is NoteClass Then Return swconst.swAnnotationType_e.swNote
            Return 4
        End Function

        Public Property Layer As String Implements Annotation.Layer
            Get
                Return LayerName
            End Get
            Set(value As String)
                LayerName = value
            End Set
        End Property

        Public Function Select3(AppendFlag As Boolean, Data As SelectData) As Boolean Implements Annotation.Select3
            If Doc Is Nothing Then Return False
            Return Doc.SelectionMgr.Add(If(Owner, Me), If(TypeOf Owner Is NoteClass, swconst.swSelectType_e.swSelNOTES, swconst.swSelectType_e.swSelDIMENSIONS), AppendFlag, 0, Nothing)
        End Function

        Public Function SetLeader2(Leader As Boolean, LeaderSide As Integer, SmartArrow As Boolean, Straight As Boolean, Underlined As Boolean, AllowSingleLeaders As Boolean) As Boolean Implements Annotation.SetLeader2
            Me.Leader = New Object() {Leader, LeaderSide, SmartArrow, Straight, Underlined, AllowSingleLeaders}
            Return True
        End Function

        Public Function SetPosition(X As Double, Y As Double, Z As Double) As Boolean Implements Annotation.SetPosition
            Position = New Double() {X, Y, Z}
            Return True
        End Function

        Public Function SetTextFormat(Index As Integer, UseDoc As Boolean, TextFormat As Object) As Boolean Implements Annotation.SetTextFormat
            If UseDoc Then Format = New TextFormatClass() : Return True
            Dim tf = TryCast(TextFormat, TextFormatClass)
            If tf Is Nothing Then Return False
            Format = tf.Copy()
            Return True
        End Function
    End Class

    Public Class NoteClass
        Implements Note

        Public Property Text As String
        Public Property TagName As String Implements Note.TagName
        Public ReadOnly Annotation As AnnotationClass

        Public Sub New(doc As PartDocClass, text As String)
            Me.Text = text
            Annotation = New AnnotationClass(doc, Me)
        End Sub

        Public Function GetAnnotation() As Object Implements Note.GetAnnotation
            Return Annotation
        End Function

        Public Function SetText(Text As String) As Boolean Implements Note.SetText
            Me.Text = Text
            Return True
        End Function
    End Class

    ' A definition made by SldWorks.DefineAttribute: fresh and unregistered each time; only a registered definition
    ' makes instances.
    Public Class AttributeDefClass
        Implements AttributeDef

        Public ReadOnly Name As String
        Public ReadOnly Parameters As New List(Of Tuple(Of String, Integer, Double))
        Public Property Registered As Boolean

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Function AddParameter(NameIn As String, Type As Integer, DefaultValue As Double, Options As Integer) As Boolean Implements AttributeDef.AddParameter
            If Registered OrElse String.IsNullOrEmpty(NameIn) Then Return False
            If Parameters.Any(Function(p) String.Equals(p.Item1, NameIn, StringComparison.OrdinalIgnoreCase)) Then Return False
            Parameters.Add(Tuple.Create(NameIn, Type, DefaultValue))
            Return True
        End Function

        Public Function Register() As Boolean Implements AttributeDef.Register
            If Registered Then Return False
            Registered = True
            Return True
        End Function

        ' The instance goes on the owner (a feature, face, edge... or the document) and into the feature tree as an
        ' "Attribute" feature named NameIn.
        Public Function CreateInstance5(OwnerDoc As Object, OwnerObj As Object, NameIn As String, Options As Integer, ConfigurationOption As Integer) As Object Implements AttributeDef.CreateInstance5
            Dim doc = TryCast(OwnerDoc, PartDocClass)
            If Not Registered OrElse doc Is Nothing OrElse String.IsNullOrEmpty(NameIn) Then Return Nothing
            If doc.FindFeature(NameIn) IsNot Nothing Then Return Nothing
            Dim att As New AttributeClass(Me, doc, OwnerObj, NameIn)
            Dim owner = TryCast(OwnerObj, EntityBase)
            If owner IsNot Nothing Then owner.Attributes.Add(att)
            Dim feat As New FeatureClass(doc, "Attribute", NameIn) With {.Specific = att}
            att.Feature = feat
            doc.AddFeature(feat)
            ' On a feature the attribute shows as that feature's sub-feature.
            If TypeOf OwnerObj Is FeatureClass Then doc.AddSubFeature(CType(OwnerObj, FeatureClass), feat)
            Return att
        End Function
    End Class

    Public Class AttributeClass
        Implements Attribute

        Public ReadOnly Definition As AttributeDefClass
        Public ReadOnly Doc As PartDocClass
        Public ReadOnly Owner As Object
        Public ReadOnly Name As String
        Public Property Feature As FeatureClass
        Public ReadOnly Parameters As New List(Of ParameterClass)

        Public Sub New(def As AttributeDefClass, doc As PartDocClass, owner As Object, name As String)
            Definition = def : Me.Doc = doc : Me.Owner = owner : Me.Name = name
            For Each p In def.Parameters
                Parameters.Add(New ParameterClass(p.Item1, p.Item2, p.Item3))
            Next
        End Sub

        Public Function Delete(WithUndo As Boolean) As Boolean Implements Attribute.Delete
            Dim owner = TryCast(Me.Owner, EntityBase)
            If owner IsNot Nothing Then owner.Attributes.Remove(Me)
            If Feature IsNot Nothing Then Doc.RemoveFeature(Feature)
            Return True
        End Function

        Public Function GetEntity2() As Object Implements Attribute.GetEntity2
            Return Owner
        End Function

        Public Function GetName() As String
            Return Name
        End Function

        Public Function GetParameter(Name As String) As Object Implements Attribute.GetParameter
            Return Parameters.FirstOrDefault(Function(p) String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class ParameterClass
        Implements Parameter

        Public ReadOnly Name As String
        Public ReadOnly Type As Integer
        Public Property StringValue As String = ""
        Public Property DoubleValue As Double

        Public Sub New(name As String, type As Integer, defaultValue As Double)
            Me.Name = name : Me.Type = type : DoubleValue = defaultValue
        End Sub

        Public Function GetStringValue() As String Implements Parameter.GetStringValue
            Return StringValue
        End Function

        Public Function SetDoubleValue2(Value As Double, Config_opt As Integer, Config_name As String) As Boolean Implements Parameter.SetDoubleValue2
            DoubleValue = Value
            Return True
        End Function

        Public Function SetStringValue2(StringValue As String, Config_opt As Integer, Config_name As String) As Boolean Implements Parameter.SetStringValue2
            Me.StringValue = If(StringValue, "")
            Return True
        End Function
    End Class

    ' A drawing: its views, each with a name, an orientation and annotations (a test adds them with AddView).
    Public Class DrawingDocClass
        Inherits PartDocClass
        Implements DrawingDoc

        Public ReadOnly Views As New List(Of ViewClass)
        Public Property ActiveViewName As String

        Public Sub New(app As SldWorksClass, title As String)
            MyBase.New(app, title)
            DocumentType = swconst.swDocumentTypes_e.swDocDRAWING
        End Sub

        Public Function AddView(name As String, orientation As MathTransformClass) As ViewClass
            Dim v As New ViewClass(Me, name, If(orientation, MathTransformClass.Identity))
            Views.Add(v)
            Return v
        End Function

        Public Function ActivateView(ViewName As String) As Boolean Implements DrawingDoc.ActivateView
            If Not Views.Any(Function(v) v.Name = ViewName) Then Return False
            ActiveViewName = ViewName
            Return True
        End Function

        Private Sub DrawingClearSelection2(All As Boolean) Implements DrawingDoc.ClearSelection2
            ClearSelection2(All)
        End Sub

        Private Function DrawingFeatureByName(Name As String) As Object Implements DrawingDoc.FeatureByName
            Return FeatureByName(Name)
        End Function

        Public Function GetFirstView() As Object Implements DrawingDoc.GetFirstView
            Return Views.FirstOrDefault()
        End Function
    End Class

    Public Class ViewClass
        Implements View

        Public ReadOnly Drawing As DrawingDocClass
        Public ReadOnly ViewName As String
        Public ReadOnly Orientation As MathTransformClass
        Public ReadOnly Annotations As New List(Of AnnotationClass)

        Public Sub New(drawing As DrawingDocClass, name As String, orientation As MathTransformClass)
            Me.Drawing = drawing : ViewName = name : Me.Orientation = orientation
        End Sub

        ' Adds a note annotation with the given text on the given layer.
        Public Function AddAnnotation(text As String, layer As String) As AnnotationClass
            Dim n As New NoteClass(Drawing, text)
            n.Annotation.LayerName = layer
            Annotations.Add(n.Annotation)
            Return n.Annotation
        End Function

        Public Function GetAnnotationCount() As Integer Implements View.GetAnnotationCount
            Return Annotations.Count
        End Function

        Public Function GetAnnotations() As Object Implements View.GetAnnotations
            If Annotations.Count = 0 Then Return Nothing
            Return Annotations.Cast(Of Object).ToArray()
        End Function

        Public Function GetName2() As String Implements View.GetName2
            Return ViewName
        End Function

        Public Function GetNextView() As Object Implements View.GetNextView
            Dim i = Drawing.Views.IndexOf(Me)
            If i + 1 >= Drawing.Views.Count Then Return Nothing
            Return Drawing.Views(i + 1)
        End Function

        Public ReadOnly Property ModelToViewTransform As MathTransform Implements View.ModelToViewTransform
            Get
                Return Orientation
            End Get
        End Property

        Public ReadOnly Property Name As String Implements View.Name
            Get
                Return ViewName
            End Get
        End Property
    End Class

End Namespace
