' Helpers that turn a path into a file's version string, the nearest existing folder on that path,
' or its drive letter. DriveRoot walks back through the path with isFolder and falls back to
' GetDriveLetter when no prefix is an existing folder. Each function catches its own exceptions,
' logs them and returns an empty string or False.
Imports M2FRoutines.M2FLib

Module FileDirLib

    Friend Function GetFileVersion(FullName As String) As String
        Try
            If Not System.IO.File.Exists(FullName) Then Return ""
            Dim info As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(FullName)
            ' A file without version information gives Nothing here, which also yields an empty
            ' string.
            If info.FileVersion Is Nothing Then Return ""
            Return info.FileVersion
        Catch ex As Exception
            Logger.ErrorR("GetFileVersion: " & ex.Message, CStr(ex.HResult))
            Return ""
        End Try
    End Function

    Public Function isFolder(ByRef folderPath As String) As Boolean
        Try
            Return System.IO.Directory.Exists(folderPath)
        Catch ex As Exception
            LogError(ex.Message, "isFolder")
            Return False
        End Try

    End Function

    Public Function DriveRoot(path As String) As String
        Try
            If path.Trim = "" Then Return ""
            Dim i As Integer
            Dim root As String
            ' Scanning from the end tries the longest backslash-ended prefix first, e.g. for
            ' C:\a\b\f.txt, C:\a\b\ is checked before C:\a\ and C:\.
            For i = Len(path) To 1 Step -1
                If Mid(path, i, 1) Like "\" Then
                    root = Left(path, i)
                    If isFolder(root) Then Return GoodPath(Left(path, i), True, "\")
                End If
            Next
            Return GoodPath(GetDriveLetter(path), True, "\")
        Catch ex As Exception
            LogError(ex.Message, "DriveRoot")
            Return ""
        End Try
    End Function

    Friend Function GetDriveLetter(ByRef path As String, Optional ByRef upperCase As Boolean = True) As String
        Try
            If path Like "" Then Return ""
            Dim letter As String = Left(LCase(path), 1)
            If Asc(letter) < 97 Or Asc(letter) > 122 Then Return ""
            ' A lowercase letter in second place rejects the path, so "cd" gives an empty string
            ' while "c:" gives C.
            If Len(path) >= 2 AndAlso (Asc(Mid(path, 2, 1)) >= 97 And Asc(Mid(path, 2, 1)) <= 122) Then Return ""
            If upperCase Then Return UCase(letter)
            Return letter
        Catch ex As Exception
            Logger.ErrorR("GetDriveLetter: " & ex.Message, CStr(ex.HResult))
            Return ""
        End Try
    End Function

End Module
