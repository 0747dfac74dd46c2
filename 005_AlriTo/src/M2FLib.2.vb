Partial Module M2FLib
    ''' <summary>The folder that a shortcut file (.lnk) points to.</summary>
    Friend Function GetFilePart(ByVal FullName As String) As String
        Return ResolveShortcutFolder(FullName)
    End Function
End Module
