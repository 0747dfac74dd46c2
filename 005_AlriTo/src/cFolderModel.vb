Option Strict Off
Option Explicit On

''' <summary>
''' Holds the sub-folders, all files and .msg files of one folder, all refilled each time x0404 is
''' assigned.
''' </summary>
Public Class cFolderModel
    Private Const MAX_PATH = 260
    Private Const ALTERNATE = 14
    Private Const INVALID_HANDLE_VALUE = -1
    Private Const MAXDWORD As Double = 4294967295.0#
    Private Const vbAllFileSpec As String = "*.*"
    Private Const vbAscDot As Short = 46
    Private Const cDefDate As Date = #1/1/0100 1:00:00 PM#

    Private cFolderName As String
    Private cFolderDateTime As DateTime

    ''' <summary>
    ''' All three collections are filled only by the x0404 setter and are 1-based, as the Remove(1)
    ''' loops rely on.
    ''' </summary>
    Public Files As New Collection
    Public FilteredFiles As New Collection
    Public Folders As New Collection
    Public FileFilter_Renamed As String = vbAllFileSpec

    ''' <summary>
    ''' The setter clears all three collections, then fills them from "|"-separated strings only
    ''' when EF().IsAFolder(value) is true; otherwise the stored name becomes empty and the
    ''' collections stay empty.
    ''' </summary>
    Public Property x0404() As String
        Get
            x0404 = cFolderName
        End Get
        Set(value As String)
            cFolderDateTime = New DateTime(31241844000000000)
            Files.Clear()
            FilteredFiles.Clear()
            Folders.Clear()
            If EF().IsAFolder(value) Then
                Dim tmp() As String
                Dim i As Short
                tmp = Split(EF().GetDirectoryList(value), "|")
                For i = LBound(tmp) To UBound(tmp)
                    ' Like "" matches only the empty string, so empty pieces are skipped, e.g.
                    ' "a|b|" yields a and b, and an empty list string adds nothing.
                    If tmp(i) Like "" Then
                    Else
                        Folders.Add(tmp(i))
                    End If
                Next
                tmp = Split(EF().GetFileList(value, vbAllFileSpec), "|")
                For i = LBound(tmp) To UBound(tmp)
                    If tmp(i) Like "" Then
                    Else
                        Files.Add(tmp(i))
                    End If
                Next
                ' FilteredFiles takes a second listing limited to *.msg, separate from Files.
                tmp = Split(EF().GetFileList(value, "*.msg"), "|")
                For i = LBound(tmp) To UBound(tmp)
                    If tmp(i) Like "" Then
                    Else
                        FilteredFiles.Add(tmp(i))
                    End If
                Next
                ' The name is stored only after all three collections have been filled.
                cFolderName = value
            Else
                cFolderName = ""
            End If
        End Set
    End Property

    Public ReadOnly Property FolderDateTime() As Date
        Get
            FolderDateTime = cFolderDateTime
        End Get
    End Property

    Public ReadOnly Property DefaultDateTime() As Date
        Get
            DefaultDateTime = cDefDate
        End Get
    End Property

    Private Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure


    ''' <summary>
    ''' Removes the first item until the collection is empty and then drops the collection; the same
    ''' pattern is repeated for FilteredFiles and Folders.
    ''' </summary>
    Private Sub TerminateFiles()
        On Error Resume Next
        While Files.Count <> 0
            Files.Remove(1)
        End While
        Files = Nothing
    End Sub

    Private Sub TerminateFilteredFiles()
        On Error Resume Next
        While FilteredFiles.Count <> 0
            FilteredFiles.Remove(1)
        End While
        FilteredFiles = Nothing
    End Sub

    Private Sub TerminateFolders()
        On Error Resume Next
        While Folders.Count <> 0
            Folders.Remove(1)
        End While
        Folders = Nothing
    End Sub

    ''' <summary>
    ''' True when the path carries the Directory attribute; any GetAttr error, such as a missing
    ''' path, jumps past the assignment and leaves the default False.
    ''' </summary>
    Private Function IsSystemFolder(ByRef folderPath As String) As Boolean
        On Error GoTo fct_err
        IsSystemFolder = CBool(GetAttr(folderPath) And FileAttribute.Directory)
        Exit Function
fct_err:
    End Function

    ''' <summary>
    ''' The reverse test: True when the path exists and is not a directory, False for a directory or
    ''' on any error.
    ''' </summary>
    Private Function IsSystemFile(ByRef filename As String) As Boolean
        On Error GoTo fct_err
        IsSystemFile = ((GetAttr(filename) And FileAttribute.Directory) = 0)
        Exit Function
fct_err:
    End Function

    Public Function NormalizePath(ByRef sPath As String) As String ' append a backslash if needed
        ' E.g. C:\Temp becomes C:\Temp\, C:\Temp\ is returned as it is, and an empty string
        ' becomes "\".
        If Right(sPath, 1) <> "\" Then
            NormalizePath = sPath & "\"
        Else
            NormalizePath = sPath
        End If
    End Function

End Class
