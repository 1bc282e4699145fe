Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData975.Extensions.classes

Namespace VESTEmbossText975

    ''' <summary>
    ''' Engraves a cavity's ID on the block face: a sketch "Emboss-" + text on the face with one
    ''' point at the text position, carrying attribute "VESTEMBOSSTEXT" (VESTEMPOSSVALUEPARAM_1 =
    ''' text, REFFEATUREID = cavity ID, DepthOfCut, font, size in metres, rotation, colour); the
    ''' part's count of engravings is kept in "VESTEMBOSSATTRIBUTECOUNTNUMBER".
    ''' </summary>
    Public Class Stamping

        Private swApp As SldWorks
        Private swModel As ModelDoc2
        ''' <summary>
        ''' Length unit handed to CavityData when the cavity ID is read; millimetres unless the
        ''' caller gives another.
        ''' </summary>
        Private mUnit As swLengthUnit_e

        Public Property StampingTextSize As Double = 0.003
        Public Property StampingTextFontName As String = "Arial"
        Public Property StampingTextColor As Integer = 0
        Public Property TxtRotation As Double = 0
        Public Property TxtHAlignment As swTextJustification_e
        Public Property TxtVAlignment As swTextAlignmentVertical_e
        Public Property txtFontBold As Boolean
        Public Property txtFontItalic As Boolean
        Public Property txtFontUnderLine As Boolean
        Public Property txtFontStrikeThru As Boolean

        Public Sub New(ByVal app As Object, ByVal doc As Object, ByVal targetDoc As Object, Optional ByVal unit As swLengthUnit_e = swLengthUnit_e.swMM)
            ' A targetDoc that is a ModelDoc2 takes precedence over doc, so engravings go into the
            ' target document when one is given.
            swApp = app : swModel = If(TryCast(targetDoc, ModelDoc2), TryCast(doc, ModelDoc2)) : mUnit = unit
        End Sub

        ''' <summary>
        ''' Writes v into parameter n for all configurations; a parameter name the attribute lacks
        ''' is skipped without error.
        ''' </summary>
        Private Shared Sub SetText(ByVal a As Attribute, ByVal n As String, ByVal v As String)
            Dim p As Parameter = a.GetParameter(n)
            If p IsNot Nothing Then p.SetStringValue2(v, swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub

        Public Function CreateStampingText(ByVal point As MathPoint, ByVal face As Face2, ByVal text As Object, ByVal cavity As Object,
                                           Optional ByVal rotation As Double = 0, Optional ByVal a As Boolean = False, Optional ByVal b As Object = Nothing,
                                           Optional ByVal c As Boolean = False, Optional ByVal d As Object = Nothing, Optional ByVal depthOfCut As Double = 0.00001) As Feature
            ' Returns Nothing before touching the model when the point or face is missing or the
            ' text converts to an empty string.
            If point Is Nothing OrElse face Is Nothing OrElse Convert.ToString(text) = "" Then Return Nothing
            swModel.ClearSelection2(True)
            ' Only the face is selected when InsertSketch2 runs, so the sketch is opened on that
            ' face.
            CType(face, Entity).Select4(False, Nothing)
            swModel.InsertSketch2(True)
            Dim sk As Sketch = swModel.GetActiveSketch2
            ' No active sketch after the toggle means the face could not take a sketch, so no
            ' feature is made.
            If sk Is Nothing Then Return Nothing
            ' CreatePoint2 expects coordinates of the active sketch, so the model-space point is
            ' first carried through the sketch's model-to-sketch transform.
            Dim q As Object = point.MultiplyTransform(sk.ModelToSketchTransform).ArrayData
            swModel.CreatePoint2(q(0), q(1), q(2))
            ' The second toggle closes the sketch, so it exists as a feature before it is renamed.
            swModel.InsertSketch2(True)
            ' A SolidWorks sketch object also exposes the Feature interface, which the cast
            ' through Object reaches.
            Dim feat As Feature = CType(CObj(sk), Feature)
            feat.Name = "Emboss-" & Convert.ToString(text)
            ' Every parameter is defined as a string; numeric values are written as
            ' invariant-culture text, e.g. a size of 0.003 is stored as "0.003" whatever the
            ' locale.
            Dim names As String() = {"VESTEMPOSSVALUEPARAM_1", "REFFEATUREID", "DepthOfCut", "Font", "Size", "Rotation", "Color", "Style"}
            Dim def As AttributeDef = swApp.DefineAttribute("VESTEMBOSSTEXT")
            For Each n As String In names
                def.AddParameter(n, swParamType_e.swParamTypeString, 0, 0)
            Next
            def.Register()
            ' The attribute hangs on the sketch feature and is named "Att" plus the feature name,
            ' e.g. "AttEmboss-A1" for text "A1".
            Dim att As Attribute = def.CreateInstance5(swModel, feat, "Att" & feat.Name, 0, swInConfigurationOpts_e.swAllConfiguration)
            If att IsNot Nothing Then
                Dim cd As New CavityData(swApp, cavity, swModel, mUnit)
                Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                SetText(att, "VESTEMPOSSVALUEPARAM_1", Convert.ToString(text))
                ' The cavity ID is stored only when CavityData can prepare the cavity for reading;
                ' otherwise the reference is left empty.
                SetText(att, "REFFEATUREID", If(cd.PrepareCavityForRead, cd.CavityID, ""))
                SetText(att, "DepthOfCut", depthOfCut.ToString(inv))
                SetText(att, "Font", StampingTextFontName)
                SetText(att, "Size", StampingTextSize.ToString(inv))
                ' A nonzero rotation argument overrides TxtRotation; a rotation of 0 falls back to
                ' the property.
                SetText(att, "Rotation", If(rotation <> 0, rotation, TxtRotation).ToString(inv))
                SetText(att, "Color", CStr(StampingTextColor))
                ' Style letters are joined in the fixed order B, I, U, S, e.g. bold plus underline
                ' gives "BU".
                SetText(att, "Style", If(txtFontBold, "B", "") & If(txtFontItalic, "I", "") & If(txtFontUnderLine, "U", "") & If(txtFontStrikeThru, "S", ""))
            End If
            ' The count is raised even when no attribute instance could be created on the sketch.
            CountEngraving()
            swModel.ClearSelection2(True)
            Return feat
        End Function

        Private Sub CountEngraving()
            Dim att As Attribute = Nothing
            ' The counter lives in a single part-level attribute found by name; it is created on
            ' first use.
            Dim f As Feature = TryCast(swModel.FeatureByName("VESTEMBOSSATTRIBUTECOUNTNUMBER"), Feature)
            If f IsNot Nothing Then att = TryCast(f.GetSpecificFeature2, Attribute)
            If att Is Nothing Then
                Dim def As AttributeDef = swApp.DefineAttribute("VESTEMBOSSATTRIBUTECOUNTNUMBER")
                def.AddParameter("VESTEMPOSSVALUEPARAM_1", swParamType_e.swParamTypeString, 0, 0)
                def.Register()
                att = def.CreateInstance5(swModel, swModel, "VESTEMBOSSATTRIBUTECOUNTNUMBER", 0, swInConfigurationOpts_e.swAllConfiguration)
            End If
            If att Is Nothing Then Exit Sub
            Dim p As Parameter = att.GetParameter("VESTEMPOSSVALUEPARAM_1")
            ' Val reads the stored count as a number and one more is written back, e.g. "4"
            ' becomes "5".
            If p IsNot Nothing Then p.SetStringValue2(CStr(Val(p.GetStringValue) + 1), swInConfigurationOpts_e.swAllConfiguration, "")
        End Sub

    End Class

End Namespace
