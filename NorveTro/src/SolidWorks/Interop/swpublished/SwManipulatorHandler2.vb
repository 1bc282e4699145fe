Option Strict Off
Option Explicit On

Namespace Global.SolidWorks.Interop.swpublished
	''' <summary>
	''' The class-side name of the manipulator handler: ManipHdlr and swManipulatorHandler implement
	''' it and their members name ISwManipulatorHandler2, so it adds nothing of its own.
	''' </summary>
	Public Interface SwManipulatorHandler2
		Inherits ISwManipulatorHandler2
	End Interface
End Namespace
