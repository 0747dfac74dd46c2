Partial Module M2FLib
    ''' <summary>The folder part of a file's full name, without the last separator ("" if there is none).</summary>
    Friend Function GetFilePart(ByVal FullName As String) As String
        Dim pos As Integer = Math.Max(InStrRev(FullName, "\"), InStrRev(FullName, "/"))
        If pos = 0 Then Return ""
        Return Left(FullName, pos - 1)
    End Function
End Module
