' Gives the main form a three-state XML check result and a delegate type that takes a window
' handle.
Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

    Friend Enum CheckXml
        Unknown = 0
        IsXml = 1
        NotXml = 2
    End Enum

    Private Delegate Sub SafeSetActiveWnd(wHandle As IntPtr)
End Class
