' Shared helpers for SolidWorks dialogs and geometry: placing Windows Forms dialogs relative to
' the SolidWorks frame and active view, filtering key presses so boxes take only numeric input,
' ordering labels that mix text and numbers, and naming a face by the direction of its normal. The
' positioning routines read the active view's visible box, using its elements 0 and 1 as
' horizontal and vertical positions, and fall back to a fixed corner when no application object is
' given. The key filters take a KeyPress event's arguments and cancel a key by setting it to
' Chr(0) and marking the event handled. IsGreaterInPosition depends on SplitToTextAndNumberPart to
' break each label into a text part and a number part. DecideActualFaceSide tries an exact axis
' match first and falls back to DecideFaceSide's looser test.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTCavityBrowser975
Imports VESTReadCavityData975
Imports VESTDatabaseUtility975
Imports System.Runtime.InteropServices
Imports CavityXSectionControl975

Partial Public Module CommonFunctions

    ''' <summary>
    ''' Moves the form in place; both objects are needed for the view-based placement, otherwise the
    ''' form goes to (0, 30), or is left untouched if it is Nothing. The horizontal fallback is the
    ''' left edge of the SolidWorks frame window rectangle.
    ''' </summary>
    Public Sub SetDialogPosition(ByRef FormObj As System.Windows.Forms.Form, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        If FormObj IsNot Nothing And SWAppObj IsNot Nothing Then
            Dim VisibleBox As Object, rect As RECT
            VisibleBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            GetWindowRect(SWAppObj.Frame.GetHWnd, rect)
            If positionTopOnly Then
                FormObj.Left = rect.Left
                FormObj.Top = VisibleBox(1)
            ElseIf positionFromTop Then
                ' Puts the form 30 pixels below the frame's top edge, aligned with its left edge.
                FormObj.Top = rect.Top + 30
                FormObj.Left = rect.Left
            Else
                ' The form sits 10 pixels left of the visible box's left edge, but only when that
                ' gives a value of at least 0; for example an edge at 5 would give -5, so the
                ' frame's left edge is used instead.
                If VisibleBox(0) > 0 Then
                    If VisibleBox(0) > 9 Then
                        FormObj.Left = VisibleBox(0) - 10
                    Else
                        FormObj.Left = rect.Left
                    End If
                Else
                    FormObj.Left = rect.Left
                End If
                FormObj.Top = VisibleBox(1)
            End If
        Else
            If FormObj IsNot Nothing Then
                FormObj.Left = 0
                FormObj.Top = 30
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the same kind of position through xPos and yPos instead of moving a form, and takes
    ''' the frame's left and top from FrameLeft and FrameTop rather than a window rectangle. The
    ''' frame's own edges are used only when FrameState is 0; for any other state 0 stands in for
    ''' them.
    ''' </summary>
    Public Sub GetDialogPosition(ByRef xPos As Integer, ByRef yPos As Integer, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        If SWAppObj IsNot Nothing Then
            Dim VisibleBox As Object
            VisibleBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            If positionTopOnly Then
                If SWAppObj.FrameState = 0 Then
                    xPos = SWAppObj.FrameLeft
                Else
                    xPos = 0
                End If
                yPos = VisibleBox(1)
            ElseIf positionFromTop Then
                If SWAppObj.FrameState = 0 Then
                    xPos = SWAppObj.FrameLeft
                    yPos = SWAppObj.FrameTop + 30
                Else
                    xPos = 0
                    yPos = 30
                End If
            Else
                If VisibleBox(0) > 0 Then
                    If SWAppObj.FrameState = 0 Then
                        ' Keeps the dialog from starting left of the frame; for example a box edge
                        ' at 15 with FrameLeft 20 gives 5, which is below 20, so xPos becomes 20.
                        If VisibleBox(0) - 10 < SWAppObj.FrameLeft Then
                            xPos = SWAppObj.FrameLeft
                        Else
                            xPos = VisibleBox(0) - 10
                        End If
                    Else
                        ' Here the 10-pixel offset is applied only when the result stays at 0 or
                        ' above; an edge of 9 or less gives xPos 0.
                        If VisibleBox(0) > 9 Then
                            xPos = VisibleBox(0) - 10
                        Else
                            xPos = 0
                        End If
                    End If
                Else
                    xPos = 0
                End If
                yPos = VisibleBox(1)
            End If
        Else
            ' Without an application object the result matches the form fallback in
            ' SetDialogPosition: (0, 30).
            xPos = 0
            yPos = 30
        End If
    End Sub
    
#Region "Dialog Controls Control "

    ''' <summary>
    ''' A backspace (8) always passes. A minus (45) passes only when AllowNegative is set and the
    ''' caret is at position 0, so "-12" can be typed from the start but a minus cannot be inserted
    ''' later.
    ''' </summary>
    Public Sub ProcessTextBoxForNumericValue(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        Dim keyAsciiVal As Int16
        keyAsciiVal = Asc(e.KeyChar)
        If keyAsciiVal <> 8 Then
            If keyAsciiVal = 45 And AllowNegative Then 'Minus key
                If oTxtBox.SelectionStart <> 0 Then
                    keyAsciiVal = 0
                End If
            Else
                ' The key is tested as if appended to the end of the text, whatever the caret
                ' position. A trailing "1" is added so a partial entry such as "." or "2." still
                ' counts as numeric. An "e" of either case and a minus are refused separately because "1e"
                ' plus "1" reads as a number.
                If Not IsNumeric(oTxtBox.Text + Chr(keyAsciiVal) + "1") Or keyAsciiVal = 101 Or keyAsciiVal = 69 Or keyAsciiVal = 45 Then
                    keyAsciiVal = 0
                End If
            End If
        End If
        ' A rejected key becomes Chr(0) and is marked handled so the TextBox does not insert it.
        e.KeyChar = Chr(keyAsciiVal)
        If keyAsciiVal = 0 Then
            e.Handled = True
        End If
        oTxtBox.GetFirstCharIndexOfCurrentLine()
    End Sub
    ''' <summary>
    ''' Works like ProcessTextBoxForNumericValue except that a period (46) is never rejected by the
    ''' numeric test; for example with "2.5" in the box, "2.5.1" is not numeric, yet a second period
    ''' still gets through.
    ''' </summary>
    Public Sub ProcessTextBoxForNumericValueNew(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, nDecimal As Integer, Optional ByVal AllowNegative As Boolean = False)
        Dim keyAsciiVal As Int16
        keyAsciiVal = Asc(e.KeyChar)
        If keyAsciiVal <> 8 Then
            If keyAsciiVal = 45 And AllowNegative Then 'Minus key
                If oTxtBox.SelectionStart <> 0 Then
                    keyAsciiVal = 0
                End If
            Else
                If (Not IsNumeric(oTxtBox.Text + Chr(keyAsciiVal) + "1") Or keyAsciiVal = 101 Or keyAsciiVal = 69 Or keyAsciiVal = 45) And keyAsciiVal <> 46 Then
                    keyAsciiVal = 0
                Else

                End If
            End If
        End If
        e.KeyChar = Chr(keyAsciiVal)
        If keyAsciiVal = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filtering as ProcessTextBoxForNumericValue, applied to a ComboBox's editable text and
    ''' caret position.
    ''' </summary>
    Public Sub ProcessComboBoxForNumericValue(ByRef ComboBox As System.Windows.Forms.ComboBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        Dim keyAsciiVal As Int16
        keyAsciiVal = Asc(e.KeyChar)
        If keyAsciiVal <> 8 Then
            If keyAsciiVal = 45 And AllowNegative Then 'Minus key
                If ComboBox.SelectionStart <> 0 Then
                    keyAsciiVal = 0
                End If
            Else
                If Not IsNumeric(ComboBox.Text + Chr(keyAsciiVal) + "1") Or keyAsciiVal = 101 Or keyAsciiVal = 69 Or keyAsciiVal = 45 Then
                    keyAsciiVal = 0
                End If
            End If
        End If
        e.KeyChar = Chr(keyAsciiVal)
        If keyAsciiVal = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Allows backspace and any character Char.IsNumber accepts; a minus, period or exponent letter
    ''' is always refused.
    ''' </summary>
    Public Sub ProcessTextBoxForIntegerValue(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAsciiVal As Int16
        keyAsciiVal = Asc(e.KeyChar)
        If keyAsciiVal <> 8 Then
            If Not Char.IsNumber(e.KeyChar) Then
                keyAsciiVal = 0
            End If
        End If
        e.KeyChar = Chr(keyAsciiVal)
        If keyAsciiVal = 0 Then
            e.Handled = True
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Returns True when the first label should sort after the second. When both start with
    ''' numbers, those numbers are compared first: "10A" splits to 10 and "A", "9B" to 9 and "B", so
    ''' 10 &gt; 9 gives True. When the numbers are equal, the longer number text wins ("01A" is
    ''' after "1A"), and if that ties too the uppercase text parts decide.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        IsGreaterInPosition = False
        Dim FirstPartOfSource, SecondPartOfSource As String
        Dim FirstPartOfSubject, SecondPartOfSubject As String
        FirstPartOfSource = String.Empty
        SecondPartOfSource = String.Empty
        FirstPartOfSubject = String.Empty
        SecondPartOfSubject = String.Empty
        SplitToTextAndNumberPart(StringToComapre, FirstPartOfSource, SecondPartOfSource)
        SplitToTextAndNumberPart(StringComapreWith, FirstPartOfSubject, SecondPartOfSubject)
        If IsNumeric(FirstPartOfSource) And IsNumeric(FirstPartOfSubject) Then
            If CDbl(FirstPartOfSource) > CDbl(FirstPartOfSubject) Then
                IsGreaterInPosition = True
            ElseIf CDbl(FirstPartOfSource) < CDbl(FirstPartOfSubject) Then
                IsGreaterInPosition = False
            ElseIf CDbl(FirstPartOfSource) = CDbl(FirstPartOfSubject) Then
                If Len(FirstPartOfSource) <> Len(FirstPartOfSubject) Then
                    If Len(FirstPartOfSource) > Len(FirstPartOfSubject) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(SecondPartOfSource) > UCase(SecondPartOfSubject) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If
            End If
        ElseIf Not IsNumeric(FirstPartOfSource) And Not IsNumeric(FirstPartOfSubject) Then
            If UCase(FirstPartOfSource) > UCase(FirstPartOfSubject) Then
                IsGreaterInPosition = True
            ElseIf UCase(FirstPartOfSource) < UCase(FirstPartOfSubject) Then
                IsGreaterInPosition = False
            ElseIf UCase(FirstPartOfSource) = UCase(FirstPartOfSubject) Then
                If IsNumeric(SecondPartOfSource) And IsNumeric(SecondPartOfSubject) Then
                    If Math.Abs(CDbl(SecondPartOfSource)) > Math.Abs(CDbl(SecondPartOfSubject)) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(SecondPartOfSource) > UCase(SecondPartOfSubject) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If
            End If
        Else
            ' One label starting with a number and the other with text are compared as whole
            ' uppercase strings; so are two empty labels, since an empty part is not numeric.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsGreaterInPosition = True
            Else
                IsGreaterInPosition = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits a trimmed label into FirstPart and SecondPart. A fully numeric label goes wholly to
    ''' FirstPart. Otherwise the longest numeric prefix goes to FirstPart with the rest in
    ''' SecondPart, or else the longest numeric suffix goes to SecondPart with the preceding text in
    ''' FirstPart. A label with neither stays whole in FirstPart.
    ''' </summary>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim Counter, TotalChars As Integer
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        TotalChars = Len(TextToSplit)
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        ElseIf IsNumeric(Left(TextToSplit, 1)) Then
            ' The loop does not stop at the first non-numeric length, so the last, longest numeric
            ' prefix wins: "12X" tries "1" and "12", then fails on "12X", leaving "12" and "X".
            For Counter = 1 To TotalChars
                If IsNumeric(Left(TextToSplit, Counter)) Then
                    FirstPart = Left(TextToSplit, Counter)
                    SecondPart = Right(TextToSplit, TotalChars - Counter)
                End If
            Next
        ElseIf IsNumeric(Right(TextToSplit, 1)) Then
            For Counter = 1 To TotalChars
                If IsNumeric(Right(TextToSplit, Counter)) Then
                    SecondPart = Right(TextToSplit, Counter)
                    FirstPart = Left(TextToSplit, TotalChars - Counter)
                End If
            Next
        Else
            FirstPart = TextToSplit
        End If
    End Sub

    ''' <summary>
    ''' Uses normal components 0, 1 and 2 as x, y and z. A normal within 0.000001 of a positive or
    ''' negative unit axis gets that axis's letter directly; any other normal is passed to
    ''' DecideFaceSide. A Nothing face gives an empty string, and runtime errors are not raised to
    ''' the caller.
    ''' </summary>
    Public Function DecideActualFaceSide(ByVal InputFace As Face2) As String
        On Error Resume Next
        If Not InputFace Is Nothing Then
            Dim Normal As Object
            Normal = InputFace.Normal
            If Math.Abs(Normal(0) - 1) < 0.000001 Then
                DecideActualFaceSide = "E"
            ElseIf Math.Abs(Normal(0) + 1) < 0.000001 Then
                DecideActualFaceSide = "D"
            ElseIf Math.Abs(Normal(1) - 1) < 0.000001 Then
                DecideActualFaceSide = "A"
            ElseIf Math.Abs(Normal(1) + 1) < 0.000001 Then
                DecideActualFaceSide = "C"
            ElseIf Math.Abs(Normal(2) - 1) < 0.000001 Then
                DecideActualFaceSide = "B"
            ElseIf Math.Abs(Normal(2) + 1) < 0.000001 Then
                DecideActualFaceSide = "F"
            Else
                DecideActualFaceSide = DecideFaceSide(InputFace)
            End If
        Else
            DecideActualFaceSide = ""
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the normal lies along one of the six axis directions within 0.000001;
    ''' a Nothing face or any tilted normal gives False.
    ''' </summary>
    Public Function DecideFlatFaceSide(ByVal InputFace As Face2) As Boolean
        On Error Resume Next
        If Not InputFace Is Nothing Then
            Dim Normal As Object
            Normal = InputFace.Normal
            If Math.Abs(Normal(0) - 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(Normal(0) + 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(Normal(1) - 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(Normal(1) + 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(Normal(2) - 1) < 0.000001 Then
                DecideFlatFaceSide = True
            ElseIf Math.Abs(Normal(2) + 1) < 0.000001 Then
                DecideFlatFaceSide = True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each letter means the normal is within about 45 degrees of an axis, since a component above
    ''' 0.707 or below -0.707 is past cos 45°. The checks run in a fixed order (+y, +z, +x, -x, -z,
    ''' -y), so a normal exactly on a 45-degree boundary gets the earlier letter. When no component
    ''' passes the threshold, no branch assigns a value and the function returns Nothing. The
    ''' letters match the ones DecideActualFaceSide gives for exact axes.
    ''' </summary>
    Public Function DecideFaceSide(ByVal InputFace As Face2) As String
        On Error Resume Next
        If Not InputFace Is Nothing Then
            Dim Normal As Object
            Normal = InputFace.Normal
            If Normal(1) > 0.707 Then
                DecideFaceSide = "A"
            ElseIf Normal(2) > 0.707 Then
                DecideFaceSide = "B"
            ElseIf Normal(0) > 0.707 Then
                DecideFaceSide = "E"
            ElseIf Normal(0) < -0.707 Then
                DecideFaceSide = "D"
            ElseIf Normal(2) < -0.707 Then
                DecideFaceSide = "F"
            ElseIf Normal(1) < -0.707 Then
                DecideFaceSide = "C"
            End If
        Else
            DecideFaceSide = ""
        End If
    End Function


End Module
