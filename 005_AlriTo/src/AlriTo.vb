' Resolves and caches the per-user folders MailToFile works in, and writes its XML data files
' through one shared XmlWriter. The module keeps each resolved folder in a private field, so later
' calls return the cached value without touching the disk. MailSave reports failures through its
' ErrorMsg property and a False return instead of throwing. For mail data, CreateXmlFile or
' CreateLegacyXml opens the writer and leaves a root element open, AddProperties fills it, and
' SaveFile closes it. WriteAllSubdirs and WriteFolderDate each open and close their own writer,
' build a temp file, and then rename it to the final name.
Imports System.IO
Imports System.Xml
Imports M2FRoutines.M2FFileRoutines
Module MailToFilePad
    ''' <summary>
    ''' Read only when GetUserFolder resolves its path, on the first call or on a reset; if it names
    ''' an existing directory, that directory becomes the user folder.
    ''' </summary>
    Public pSpecialLogDir As String

#Region "Folders"
    Private Const HKEY_CURRENT_USER As Integer = &H80000001
    ''' <summary>
    ''' Cache for GetUserFolder; an empty value means the folder has not been resolved yet.
    ''' </summary>
    Private m_UserPath As String = ""
    Private m_SpecFol As String = ""
    Private m_LogDir As String = ""
    Private m_MyDocspath As String = ""

    ''' <summary>
    ''' Get the MailToFile user folder
    ''' </summary>
    ''' <param name="ConfigDir">Want the config dir location</param>
    ''' <param name="ResetPath">Reset the folder</param>
    ''' <param name="SpecFol">Use a specific log folder</param>
    ''' <returns>String</returns>
    Public Function GetUserFolder(Optional ConfigDir As Boolean = False,
                                    Optional ResetPath As Boolean = False,
                                    Optional SpecFol As String = "") As String
        ' Any failure below is logged with code x0192, and the raw Documents path is returned
        ' without GoodPath.
        Try
            ' Overwrites the cache with Documents, so later calls without ResetPath also return
            ' Documents.
            If ConfigDir = True Then
                m_UserPath = GoodPath(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), True, "\")
                Return m_UserPath
            End If

            ' Resolution order: pSpecialLogDir first, then SpecFol or Documents with a
            ' MailToFile_App subfolder.
            If m_UserPath = "" Or ResetPath = True Then
                m_LogDir = pSpecialLogDir
                If m_LogDir <> "" Then
                    m_LogDir = GoodPath(m_LogDir, True, "\")
                    If My.Computer.FileSystem.DirectoryExists(m_LogDir) Then
                        m_UserPath = m_LogDir
                    End If
                End If
                ' With ResetPath the fallback branch runs even when pSpecialLogDir matched, so a
                ' reset always replaces that choice.
                If m_UserPath = "" Or ResetPath = True Then
                    '-- port 1.3 Get default or specified log dir
                    m_SpecFol = SpecFol
                    If m_SpecFol = "" Then m_SpecFol = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    ' A SpecFol that does not exist falls back to the cached Documents path from
                    ' GetMyDocsPath.
                    If Not My.Computer.FileSystem.DirectoryExists(m_SpecFol) Then
                        m_SpecFol = GetMyDocsPath()
                    End If
                    If m_SpecFol = "" Then
                        m_UserPath = GoodPath(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), True, "\")
                        Return m_UserPath
                    End If
                    m_UserPath = GoodPath(m_SpecFol, True, "\") & "MailToFile_App"

                    ' Only a reset creates the MailToFile_App folder; a normal call with no such
                    ' folder caches and returns Documents instead.
                    If Not My.Computer.FileSystem.DirectoryExists(m_UserPath) Then
                        If ResetPath = True Then
                            My.Computer.FileSystem.CreateDirectory(m_UserPath)
                        Else
                            m_UserPath = GoodPath(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), True, "\")
                            Return m_UserPath
                        End If
                    End If
                End If
            End If
            Return GoodPath(m_UserPath, True, "\")
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "x0192")
            Return System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End Try
    End Function

    ''' <summary>
    ''' Caches the Documents path on first success. On an error it returns the current directory
    ''' without caching it, so the next call tries again.
    ''' </summary>
    Friend Function GetMyDocsPath() As String
        Dim result As String = "n/a"
        Try
            If m_MyDocspath = "" Then
                m_MyDocspath = GoodPath(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), True, "\")
            End If
            result = m_MyDocspath
        Catch ex As Exception
            PublicValues.LogError("x0191: " & ex.Message, CStr(ex.HResult))
            result = GoodPath(My.Computer.FileSystem.CurrentDirectory, True, "\")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Get the local user log folder
    ''' </summary>
    ''' <returns></returns>
    Friend Function GetLogDir() As String
        ' Builds LocalApplicationData\MailToFile\Logs\ one level at a time, creating each missing
        ' folder. The finished path is cached in m_GetLogDir. If this fails, the Documents folder
        ' is returned instead.
        Try
            If m_GetLogDir <> "" Then Return m_GetLogDir
            '-- V3: changed from Documents to LocalAppData
            m_GetLogDir = GoodPath(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), True, "\")
            If Not My.Computer.FileSystem.DirectoryExists(m_GetLogDir & "MailToFile") Then
                My.Computer.FileSystem.CreateDirectory(m_GetLogDir & "MailToFile")
            End If
            m_GetLogDir = m_GetLogDir & "MailToFile\"
            If Not My.Computer.FileSystem.DirectoryExists(m_GetLogDir & "Logs") Then
                My.Computer.FileSystem.CreateDirectory(m_GetLogDir & "Logs")
            End If
            m_GetLogDir = m_GetLogDir & "Logs\"
            Return m_GetLogDir
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetLogDir")
            Return GoodPath(My.Computer.FileSystem.SpecialDirectories.MyDocuments, True, "\")
        End Try
    End Function
    ''' <summary>
    ''' Cache for GetLogDir; an empty value makes the next call rebuild the path.
    ''' </summary>
    Dim m_GetLogDir As String = ""

#End Region

End Module
''' <summary>
''' Holds at most one open XmlWriter at a time; each Create or Write call replaces _XmlWriter, so
''' one instance must finish a file before starting the next.
''' </summary>
Class MailSave
    ''' <summary>
    ''' Set to Nothing after every close, which is how AddProperties and SaveFile tell whether a
    ''' file is open.
    ''' </summary>
    Private _XmlWriter As XmlWriter
    ''' <summary>
    ''' _ErrorMsg holds the last failure and is cleared at the start of each operation. _Directory
    ''' is the GoodPath form of the folder last given to WriteAllSubdirs or WriteFolderDate.
    ''' </summary>
    Private _ErrorMsg As String = "", _Directory As String = ""
    Private _LegacyFileName As String = ""
    ''' <summary>
    ''' In legacy mode, each AddProperties call wraps its values in its own MailItem element inside
    ''' the MailItems root from CreateLegacyXml.
    ''' </summary>
    Private _Legacy As Boolean = False
    ''' <summary>
    ''' Passed as the second argument to every EFLibrary.FileFound call in this class.
    ''' </summary>
    Private _MSFlow As String = ""
    Friend Property Legacy As Boolean
        Get
            Return _Legacy
        End Get
        Set(value As Boolean)
            _Legacy = value
        End Set
    End Property
    Friend Property LegacyFileName As String
        Get
            Return _LegacyFileName
        End Get
        Set(value As String)
            _LegacyFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces any existing file and leaves the MailItem root open; AddProperties and then
    ''' SaveFile must follow to complete the document.
    ''' </summary>
    Friend Function CreateXmlFile(FullName As String) As Boolean

        ClearErrorMsg()
        Dim FI As FileInfo = Nothing
        Try
            FI = New FileInfo(FullName)
            If Not System.IO.Directory.Exists(FI.DirectoryName) Then
                _ErrorMsg = "Directory not found: '" & FI.DirectoryName & "'"
                Return False
            End If

            If EFLibrary.FileFound(FI.FullName, _MSFlow) Then File.Delete(FI.FullName)
            _XmlWriter = XmlWriter.Create(FI.FullName, EFLibrary.WriterSettings)
            _XmlWriter.WriteStartDocument(True)
            _XmlWriter.WriteComment("MailToFile Single Email Data")
            _XmlWriter.WriteComment("----------------------------")
            _XmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
            _XmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
            _XmlWriter.WriteComment("Or check www.mailtofile.example and send an email to helpdesk@mailtofile.example.")
            _XmlWriter.WriteStartElement("MailItem")
            Return True
        Catch ex As Exception
            _ErrorMsg = "CreateXmlFile: " & ex.Message
            ' True keeps the message set just above instead of letting the close clear it.
            CloseXmlWriter(True)
            Return False
        Finally
            FI = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Needs LegacyFileName set first. XmlWriter.Create overwrites an existing file, and the
    ''' MailItems root stays open until SaveFile.
    ''' </summary>
    Friend Function CreateLegacyXml() As Boolean
        ClearErrorMsg()
        Try
            If _LegacyFileName = "" Then
                _ErrorMsg = "No Legacy filename provided!"
                Return False
            End If
            _XmlWriter = XmlWriter.Create(_LegacyFileName, EFLibrary.WriterSettings)
            _XmlWriter.WriteStartDocument(True)
            _XmlWriter.WriteComment("MailToFile Mail Data - (C) " & Year(Now).ToString & " Brarano Performance bv, Utrecht, The Netherlands")
            _XmlWriter.WriteComment("---------------------------------------------------------------------------------")
            _XmlWriter.WriteStartElement("MailItems")
            Return True
        Catch ex As Exception
            _ErrorMsg = "CreateLegacyXml: " & ex.Message
            CloseXmlWriter(True)
            Return False
        End Try
    End Function

    Friend Function AddProperties(PropertyList As List(Of EFLibrary.Values),
                                  Optional MailID As String = "") As Boolean
        ' Checked before ClearErrorMsg so that this message survives for the caller.
        If _XmlWriter Is Nothing Then
            _ErrorMsg = "Xml file not yet created. Call 'CreateXmlFile' first!"
            Return False
        End If
        ClearErrorMsg()
        ' Letters appended as a breadcrumb trail for the error message; an exception while writing
        ' the first element reports "(abcj)".
        Dim step0 As String = "a"
        Try
            Dim Success As Boolean = True
            Dim Key As String = "", PropertyValue As String = ""
            If _Legacy Then
                _XmlWriter.WriteStartElement("MailItem")
            End If
            step0 &= "b"
            For i As Integer = 0 To PropertyList.Count - 1
                step0 &= "c"
                Key = PropertyList(i).XmlName
                PropertyValue = PropertyList(i).XmlValue
                ' Only the mi_Body value passes through ConvertToUnicode before it is written.
                If Key = "mi_Body" Then
                    PropertyValue = PublicValues.ConvertToUnicode(PropertyValue)
                End If
                _XmlWriter.WriteElementString(Key, PropertyValue)
                ' The MailID match ignores case. A mismatch does not stop the loop: the element is
                ' already written and later properties are still added, but the call returns
                ' False.
                If MailID <> "" Then
                    step0 &= "d"
                    If Key = "mi_MailID" Then
                        step0 &= "e"
                        If StrComp(PropertyValue, MailID, CompareMethod.Text) <> 0 Then
                            step0 &= "f"
                            _ErrorMsg = "Unexpected MailID, expected '" & MailID & "' but got '" & PropertyValue & "'"
                            Success = False
                        End If
                    End If
                End If
            Next
            step0 &= "g"
            ' Only legacy mode closes a per-mail element here; otherwise the single MailItem root
            ' is closed by CloseXmlWriter.
            If _Legacy Then
                step0 &= "h"
                _XmlWriter.WriteEndElement()
            End If
            step0 &= "i"
            Return Success
        Catch ex As Exception
            step0 &= "j"
            _ErrorMsg = "AddProperties: " & ex.Message & " (" & step0 & ")"
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes Subdirs.m2fxml under the given folder, or the pipe-separated DirList when one is
    ''' given, so the final name appears only after the writer has closed.
    ''' </summary>
    Friend Function WriteAllSubdirs(ByVal MyDirectory As String, Optional DirList As String = "") As Boolean
        _Directory = GoodPath(MyDirectory, True, "\")
        ClearErrorMsg()
        Try
            If Not System.IO.Directory.Exists(_Directory) Then
                _ErrorMsg = "Directory not found: '" & _Directory & "'"
                Return False
            End If

            Dim FinalFile As String = _Directory & "Subdirs.m2fxml"
            Dim TempFile As String = _Directory & "Subdirs.m2ftmp"
            If EFLibrary.FileFound(FinalFile, _MSFlow) Then File.Delete(FinalFile)
            If EFLibrary.FileFound(TempFile, _MSFlow) Then File.Delete(TempFile)
            _XmlWriter = XmlWriter.Create(TempFile, EFLibrary.WriterSettings)
            _XmlWriter.WriteStartDocument(True)
            _XmlWriter.WriteComment("MailToFile Subdir Data")
            _XmlWriter.WriteComment("----------------------")
            _XmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
            _XmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
            _XmlWriter.WriteComment("Or check www.mailtofile.example and send an email to helpdesk@mailtofile.example.")
            _XmlWriter.WriteStartElement("Subdirs")

            ' With no DirList, only the immediate subfolders are listed; with a list such as
            ' "A||B", the empty segment is skipped and A and B are written.
            If DirList = "" Then

                Dim SubDirList As String() = System.IO.Directory.GetDirectories(_Directory, "*.*", SearchOption.TopDirectoryOnly)
                For Each SubDir As String In SubDirList
                    ' Only the subfolder name is stored (Mono joins it to the parent with "/").
                    SubDir = System.IO.Path.GetFileName(SubDir)
                    _XmlWriter.WriteElementString("Subdir", SubDir)
                Next
            Else
                For Each SubDir As String In DirList.Split("|"c)
                    If SubDir <> "" Then
                        _XmlWriter.WriteElementString("Subdir", SubDir)
                    End If
                Next
            End If

            ' The temp file is renamed even when the close reports failure; the result only
            ' reflects the close.
            Dim Result As Boolean = CloseXmlWriter()
            ' File.Move throws when the target exists, so any final file is deleted again right
            ' before the rename.
            If EFLibrary.FileFound(FinalFile, _MSFlow) Then File.Delete(FinalFile)
            File.Move(TempFile, FinalFile)
            Return Result
        Catch ex As Exception
            _ErrorMsg = "WriteAllSubdirs: " & ex.Message
            CloseXmlWriter()
            Return False
        Finally
            _XmlWriter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' When Dirdate.m2fxml already exists, it is moved to the temp name and back unchanged, and
    ''' MyDirDate is not written. A new file is written only when none exists yet.
    ''' </summary>
    Friend Function WriteFolderDate(ByVal MyDirectory As String, MyDirDate As Date) As Boolean
        _Directory = GoodPath(MyDirectory, True, "\")
        ClearErrorMsg()
        Try
            If Not System.IO.Directory.Exists(_Directory) Then
                _ErrorMsg = "Directory not found: '" & _Directory & "'"
                Return False
            End If
            Dim MyRes As Boolean = True
            ' V3: dir time is always saved in the root dir
            Dim TempFile As String = _Directory & "Dirdate.m2ftmp"
            Dim FinalFile As String = _Directory & "Dirdate.m2fxml"
            If EFLibrary.FileFound(TempFile, _MSFlow) Then File.Delete(TempFile)
            If EFLibrary.FileFound(FinalFile, _MSFlow) Then
                ' V3 bugfix: the final file already exists so just move it (this saves all current data)
                File.Move(FinalFile, TempFile)
            Else
                ' V3 bugfix: create a new tempfile (final file doesn't exist)
                _XmlWriter = XmlWriter.Create(TempFile, EFLibrary.WriterSettings)
                _XmlWriter.WriteStartDocument(True)
                _XmlWriter.WriteComment("MailToFile Folder Date and Time")
                _XmlWriter.WriteComment("-------------------------------")
                _XmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
                _XmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
                _XmlWriter.WriteComment("Or check www.mailtofile.example and send an email to helpdesk@mailtofile.example.")
                _XmlWriter.WriteStartElement("Folder")
                ' The date is stored with Date.ToString, which formats it using the current
                ' culture.
                _XmlWriter.WriteElementString("DateTime", MyDirDate.ToString)
                MyRes = CloseXmlWriter()
            End If
            ' V3: always move new file to perm file
            File.Move(TempFile, FinalFile)
            Return MyRes
        Catch ex As Exception
            _ErrorMsg = "WriteFolderDate: " & ex.Message
            CloseXmlWriter()
            Return False
        Finally
            _XmlWriter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Ends a document begun by CreateXmlFile or CreateLegacyXml; without this call the open root
    ''' element and the file are never finished.
    ''' </summary>
    Friend Function SaveFile() As Boolean
        If _XmlWriter Is Nothing Then
            _ErrorMsg = "XmlWriter Is Nothing"
            Return False
        End If
        ClearErrorMsg()
        Try
            Dim Success As Boolean = CloseXmlWriter()
            If Not Success Then
                ' Appends to the message left by CloseXmlWriter, giving for example
                ' "CloseXmlWriter: ..., SaveFile returns False.".
                _ErrorMsg &= ", SaveFile returns False."
                Return False
            End If
            Return Success
        Catch ex As Exception
            _ErrorMsg = "SaveFile: " & ex.Message
            Return False
        Finally
            _XmlWriter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True when no writer is open. KeepErrorMsg lets error paths close the writer without
    ''' losing their own message.
    ''' </summary>
    Friend Function CloseXmlWriter(Optional KeepErrorMsg As Boolean = False) As Boolean
        Try
            If Not KeepErrorMsg Then ClearErrorMsg()
            If _XmlWriter IsNot Nothing Then
                ' Closes the root element; WriteEndDocument then closes anything still open before
                ' flushing.
                _XmlWriter.WriteEndElement()
                _XmlWriter.WriteEndDocument()
                _XmlWriter.Flush()
                _XmlWriter.Close()
            End If
            Return True
        Catch ex As Exception
            If Not KeepErrorMsg Then _ErrorMsg = "CloseXmlWriter: " & ex.Message
            Return False
        Finally
            ' Always dropped, even after a failed close, so a broken writer is never reused.
            _XmlWriter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Empty after a successful call; read it after any False return.
    ''' </summary>
    Friend ReadOnly Property ErrorMsg As String
        Get
            Return _ErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Set before the existence check, so it holds the folder even when that folder was not found.
    ''' </summary>
    Friend ReadOnly Property Directory As String
        Get
            Return _Directory
        End Get
    End Property
    Private Sub ClearErrorMsg()
        _ErrorMsg = ""
    End Sub
End Class
