Option Strict Off
Option Explicit On

Namespace Global.SolidWorks.Interop.swpublished
	''' <summary>
	''' The first manipulator handler, as swTriadManipHdlrMoveCavity implements it: OnEndDrag carries
	''' no handle index and a left click arrives as OnLmbSelected.
	''' </summary>
	Public Interface ISwManipulatorHandler
		Function OnDelete(ByVal pManipulator As Object) As Boolean
		Sub OnDirectionFlipped(ByVal pManipulator As Object)
		''' <summary>
		''' Value is ByRef, so a value the implementer assigns to it is seen by the caller;
		''' OnStringValueChanged follows the same pattern for text.
		''' </summary>
		Function OnDoubleValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As Double) As Boolean
		''' <summary>
		''' Takes no handle index, unlike OnEndNoDrag and OnUpdateDrag, so an implementer cannot
		''' learn from this call alone which handle ended its drag.
		''' </summary>
		Sub OnEndDrag(ByVal pManipulator As Object)
		Sub OnEndNoDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer)
		Sub OnHandleRmbSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer)
		Sub OnHandleSelected(ByVal pManipulator As Object, ByVal handleIndex As Integer)
		Sub OnItemSetFocus(ByVal pManipulator As Object, ByVal Id As Integer)
		Function OnLmbSelected(ByVal pManipulator As Object) As Boolean
		Function OnStringValueChanged(ByVal pManipulator As Object, ByVal Id As Integer, ByRef Value As String) As Boolean
		Sub OnUpdateDrag(ByVal pManipulator As Object, ByVal handleIndex As Integer, ByVal newPosMathPt As Object)
	End Interface
End Namespace
