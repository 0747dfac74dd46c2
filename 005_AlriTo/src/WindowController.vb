' Names two owner window kinds and returns the foreground window handle as an Integer.
Option Strict Off
Option Explicit On

Module WindowController
	Public Enum OwnerType
		OTExplorer = 0
		OTInspector = 1
	End Enum
	
	Public Function GetForegroundHandle() As Integer
		GetForegroundHandle = ObvoTor.APIs.GetForegroundWindow.ToInt32
	End Function
End Module
