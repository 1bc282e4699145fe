''' <summary>
''' State shared by the pickers of one pick: the command that chose the form, the options the
''' caller set, what the user picked, and the selection filters saved while a picker is open.
''' </summary>
Public Module VestSelect
    Friend CommandIndex As Integer
    Friend CheckBoxChecked As Boolean
    Friend showTextBox As Boolean
    Friend strRotationAngle As String = ""
    Friend oSelFace As Object
    Friend oSelPt As SolidWorks.Interop.sldworks.MathPoint
    Friend oCavityS As Object
    Friend oFPS As Object
    Friend vCurrentSelectionFilter As Object
    Friend bCurrentSelectionFilterStatus As Object

    ''' <summary>Upper case of a text; Nothing gives "".</summary>
    Friend Function UCaseN(ByVal strText As String) As String
        If strText Is Nothing Then Return ""
        Return strText.ToUpper()
    End Function

    ''' <summary>Makes the form owned by the host window whose handle is given.</summary>
    Friend Sub SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Object)
        Dim oChild As Form = TryCast(Control.FromHandle(New IntPtr(hWndChild)), Form)
        Dim oParent As Form = TryCast(Control.FromHandle(New IntPtr(CLng(hWndNewParent))), Form)
        If oChild IsNot Nothing And oParent IsNot Nothing Then
            If oChild.Owner Is Nothing Then oChild.Owner = oParent
        End If
    End Sub

    ''' <summary>Brings the host window with the given handle to the front.</summary>
    Friend Sub SetForegroundWindow(ByVal hWnd As Object)
        Dim oWindow As Form = TryCast(Control.FromHandle(New IntPtr(CLng(hWnd))), Form)
        If oWindow IsNot Nothing Then oWindow.Activate()
    End Sub

    ''' <summary>Places a picker at the left of the host frame, below its top edge.</summary>
    Friend Sub SetDialogPosition(ByVal FormObj As Form, ByVal SWAppObj As SolidWorks.Interop.sldworks.SldWorks, _
                                 Optional ByVal positionTopOnly As Boolean = False, _
                                 Optional ByVal positionFromTop As Boolean = False)
        If FormObj Is Nothing Or SWAppObj Is Nothing Then Exit Sub
        FormObj.Left = SWAppObj.FrameLeft
        FormObj.Top = SWAppObj.FrameTop + 30
    End Sub
End Module
