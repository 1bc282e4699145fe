Imports System.Reflection
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace VESTReadCavityData975.Extensions.classes

    ''' <summary>
    ''' Small helpers shared by the model-side classes: copying cavity data between the maker's
    ''' data objects by member name, reading attributes hung on features, walking the feature tree
    ''' and the block's faces.
    ''' </summary>
    Friend Module ModelHelpers

        Friend Const ATT_ADVHOLE As String = "MDToolsS / WCCavityAttributes5_1"
        Friend Const ATT_REVOLVE As String = "MDToolsS/WCCavityAttributes3_1"
        ''' <summary>
        ''' BlockParam finds the block attribute feature by this exact name through FeatureByName,
        ''' and every part-level setting read in LayoutVariables goes through that lookup, so a
        ''' change to this spelling makes every setting read as "" and fall back to its default.
        ''' </summary>
        Friend Const ATT_BLOCK As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET"

        ''' <summary>Copies every readable property of src to the same-named writable property of
        ''' dst, then the indexed circle/port/machining/added-operation values.</summary>
        Friend Sub CopyCommon(ByVal src As Object, ByVal dst As Object)
            ' A Nothing source or destination makes the copy a no-op, so callers need no null
            ' checks of their own.
            If src Is Nothing OrElse dst Is Nothing Then Exit Sub
            ' The destination lookup ignores case, so a source property "Dia" also fills a
            ' destination property "DIA". The source properties are listed without IgnoreCase.
            Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            For Each p As PropertyInfo In src.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                ' Indexed properties are skipped here. Indexed values move through the Get/Set
                ' method pairs handled by CopyIndexed below.
                If Not p.CanRead OrElse p.GetIndexParameters().Length > 0 Then Continue For
                Dim q As PropertyInfo = Nothing
                ' With IgnoreCase, two destination properties that differ only in case raise
                ' AmbiguousMatchException. q then stays Nothing and the property is skipped.
                Try
                    q = dst.GetType().GetProperty(p.Name, flags)
                Catch ex As AmbiguousMatchException
                End Try
                If q Is Nothing OrElse Not q.CanWrite OrElse q.GetIndexParameters().Length > 0 Then Continue For
                Try
                    Dim v As Object = p.GetValue(src, Nothing)
                    ' A value whose type does not fit is converted with CTypeDynamic, for example
                    ' a String "12.5" into a Double property. If the read, the conversion or the
                    ' write fails, only that property keeps its old value.
                    If v IsNot Nothing AndAlso Not q.PropertyType.IsAssignableFrom(v.GetType()) Then
                        v = CTypeDynamic(v, q.PropertyType)
                    End If
                    q.SetValue(dst, v, Nothing)
                Catch ex As Exception
                End Try
            Next
            ' Circle values use indexes 0 to 12. Port and machine values start at 1. The empty
            ' group yields the plain names GetAddedOperation and SetAddedOperation.
            CopyIndexed(src, dst, "Circle", {"Dia", "Depth", "Angle"}, 0, 12)
            CopyIndexed(src, dst, "Port", {"Diameter", "Depth", "NetName", "Type", "Flow", "ConnectingCavity", "Rank"}, 1, 6)
            CopyIndexed(src, dst, "Machine", {"Operation", "Tool", "Dia", "Depth"}, 1, 7)
            CopyIndexed(src, dst, "", {"AddedOperation"}, 1, 12)
        End Sub

        ''' <summary>
        ''' The method names are built as "Get"/"Set" + group + name. For example, group "Port" with
        ''' name "Flow" calls GetPortFlow(i) on src and SetPortFlow(i, v) on dst.
        ''' </summary>
        Private Sub CopyIndexed(ByVal src As Object, ByVal dst As Object, ByVal group As String, ByVal names As String(), ByVal first As Integer, ByVal last As Integer)
            For Each n As String In names
                Dim getter As String = "Get" & group & n
                Dim setter As String = "Set" & group & n
                ' A name missing on either side is skipped as a whole, so objects that share only
                ' some indexed members still copy those.
                If Not HasMethod(src, getter) OrElse Not HasMethod(dst, setter) Then Continue For
                For i As Integer = first To last
                    Try
                        ' The index is passed as Short. A call that throws for one index, such as
                        ' one outside the object's range, skips only that value.
                        Dim v As Object = CallByName(src, getter, CallType.Method, CShort(i))
                        CallByName(dst, setter, CallType.Method, CShort(i), v)
                    Catch ex As Exception
                    End Try
                Next
            Next
        End Sub

        ''' <summary>
        ''' The match ignores case and parameter lists. Any public instance method with that name
        ''' counts, whatever its overloads.
        ''' </summary>
        Friend Function HasMethod(ByVal o As Object, ByVal name As String) As Boolean
            If o Is Nothing Then Return False
            For Each m As MethodInfo In o.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                If String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Sets a property or calls a one-argument setter by name; ignores names the
        ''' object lacks.</summary>
        Friend Sub LetMember(ByVal o As Object, ByVal name As String, ByVal value As Object)
            Try
                ' CallType.Let assigns through late binding. Any failure, including a member the
                ' object lacks, is swallowed.
                CallByName(o, name, CallType.Let, value)
            Catch ex As Exception
            End Try
        End Sub

        Friend Function Str(ByVal v As Object) As String
            ' Nothing and DBNull both become "", so callers compare with "" instead of testing for
            ' null.
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return CStr(v)
        End Function

        Friend Function ToDbl(ByVal v As Object) As Double
            ' Blank text gives 0. The parse order is invariant culture first, so "1.5" always
            ' reads as 1.5, then the current culture, and last EvaluateCircleDia for text that is
            ' not a plain number.
            Dim s As String = Str(v).Trim()
            If s = "" Then Return 0
            Dim d As Double
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            If Double.TryParse(s, d) Then Return d
            Return New Utility().EvaluateCircleDia(s)
        End Function

        ''' <summary>All Attribute sub-features of a feature, then an attribute feature named
        ''' "Att" + feature name, as the insert code names them.</summary>
        Friend Function AttributesOf(ByVal feat As Feature, ByVal doc As ModelDoc2) As List(Of Attribute)
            Dim res As New List(Of Attribute)
            If feat Is Nothing Then Return res
            Try
                ' Only the feature's direct sub-features are walked. Both type-name calls are
                ' checked, and the Contains test keeps an attribute from being added twice.
                Dim s As Feature = feat.GetFirstSubFeature
                Do While s IsNot Nothing
                    If String.Equals(Str(s.GetTypeName2), "Attribute", StringComparison.OrdinalIgnoreCase) OrElse
                       String.Equals(Str(s.GetTypeName), "Attribute", StringComparison.OrdinalIgnoreCase) Then
                        Dim a As Attribute = TryCast(s.GetSpecificFeature2, Attribute)
                        If a IsNot Nothing AndAlso Not res.Contains(a) Then res.Add(a)
                    End If
                    s = s.GetNextSubFeature
                Loop
            Catch ex As Exception
            End Try
            ' The named fallback runs only when the sub-feature walk found nothing. For example, a
            ' feature "CV1" leads to a lookup of "AttCV1".
            If res.Count = 0 AndAlso doc IsNot Nothing Then
                Try
                    Dim af As Feature = doc.FeatureByName("Att" & feat.Name)
                    If af IsNot Nothing Then
                        Dim a As Attribute = TryCast(af.GetSpecificFeature2, Attribute)
                        If a IsNot Nothing Then res.Add(a)
                    End If
                Catch ex As Exception
                End Try
            End If
            Return res
        End Function

        ''' <summary>
        ''' A missing attribute or parameter returns Nothing rather than "". This lets
        ''' GetEmbossTextCollection tell an absent parameter from an empty value.
        ''' </summary>
        Friend Function ParamText(ByVal att As Attribute, ByVal name As String) As String
            If att Is Nothing Then Return Nothing
            Try
                Dim p As Parameter = att.GetParameter(name)
                If p Is Nothing Then Return Nothing
                Return Str(p.GetStringValue)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Function SetParamText(ByVal att As Attribute, ByVal name As String, ByVal value As String) As Boolean
            If att Is Nothing Then Return False
            Try
                Dim p As Parameter = att.GetParameter(name)
                If p Is Nothing Then Return False
                ' The value is written for all configurations, and the API's success flag is
                ' returned.
                Return p.SetStringValue2(value, swInConfigurationOpts_e.swAllConfiguration, "")
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Block (document-level) attribute parameter, "" when absent.</summary>
        Friend Function BlockParam(ByVal doc As ModelDoc2, ByVal name As String) As String
            ' Every failure path returns "", so "" means absent or unreadable. LayoutVariables
            ' then falls back to its shared defaults.
            If doc Is Nothing Then Return ""
            Try
                Dim f As Feature = doc.FeatureByName(ATT_BLOCK)
                If f Is Nothing Then Return ""
                Return Str(ParamText(TryCast(f.GetSpecificFeature2, Attribute), name))
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>Top-level features of a part, in tree order.</summary>
        Friend Function AllFeatures(ByVal doc As ModelDoc2) As List(Of Feature)
            Dim res As New List(Of Feature)
            If doc Is Nothing Then Return res
            Try
                ' Only top-level features are listed, not their sub-features. If an exception
                ' occurs partway, the features gathered so far are returned.
                Dim f As Feature = doc.FirstFeature
                Do While f IsNot Nothing
                    res.Add(f)
                    f = f.GetNextFeature
                Loop
            Catch ex As Exception
            End Try
            Return res
        End Function

        ''' <summary>The planar faces of the part's solid bodies.</summary>
        Friend Function BlockFaces(ByVal doc As ModelDoc2) As List(Of Face2)
            ' Every face of every solid body is collected here, and FaceAt tests each one for a
            ' plane. A Nothing doc throws inside the Try and yields an empty list.
            Dim res As New List(Of Face2)
            Try
                Dim bodies As Object = doc.GetBodies2(swBodyType_e.swSolidBody, True)
                If bodies Is Nothing Then Return res
                For Each b As Body2 In bodies
                    Dim f As Face2 = b.GetFirstFace
                    Do While f IsNot Nothing
                        res.Add(f)
                        f = f.GetNextFace
                    Loop
                Next
            Catch ex As Exception
            End Try
            Return res
        End Function

        Friend Function Vec(ByVal o As Object) As Double()
            Dim a As Object = o
            ' The input may be a MathVector, a MathPoint or a plain array. Only its first three
            ' components are read.
            If TypeOf o Is MathVector Then a = CType(o, MathVector).ArrayData
            If TypeOf o Is MathPoint Then a = CType(o, MathPoint).ArrayData
            Return New Double() {CDbl(a(0)), CDbl(a(1)), CDbl(a(2))}
        End Function

        Friend Function Dot(ByVal a As Double(), ByVal b As Double()) As Double
            Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
        End Function

        ''' <summary>Face letter from an outward normal: A=+Y, B=+Z, C=-Y, D=-X, E=+X, F=-Z.</summary>
        Friend Function FaceLetter(ByVal n As Double()) As String
            ' The largest absolute component decides the letter, and ties prefer X over Y over Z.
            ' For example, (0.7, 0.7, 0) gives "E", and (0, -0.6, 0.6) gives "C".
            Dim ax As Double = Math.Abs(n(0)), ay As Double = Math.Abs(n(1)), az As Double = Math.Abs(n(2))
            If ax >= ay AndAlso ax >= az Then Return If(n(0) > 0, "E", "D")
            If ay >= az Then Return If(n(1) > 0, "A", "C")
            Return If(n(2) > 0, "B", "F")
        End Function

        ''' <summary>
        ''' This inverts FaceLetter for the six axis normals. An unknown letter returns Nothing.
        ''' </summary>
        Friend Function LetterNormal(ByVal letter As String) As Double()
            Select Case UCase(Trim(letter))
                Case "A" : Return {0, 1, 0}
                Case "B" : Return {0, 0, 1}
                Case "C" : Return {0, -1, 0}
                Case "D" : Return {-1, 0, 0}
                Case "E" : Return {1, 0, 0}
                Case "F" : Return {0, 0, -1}
            End Select
            Return Nothing
        End Function

        ''' <summary>The planar block face with the given outward normal whose plane holds pt
        ''' (pt may be Nothing: the first face with that normal); for an inclined normal, the planar
        ''' face facing that way whose plane holds pt.</summary>
        Friend Function FaceAt(ByVal doc As ModelDoc2, ByVal normal As Double(), ByVal pt As Double(), Optional ByVal minDot As Double = 0.999) As Face2
            Dim best As Face2 = Nothing, bestD As Double = Double.MaxValue
            For Each f As Face2 In BlockFaces(doc)
                Try
                    ' Non-planar faces are skipped. A face whose queries throw is skipped through
                    ' the Catch.
                    If Not CType(f.GetSurface, Surface).IsPlane Then Continue For
                    Dim n As Double() = Vec(f.Normal)
                    ' The default minDot of 0.999 accepts normals within about 2.6 degrees of the
                    ' requested one.
                    If Dot(n, normal) < minDot Then Continue For
                    If pt Is Nothing Then Return f
                    ' d is the distance of pt from the face's plane, measured along the face
                    ' normal. For example, pt at y = 0.05 against a +Y face lying at y = 0.05
                    ' gives d = 0. The face with the smallest d wins.
                    Dim c As Object = f.GetClosestPointOn(pt(0), pt(1), pt(2))
                    Dim d As Double = Math.Abs((pt(0) - c(0)) * n(0) + (pt(1) - c(1)) * n(1) + (pt(2) - c(2)) * n(2))
                    If d < bestD Then bestD = d : best = f
                Catch ex As Exception
                End Try
            Next
            ' When the strict pass finds nothing, one retry accepts any planar face tilted less
            ' than 90 degrees toward the normal. The retry's minDot is below 0.5, so it cannot
            ' recurse again.
            If best Is Nothing AndAlso pt IsNot Nothing AndAlso minDot > 0.5 Then Return FaceAt(doc, normal, pt, 0.000001)
            Return best
        End Function

    End Module

End Namespace
