' Draw builds the picture from Steps, which turns the cavity's circles into (radius, top, bottom)
' rows; Scale fits those rows into the control, and Pt maps a radius and depth to canvas points.
' Draw and DrawWithUndercuts clear the canvas first, but the Dimension methods only add labels, so
' they must be called after a draw. Each method recomputes Steps and Scale from the cavity and the
' control's ActualWidth and ActualHeight, so a draw before layout falls back to a 300 by 300 area.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Namespace CavityXSectionControl975

    ''' <summary>
    ''' WPF control that draws the half cross-section of a cavity from its steps: circle 0 from
    ''' the face to its depth, circles 1..12 below it (depths counted from the bottom of circle
    ''' 0), as a profile from the axis (left edge) to the radius; ports, the plug head and the
    ''' undercuts are marked, and dimensions are added on request. Units are the cavity's own.
    ''' </summary>
    Public Class CavityXSectionControl
        Inherits Canvas

        ''' <summary>
        ''' Read late bound: the object must expose GetCircleDia, GetCircleDepth, GetPortDepth,
        ''' GetPortDiameter, PlugHeadHeight and LSDepth.
        ''' </summary>
        Public Property CavityToDraw As Object
        Public Property Nets As Object
        Public Property ShowLSLabel As Boolean
        Public Property ShowDimensionFromLS As Boolean
        Public Property ShowPlugProfile As Boolean
        ''' <summary>Unit of the cavity's values, "MM" or "INCH"; labels carry it.</summary>
        Public Property Unit As String = "MM"

        Public Sub New()
        End Sub

        ''' <summary>A control of the host's size (device-independent units) showing cavity.</summary>
        Public Sub New(ByVal width As Double, ByVal height As Double, ByVal cavity As Object, ByVal unit As String)
            ' A size of zero or less leaves that dimension unset, so it keeps WPF's automatic
            ' sizing.
            If width > 0 Then Me.Width = width
            If height > 0 Then Me.Height = height
            CavityToDraw = cavity
            If Not String.IsNullOrEmpty(unit) Then Me.Unit = unit
        End Sub

        Public WriteOnly Property WorkingAreaColor As Integer
            Set(ByVal value As Integer)
                ' The integer is read with red in the low byte and blue in the third: &HFF gives
                ' pure red, &HFF0000 pure blue; alpha is always opaque.
                Background = New SolidColorBrush(Color.FromRgb(CByte(value And &HFF), CByte((value >> 8) And &HFF), CByte((value >> 16) And &HFF)))
            End Set
        End Property

        ''' <summary>
        ''' Every number the control reads goes through this one conversion, so all values are
        ''' converted the same way.
        ''' </summary>
        Private Shared Function Num(ByVal v As Object) As Double
            Return New VESTReadCavityData975.Extensions.classes.Utility().EvaluateCircleDia(v)
        End Function

        ''' <summary>(radius, top depth, bottom depth) of each step.</summary>
        Private Function Steps() As List(Of Double())
            Dim res As New List(Of Double())
            If CavityToDraw Is Nothing Then Return res
            ' Depths of circles 1..12 are added to d0 alone, not to each other: with d0 = 10,
            ' circle 1 at depth 5 ends at 15 and circle 2 at depth 8 ends at 18.
            Dim d0 As Double = Num(CavityToDraw.GetCircleDepth(0)), top As Double = 0
            For i As Short = 0 To 12
                Dim dia As Double = Num(CavityToDraw.GetCircleDia(i))
                ' A circle with no diameter is skipped and takes no row.
                If dia <= 0 Then Continue For
                Dim bottom As Double = If(i = 0, d0, d0 + Num(CavityToDraw.GetCircleDepth(i)))
                ' A step is kept only if it ends below the previous one, and the next step starts
                ' where it ends; a circle 0 of depth 0 is dropped.
                If bottom > top Then res.Add({dia / 2, top, bottom}) : top = bottom
            Next
            Return res
        End Function

        Private Function Scale() As Double
            Dim st As List(Of Double()) = Steps()
            If st.Count = 0 Then Return 1
            ' With the 300 fallback, radius 5 and depth 20 give min(260/5, 260/20) = 13 pixels per
            ' unit; the 40 leaves a 20-pixel margin on each side, and the tiny floor avoids
            ' dividing by zero.
            Dim depth As Double = st(st.Count - 1)(2), r As Double = st.Max(Function(s) s(0))
            Dim w As Double = If(ActualWidth > 0, ActualWidth, 300), h As Double = If(ActualHeight > 0, ActualHeight, 300)
            Return Math.Min((w - 40) / Math.Max(r, 0.000001), (h - 40) / Math.Max(depth, 0.000001))
        End Function

        Private Function Pt(ByVal r As Double, ByVal depth As Double, ByVal k As Double) As Point
            ' The axis is at x = 20 and the face at y = 20; depth grows downward.
            Return New Point(20 + r * k, 20 + depth * k)
        End Function

        Public Sub EraseDrawing()
            Children.Clear()
        End Sub

        ''' <summary>Draws the profile: the face line, each step's wall and floor, the axis.</summary>
        Public Sub Draw()
            EraseDrawing()
            Dim st As List(Of Double()) = Steps()
            If st.Count = 0 Then Exit Sub
            Dim k As Double = Scale()
            Dim line As New Polyline With {.Stroke = Brushes.Black, .StrokeThickness = 1.5}
            ' The face line starts at 1.5 times the first radius so the part face shows beside the
            ' bore.
            line.Points.Add(Pt(st(0)(0) * 1.5, 0, k))
            For Each s As Double() In st
                line.Points.Add(Pt(s(0), s(1), k))
                line.Points.Add(Pt(s(0), s(2), k))
            Next
            ' The profile closes back to the axis at the bottom of the last step.
            line.Points.Add(Pt(0, st(st.Count - 1)(2), k))
            Children.Add(line)
            ' The dashed axis runs from 10 pixels above the face to 10 pixels below the bottom.
            Children.Add(New Line With {.X1 = 20, .Y1 = 10, .X2 = 20, .Y2 = 30 + st(st.Count - 1)(2) * k, .Stroke = Brushes.Gray, .StrokeDashArray = New DoubleCollection({4, 2})})
            For p As Short = 1 To 6
                Dim pd As Double = Num(CavityToDraw.GetPortDepth(p)), pr As Double = Num(CavityToDraw.GetPortDiameter(p)) / 2
                If pr <= 0 Then Continue For
                Dim rr As Double = st.Max(Function(s) s(0))
                ' Each port is a 10-pixel band at the largest radius, as tall as its diameter and
                ' centred on its depth.
                Children.Add(New Rectangle With {.Width = 10, .Height = 2 * pr * k, .Fill = Brushes.SteelBlue})
                SetLeft(Children(Children.Count - 1), Pt(rr, 0, k).X)
                SetTop(Children(Children.Count - 1), Pt(0, pd - pr, k).Y)
            Next
            If ShowPlugProfile Then
                Dim hh As Double = Num(CavityToDraw.PlugHeadHeight)
                ' The plug head line sits above the face, at 20 − height × k.
                If hh > 0 Then Children.Add(New Line With {.X1 = 20, .Y1 = 20 - hh * k, .X2 = Pt(st(0)(0), 0, k).X, .Y2 = 20 - hh * k, .Stroke = Brushes.DarkGreen})
            End If
        End Sub

        ''' <summary>The profile plus each undercut (CUnderCut: Diameter, Depth, Height) as a
        ''' rectangle.</summary>
        Public Sub DrawWithUndercuts(ByVal withUndercuts As Boolean, Optional ByVal unused As Object = Nothing, Optional ByVal undercuts As Microsoft.VisualBasic.Collection = Nothing)
            Draw()
            If Not withUndercuts OrElse undercuts Is Nothing Then Exit Sub
            Dim k As Double = Scale()
            For Each uc As Object In undercuts
                Dim r As Double = Num(uc.Diameter) / 2, d As Double = Num(uc.Depth), h As Double = Num(uc.Height)
                Dim rc As New Rectangle With {.Width = r * k, .Height = h * k, .Stroke = Brushes.DarkRed}
                Children.Add(rc)
                ' The undercut spans from the axis to its radius, with its bottom at Depth and its
                ' top at Depth − Height.
                SetLeft(rc, 20) : SetTop(rc, Pt(0, d - h, k).Y)
            Next
        End Sub

        Private Sub Label(ByVal text As String, ByVal p As Point)
            ' The suffix is " in" only when Unit starts with INCH, in any case; any other unit is
            ' labelled " mm".
            Dim t As New TextBlock With {.Text = text & If(UCase(Unit).StartsWith("INCH"), " in", " mm"), .FontSize = 10}
            Children.Add(t)
            SetLeft(t, p.X + 4) : SetTop(t, p.Y - 6)
        End Sub

        Public Sub DimensionStep(ByVal index As Short, ByVal show As Boolean)
            If Not show OrElse CavityToDraw Is Nothing Then Exit Sub
            Dim st As List(Of Double()) = Steps()
            ' index counts kept steps, not circle numbers: if circle 2 has no diameter, index 2 is
            ' circle 3.
            If index < 0 OrElse index >= st.Count Then Exit Sub
            Dim k As Double = Scale()
            ' The label gives the diameter and the step's bottom depth from the face, placed on
            ' the wall halfway down the step.
            Label("Ø" & (2 * st(index)(0)).ToString("0.###") & " x " & st(index)(2).ToString("0.###"), Pt(st(index)(0), (st(index)(1) + st(index)(2)) / 2, k))
        End Sub

        Public Sub DimensionPort(ByVal index As Integer, ByVal show As Boolean)
            If Not show OrElse CavityToDraw Is Nothing Then Exit Sub
            Dim st As List(Of Double()) = Steps()
            If st.Count = 0 Then Exit Sub
            Dim d As Double = Num(CavityToDraw.GetPortDepth(CShort(index))), dia As Double = Num(CavityToDraw.GetPortDiameter(CShort(index)))
            Label("P" & index & " Ø" & dia.ToString("0.###") & " @ " & d.ToString("0.###"), Pt(st.Max(Function(s) s(0)) + 0.0000001, d, Scale()))
        End Sub

        Public Sub DimensionPlugHeight(ByVal show As Boolean)
            If Not show OrElse CavityToDraw Is Nothing Then Exit Sub
            Label("H " & Num(CavityToDraw.PlugHeadHeight).ToString("0.###"), Pt(0, 0, Scale()))
        End Sub

        Public Sub DimensionLSDepth(ByVal show As Boolean)
            If Not show OrElse CavityToDraw Is Nothing Then Exit Sub
            Label("LS " & Num(CavityToDraw.LSDepth).ToString("0.###"), Pt(0, Num(CavityToDraw.LSDepth), Scale()))
        End Sub

    End Class

End Namespace
