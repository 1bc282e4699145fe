' Receives SolidWorks manipulator callbacks through SwManipulatorHandler2, but each handler is
' empty or returns at once, so no state is kept between calls and no call order is relied on.
Option Strict Off
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.SwFeatureManagerTab


''' <summary>
''' The ProgId gives COM clients a fixed name under which to create this handler.
''' </summary>
<ProgId("ManipHdlr_NET.ManipHdlr")>
Public Class ManipHdlr
    Implements SwManipulatorHandler2

    Private Function SwManipulatorHandler2_OnLmbSelected(pManipulator As Object) As Boolean

    End Function

    ''' <summary>
    ''' A Function with an empty body returns the Boolean default False, so SolidWorks gets False
    ''' from this handler and from every other value-returning one here.
    ''' </summary>
    Private Function ISwManipulatorHandler2_OnDelete(pManipulator As Object) As Boolean Implements ISwManipulatorHandler2.OnDelete

    End Function

    Private Sub ISwManipulatorHandler2_OnDirectionFlipped(pManipulator As Object) Implements ISwManipulatorHandler2.OnDirectionFlipped

    End Sub

    ''' <summary>
    ''' Value is passed ByRef, so a handler could rewrite the number that was entered; here it comes
    ''' back unchanged, along with False.
    ''' </summary>
    Private Function ISwManipulatorHandler2_OnDoubleValueChanged(pManipulator As Object, Id As Integer, ByRef Value As Double) As Boolean Implements ISwManipulatorHandler2.OnDoubleValueChanged

    End Function

    Private Sub ISwManipulatorHandler2_OnEndDrag(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnEndDrag
        If handleIndex = 1 Then
            Return
        End If
    End Sub

    Private Sub ISwManipulatorHandler2_OnEndNoDrag(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnEndNoDrag

    End Sub

    Private Function ISwManipulatorHandler2_OnHandleLmbSelected(pManipulator As Object) As Boolean Implements ISwManipulatorHandler2.OnHandleLmbSelected

    End Function

    Private Sub ISwManipulatorHandler2_OnHandleRmbSelected(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnHandleRmbSelected

    End Sub

    Private Sub ISwManipulatorHandler2_OnHandleSelected(pManipulator As Object, handleIndex As Integer) Implements ISwManipulatorHandler2.OnHandleSelected

    End Sub

    Private Sub ISwManipulatorHandler2_OnItemSetFocus(pManipulator As Object, Id As Integer) Implements ISwManipulatorHandler2.OnItemSetFocus

    End Sub

    ''' <summary>
    ''' As with the numeric case, the ByRef string is returned untouched.
    ''' </summary>
    Private Function ISwManipulatorHandler2_OnStringValueChanged(pManipulator As Object, Id As Integer, ByRef Value As String) As Boolean Implements ISwManipulatorHandler2.OnStringValueChanged

    End Function

    ''' <summary>
    ''' The handle index and newPosMathPt arrive on each drag update, but neither is read, so
    ''' dragging changes nothing here.
    ''' </summary>
    Private Sub ISwManipulatorHandler2_OnUpdateDrag(pManipulator As Object, handleIndex As Integer, newPosMathPt As Object) Implements ISwManipulatorHandler2.OnUpdateDrag

    End Sub

End Class
