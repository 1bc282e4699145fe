' Declares, for COM interop, a set of manipulator event methods that a .NET class can implement so
' a native COM caller can invoke them. The interface is imported rather than defined here, so the
' runtime identifies it by the GUID below. Every member receives the manipulator object marshaled
' as an IDispatch pointer, and most also receive an integer handle index that tells the
' implementer which handle the event concerns.
Option Strict Off
Option Explicit On

Imports NorveTro
Namespace Global.SolidWorks.Interop.swpublished
	''' <summary>
	''' Because the interface derives only from IUnknown, COM callers reach members by vtable slot
	''' in declaration order, so adding, removing or reordering members would send calls to the
	''' wrong method. The GUID must equal the native interface identifier for casts and
	''' QueryInterface to succeed.
	''' </summary>
	<System.Runtime.InteropServices.ComImportAttribute(), _
	System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), _
	System.Runtime.InteropServices.GuidAttribute("45FC2F0E-7B16-4194-9E70-C8FA55ECECE0")> _
	Public Interface ISwManipulatorHandler2
		
		Sub OnDirectionFlipped(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object)
		
		''' <summary>
		''' One of four members declared as a Function, so the implementer hands a Boolean back to
		''' the caller instead of only being notified.
		''' </summary>
		Function OnHandleLmbSelected(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object) As Boolean
		
		Sub OnHandleSelected(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer)
		
		''' <summary>
		''' Besides the manipulator and handle index, this receives a third IDispatch argument, the
		''' new position object.
		''' </summary>
		Sub OnUpdateDrag(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer, <System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal newPosMathPt As Object)
		
		Sub OnEndDrag(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer)
		
		Sub OnEndNoDrag(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer)
		
		Sub OnHandleRmbSelected(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer)
		
		Function OnDelete(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object) As Boolean
		
		''' <summary>
		''' Value is declared ByRef, so it crosses the COM boundary as a pointer to a double rather
		''' than as a plain value.
		''' </summary>
		Function OnDoubleValueChanged(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer, <System.Runtime.InteropServices.InAttribute()> ByRef Value As Double) As Boolean
		
		''' <summary>
		''' Same shape as the double variant, but the ByRef string is marshaled as a pointer to a
		''' BSTR, the COM string type.
		''' </summary>
		Function OnStringValueChanged(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer, <System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> ByRef Value As String) As Boolean
		
		''' <summary>
		''' Occupies the final vtable slot of this interface, so new members can only go after it
		''' without shifting existing slots.
		''' </summary>
		Sub OnItemSetFocus(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pManipulator As Object, <System.Runtime.InteropServices.InAttribute()> ByVal handleIndex As Integer)
	End Interface
End Namespace
