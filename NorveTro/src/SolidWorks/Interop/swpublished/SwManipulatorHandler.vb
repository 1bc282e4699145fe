Option Strict Off
Option Explicit On

Namespace Global.SolidWorks.Interop.swpublished
	''' <summary>
	''' The class-side name of ISwManipulatorHandler; swTriadManipHdlrMoveCavity implements it.
	''' </summary>
	Public Interface SwManipulatorHandler
		Inherits ISwManipulatorHandler
	End Interface
End Namespace
