' Keeps one IntelliCAD Application object for the whole assembly to share.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Module UpgradeSupport
	''' <summary>
	''' Created once, before its first use.
	''' </summary>
	Friend IntelliCADApplication_definst As New IntelliCAD.Application
End Module
