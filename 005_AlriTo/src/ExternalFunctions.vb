' Wraps file, folder, registry and mail-index operations for a caller that reads results through
' properties. Methods return a Boolean or a delimited String and leave failure text in LastError,
' with notes in LastMessage and a trace in Flow. Mail fields are set through the p-properties or
' LoadProps, turned into name/value pairs by MakeProplist and written by a MailSave object held in
' _MailSave. That object is either created and dropped per SaveFileAsXml call, or kept across
' calls between StartLegacy and StopLegacy or KillLegacyData. FindMail runs a file handshake: it
' drops a request file, polls for an answer file and reads mi_DBRef and mi_MsgFile from it.
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Threading
Imports System.Xml

Public Class ExternalFunctions

    ''' <summary>
    ''' Text returned by LastError. Several public methods clear it on entry through ResetErr, but
    ''' others, such as SaveFileAsXml, SaveAsXmlLegacy, StopLegacy and KillLegacyData, do not, so a
    ''' message from an earlier call can still be present after they succeed.
    ''' </summary>
    Private _ErrMsg As String = New String(String.Empty)

    Public ReadOnly Property LastError() As String
        Get
            Return _ErrMsg
        End Get
    End Property

    ''' <summary>
    ''' Informational text for LastMessage, used where a missing index file is reported without
    ''' being treated as an error; ResetMsg clears it.
    ''' </summary>
    Private _LastMsg As String = New String(String.Empty)

    Public ReadOnly Property LastMessage() As String
        Get
            Return _LastMsg
        End Get
    End Property

    ''' <summary>
    ''' True while a MailSave object is held: after StartLegacy or WriteSubdirs, or during a legacy
    ''' run, until a method that releases it runs.
    ''' </summary>
    Public ReadOnly Property Check() As Boolean
        Get
            Return _MailSave Is Nothing = False
        End Get
    End Property

    ''' <summary>
    ''' Trace text that FindMail resets and then extends with a marker for each polling step; it is
    ''' also handed to EFLibrary.FileFound, and no shown logic branches on it.
    ''' </summary>
    Private _Flow As String = New String(String.Empty)

    Public ReadOnly Property Flow() As String
        Get
            Return _Flow
        End Get
    End Property

    Public Sub ResetErrorMsg()
        ResetErr()
    End Sub

    ''' <summary>
    ''' Sets creation, last-access and last-write times of an existing file to the same value; the
    ''' read-only flag is cleared before the times are written and restored afterwards.
    ''' </summary>
    Public Function FileSetDateTime(ByVal FullName As String, ByVal dtDateTime As Date) As Boolean

        Try

            ResetErr()

            If FullName = "" Then
                _ErrMsg = "Missing 'FullName' argument"
                Return False
            End If

            If Not EFLibrary.FileFound(FullName, _Flow) Then
                _ErrMsg = "File '" & FullName & "' does not exist!"
                Return False
            End If

            Dim fiTmp As System.IO.FileInfo = New System.IO.FileInfo(FullName)
            ' The original read-only state is remembered so that only a file that was read-only
            ' gets the flag back.
            Dim blnReadonlyOLD As Boolean = fiTmp.IsReadOnly

            If blnReadonlyOLD Then
                fiTmp.IsReadOnly = False
                fiTmp.Refresh()
            End If

            fiTmp.CreationTime = dtDateTime
            fiTmp.LastAccessTime = dtDateTime
            fiTmp.LastWriteTime = dtDateTime

            fiTmp.Refresh()

            If blnReadonlyOLD Then
                fiTmp.IsReadOnly = True
                fiTmp.Refresh()
            End If

            fiTmp = Nothing

            Return True

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Replaces the text after the last dot of FullName with NewExtension, given with or without a
    ''' leading dot, by moving the file. Example: "C:\dir\mail.msg" with ".m2f" keeps "C:\dir\mail."
    ''' (last dot at index 11, so 12 characters) and gives "C:\dir\mail.m2f". It returns True
    ''' without moving when the name already ends with NewExtension or when the target exists; both
    ''' cases leave a note in LastError, so True alone does not show that a move happened.
    ''' </summary>
    Public Function RenameFilenameExtension(ByVal FullName As String, ByVal NewExtension As String) As Boolean

        Try
            ResetErr()

            If FullName = "" Then
                _ErrMsg = "No FullName argument"
                Return False
            End If

            ' This rejects names with no dot or with a dot only at position 0.
            ' A dot found only in a folder name is rejected as well.
            If FullName.IndexOf(".") <= 0 OrElse FullName.LastIndexOf(".") < FullName.LastIndexOf("\") Then
                _ErrMsg = "No dot in FullName therfore no extension"
                Return False
            End If

            ' EndsWith here is case-sensitive and compares the raw argument, leading dot included.
            If FullName.EndsWith(NewExtension) Then
                _ErrMsg = "No action because '" & FullName & "' already has extension '" & NewExtension & "'"
                Return True
            End If

            Dim NewExt As String = NewExtension
            ' The leading dot is stripped because the kept prefix already ends with the dot.
            If NewExt.StartsWith(".") Then
                NewExt = NewExt.Substring(1)
            End If
            Dim FullNameNew As String = FullName.Substring(0, FullName.LastIndexOf(".") + 1) + NewExt

            If EFLibrary.FileFound(FullNameNew, _Flow) Then
                _ErrMsg = "File '" & FullNameNew & "' already exists"
                Return True
            End If

            ' File.Move throws when the source is missing or locked; the catch then returns False
            ' with the exception text, and the existence check below confirms the new name before
            ' success is reported.
            File.Move(FullName, FullNameNew)

            If EFLibrary.FileFound(FullNameNew, _Flow) Then
                Return True
            Else
                _ErrMsg = "'MoveFile' function unsuccessful"
                Return False
            End If

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Separator between entries of _FileList and of the lists built by GetFieldValueList, and the
    ''' end marker that GetXmlValues looks for after an opening tag; exposed through Separator.
    ''' </summary>
    Private Const _FLChar As String = "<"

    ''' <summary>
    ''' When True, FindMail also asks EFLibrary.FileFound for the answer file whenever Dir finds
    ''' nothing; set through UseSearchFunctions.
    ''' </summary>
    Private m_UseSearchFunctions As Boolean = True

    ''' <summary>
    ''' The MailSave writer shared by the save, legacy and subfolder methods. SaveFileAsXml creates
    ''' one when none exists and drops it again unless a legacy run is active, StartLegacy replaces
    ''' it with one bound to legacy.m2ftmp, and WriteFolderDateTime and KillLegacyData always
    ''' release it.
    ''' </summary>
    Private _MailSave As MailSave = Nothing

    ''' <summary>
    ''' The p-properties from here on carry the mail fields: LoadProps fills them in one go,
    ''' MakeProplist turns most of them into mi_ values, and FindMail requires pMailID and pInOut,
    ''' reads pTitle, and overwrites pMsgFile and pDBRef with the answer.
    ''' </summary>
    Private _MsgFile As String = New String(String.Empty)
    Public Property pMsgFile() As String
        Get
            Return _MsgFile
        End Get
        Set(ByVal value As String)
            _MsgFile = value
        End Set
    End Property

    Private _SaveAsName As String = New String(String.Empty)
    Public Property pSaveAsName() As String
        Get
            Return _SaveAsName
        End Get
        Set(ByVal value As String)
            _SaveAsName = value
        End Set
    End Property

    Private _MailID As String = New String(String.Empty)
    Public Property pMailID() As String
        Get
            Return _MailID
        End Get
        Set(ByVal value As String)
            _MailID = value
        End Set
    End Property

    Private _Title As String = New String(String.Empty)
    Public Property pTitle() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Private _Subject As String = New String(String.Empty)
    Public Property pSubject() As String
        Get
            Return _Subject
        End Get
        Set(ByVal value As String)
            _Subject = value
        End Set
    End Property

    Private _From As String = New String(String.Empty)
    Public Property pFrom() As String
        Get
            Return _From
        End Get
        Set(ByVal value As String)
            _From = value
        End Set
    End Property

    Private _To As String = New String(String.Empty)
    Public Property pTo() As String
        Get
            Return _To
        End Get
        Set(ByVal value As String)
            _To = value
        End Set
    End Property

    Private _CC As String = New String(String.Empty)
    Public Property pCC() As String
        Get
            Return _CC
        End Get
        Set(ByVal value As String)
            _CC = value
        End Set
    End Property

    Private _BCC As String = New String(String.Empty)
    Public Property pBCC() As String
        Get
            Return _BCC
        End Get
        Set(ByVal value As String)
            _BCC = value
        End Set
    End Property

    Private _MailToFile As String = New String(String.Empty)
    Public Property pMailToFile() As String
        Get
            Return _MailToFile
        End Get
        Set(ByVal value As String)
            _MailToFile = value
        End Set
    End Property

    Private _InOut As String = New String(String.Empty)
    Public Property pInOut() As String
        Get
            Return _InOut
        End Get
        Set(ByVal value As String)
            _InOut = value
        End Set
    End Property

    Private _OutlookVersion As String = New String(String.Empty)
    Public Property pOutlookVersion() As String
        Get
            Return _OutlookVersion
        End Get
        Set(ByVal value As String)
            _OutlookVersion = value
        End Set
    End Property

    Private _WindowsVersion As String = New String(String.Empty)
    Public Property pWindowsVersion() As String
        Get
            Return _WindowsVersion
        End Get
        Set(ByVal value As String)
            _WindowsVersion = value
        End Set
    End Property

    Private _Attachments As String = New String(String.Empty)
    Public Property pAttachments() As String
        Get
            Return _Attachments
        End Get
        Set(ByVal value As String)
            _Attachments = value
        End Set
    End Property

    Private _DBRef As String = New String(String.Empty)
    Public Property pDBRef() As String
        Get
            Return _DBRef
        End Get
        Set(ByVal value As String)
            _DBRef = value
        End Set
    End Property

    Private _Database As String = New String(String.Empty)
    Public Property pDatabase() As String
        Get
            Return _Database
        End Get
        Set(ByVal value As String)
            _Database = value
        End Set
    End Property

    Private _Body As String = New String(String.Empty)
    Public Property pBody() As String
        Get
            Return _Body
        End Get
        Set(ByVal value As String)
            _Body = value
        End Set
    End Property

    Private _InternalID As String = New String(String.Empty)
    Public Property pInternalID() As String
        Get
            Return _InternalID
        End Get
        Set(ByVal value As String)
            _InternalID = value
        End Set
    End Property

    Private _Location As String = New String(String.Empty)
    Public Property pLocation() As String
        Get
            Return _Location
        End Get
        Set(ByVal value As String)
            _Location = value
        End Set
    End Property

    Private _WatchDirectory As String = New String(String.Empty)
    Public Property WatchDirectory() As String
        Get
            Return _WatchDirectory
        End Get
        Set(ByVal value As String)
            ' The value goes through M2FLib.GoodPath with the same arguments used elsewhere for
            ' folder paths; when not empty, FindMail puts its files here instead of the folder
            ' passed to it, prefixing this text directly to the file name.
            _WatchDirectory = M2FLib.GoodPath(value, True, "\")
        End Set
    End Property

    '-Enkele property naar xml schrijven als file of in legacy file
    Public Function SaveFileAsXml(Optional ByVal MailID As String = "") As Boolean
        ' Writes the current mail fields as XML next to the message file. "C:\m\a.msg" or
        ' "C:\m\a.m2f" loses its last four characters, giving the work file "C:\m\a.m2ftmp" and
        ' the result "C:\m\a.m2fxml"; other extensions are refused. blnLegacy is read before
        ' anything else so the Finally block knows whether the writer belongs to a legacy run and
        ' must be kept.
        Dim blnLegacy As Boolean = LegacyRunning()
        Dim fiTmp As System.IO.FileInfo = Nothing
        Try

            PublicValues.LogMethod("SaveFileAsXml", True)
            ' FullMailName keeps the name from before the swap below, so the .m2fxml path follows
            ' the original pMsgFile while the mi_MsgFile value written by MakeProplist is
            ' pSaveAsName when one is set.
            Dim FullMailName As String = _MsgFile
            If _SaveAsName <> "" Then
                If _SaveAsName <> _MsgFile Then
                    _MsgFile = _SaveAsName
                End If
            End If
            PublicValues.LogValue("FullMailName", FullMailName)
            PublicValues.LogValue("LegacyRunning", blnLegacy.ToString)

            If FullMailName = "" Then
                _ErrMsg = "No Filename given!"
                Return False
            End If

            fiTmp = New System.IO.FileInfo(FullMailName)
            Dim NewFullMailName As String = ""
            Dim NextFullMailName As String = ""

            ' ToLower makes the test case-insensitive, and the fixed four-character cut fits both
            ' accepted extensions, which are four characters long including the dot.
            If fiTmp.FullName.ToLower.EndsWith(".msg") Or fiTmp.FullName.ToLower.EndsWith(".m2f") Then
                NewFullMailName = fiTmp.FullName.Substring(0, fiTmp.FullName.Length - 4) & ".m2fxml"
                NextFullMailName = fiTmp.FullName.Substring(0, fiTmp.FullName.Length - 4) & ".m2ftmp"
            Else
                _ErrMsg = "Unexpected filename: " & fiTmp.FullName
                Return False
            End If

            If fiTmp.FullName.LastIndexOf("\") = 0 Then
                _ErrMsg = "Unexpected full filename: " & fiTmp.FullName
                Return False
            End If

            ' A writer made here is private to this call; forcing blnLegacy to False makes Finally
            ' release it.
            If _MailSave Is Nothing Then
                _MailSave = New MailSave()
                blnLegacy = False
            End If

            ' A failed create closes the writer with True, as after a failed AddProperties,
            ' whereas the legacy methods pass False.
            If Not _MailSave.CreateXmlFile(NextFullMailName) Then
                _ErrMsg = _MailSave.ErrorMsg
                _MailSave.CloseXmlWriter(True)
                Return False
            End If

            If _MailSave.AddProperties(MakeProplist(), MailID) Then

                PublicValues.LogValue("MailID", MailID)
                ' The old .m2fxml is deleted and the work file moved onto that name only after
                ' SaveFile succeeds, so the final name appears only once the content has been
                ' saved.
                If _MailSave.SaveFile() Then
                    If EFLibrary.FileFound(NewFullMailName, _Flow) Then
                        File.Delete(NewFullMailName)
                    End If
                    File.Move(NextFullMailName, NewFullMailName)
                    Return True
                Else
                    _ErrMsg = _MailSave.ErrorMsg
                    Return False
                End If
            Else
                _ErrMsg = _MailSave.ErrorMsg
                _MailSave.CloseXmlWriter(True)
                Return False
            End If

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        Finally
            PublicValues.LogMethod("SaveFileAsXml", False)
            fiTmp = Nothing
            ' A legacy writer survives so later calls keep adding to the same legacy file; any
            ' other writer is dropped here on every exit path.
            If Not blnLegacy Then
                _MailSave = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Adds the current mail fields, with an empty MailID, to the writer opened by StartLegacy; it
    ''' creates none and fails when none is held. Call order: StartLegacy, then this or
    ''' SaveFileAsXml per mail, then StopLegacy or KillLegacyData.
    ''' </summary>
    Public Function SaveAsXmlLegacy() As Boolean

        Try

            If _MailSave Is Nothing Then
                _ErrMsg = "MailSave object Is Nothing"
                Return False
            End If
            If _MailSave.AddProperties(MakeProplist(), "") Then
                Return True
            Else
                _ErrMsg = _MailSave.ErrorMsg
                Return False
            End If

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the folder's mailtofiledir.xml.gz and has MailSave write a new one from
    ''' DirectoryList, a "|"-joined list of subfolder names as UpdateSubdirs builds it. The file
    ''' name is appended without a separator, so DirectoryName needs its trailing backslash. A
    ''' failed delete is only noted in LastError and does not stop the rewrite, and the writer
    ''' created here stays in _MailSave.
    ''' </summary>
    Public Function WriteSubdirs(ByVal DirectoryName As String, Optional ByVal DirectoryList As String = "") As Boolean
        ResetErr()
        Try

            If Not Directory.Exists(DirectoryName) Then
                _ErrMsg = "Directory not found: '" + DirectoryName + "'"
                Return False
            End If

            TryDelete(DirectoryName + "mailtofiledir.xml.gz")

            If _MailSave Is Nothing Then _MailSave = New MailSave()

            If _MailSave.WriteAllSubdirs(DirectoryName, DirectoryList) Then
                Return True
            Else
                _ErrMsg = _MailSave.ErrorMsg
                Return False
            End If

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites mailtofiledir.xml.gz only when its list differs from the folder's real subfolders
    ''' and then returns WriteSubdirs' result; when both match it returns False, so False alone does
    ''' not mean failure. Example: base "D:\Mail\" holding "D:\Mail\A" and "D:\Mail\B" gives the
    ''' relative names "A" and "B" and the list "A|B|".
    ''' </summary>
    Public Function UpdateSubdirs(ByVal DirectoryName As String) As Boolean

        Dim dsTmp As System.Data.DataSet = Nothing
        ResetErr()
        ResetMsg()
        Try
            Dim theDirectoryName As String = M2FLib.GoodPath(DirectoryName.Trim(), True, "\")
            If theDirectoryName = "" Then
                _ErrMsg = "BaseDir is empty"
                Return False
            End If

            If Not Directory.Exists(theDirectoryName) Then
                _ErrMsg = "Directory does not exist: '" + theDirectoryName + "'"
                Return False
            End If

            Dim lstXmlFolders As New List(Of String)
            Dim lstFolders As New List(Of String)
            Dim sFolders As String = ""

            ' A missing or unreadable file leaves lstXmlFolders empty with the reason in
            ' LastError, so any existing subfolder then forces a rewrite; column 0 of the first
            ' table holds one folder name per row.
            dsTmp = EFLibrary.LoadCompressedXml(theDirectoryName + "mailtofiledir.xml.gz", _ErrMsg)
            If dsTmp IsNot Nothing AndAlso dsTmp.Tables.Count > 0 Then
                For Each dr As System.Data.DataRow In dsTmp.Tables(0).Rows
                    lstXmlFolders.Add(dr(0).ToString())
                Next
            End If

            For Each sTmp As String In Directory.GetDirectories(theDirectoryName)
                ' Cutting theDirectoryName.Length characters keeps only the part of each path
                ' after the base folder.
                lstFolders.Add(sTmp.Substring(theDirectoryName.Length))
                sFolders += sTmp.Substring(theDirectoryName.Length) + "|"
            Next

            'Als aantal folders anders is, dan writesubdirs toepassen, anders
            'Als  een van de folders op de xmlfile er niiet bijstaan, writesubdirs toepassen
            If lstXmlFolders.Count <> lstFolders.Count Then
                Return WriteSubdirs(theDirectoryName, sFolders)
            End If

            Dim blnDiff As Boolean = False
            ' The counts already match here, so checking each real folder against the stored list
            ' is enough to detect a change.
            For intI As Integer = 0 To lstFolders.Count - 1
                If Not lstXmlFolders.Contains(lstFolders(intI)) Then
                    blnDiff = True
                    Exit For
                End If
            Next
            If blnDiff = True Then
                Return WriteSubdirs(theDirectoryName, sFolders)
            Else
                Return False
            End If
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        Finally
            dsTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored subfolder names joined by "|" with no trailing separator, such as "A|B".
    ''' Without mailtofiledir.xml.gz it lists the folder on disk when UseFileSystemIfNotFound is
    ''' True, and otherwise returns "" with the reason in LastError; "" also results from an empty
    ''' index or a folder with no subfolders.
    ''' </summary>
    Public Function XmlSubdirList(ByVal DirectoryName As String, Optional ByVal UseFileSystemIfNotFound As Boolean = False) As String
        Dim dsTmp As System.Data.DataSet = Nothing
        Dim fiTmp As System.IO.FileInfo = Nothing

        Try
            ResetErr()
            Dim theDirectoryName As String = DirectoryName.Trim()
            If theDirectoryName = "" Then
                _ErrMsg = "BaseDir is empty"
                Return ""
            End If

            ' The trailing backslash makes both the index path and the names cut from
            ' GetDirectories line up with the base.
            If Not theDirectoryName.EndsWith("\") Then theDirectoryName += "\"

            If Not Directory.Exists(theDirectoryName) Then
                _ErrMsg = "Directory does not exist: '" + theDirectoryName + "'"
                Return ""
            End If

            Dim sFolders As String = ""
            fiTmp = New FileInfo(theDirectoryName + "mailtofiledir.xml.gz")

            If fiTmp.Exists = True Then
                dsTmp = EFLibrary.LoadCompressedXml(fiTmp.FullName, _ErrMsg)
                If dsTmp IsNot Nothing AndAlso dsTmp.Tables.Count > 0 Then
                    For Each dr As System.Data.DataRow In dsTmp.Tables(0).Rows
                        sFolders += dr(0).ToString() + "|"
                    Next
                End If
            ElseIf UseFileSystemIfNotFound Then
                For Each sTmp As String In Directory.GetDirectories(theDirectoryName)
                    sFolders += sTmp.Substring(theDirectoryName.Length) + "|"
                Next
            Else
                _ErrMsg = "File does not exist: '" + fiTmp.FullName + "'"
            End If
            If sFolders <> "" Then sFolders = sFolders.Substring(0, sFolders.Length - 1)
            Return sFolders

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return ""
        Finally
            dsTmp = Nothing
            fiTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sets a folder's last-write time. With PublicValues.UpdateLegacyData set, any held writer is
    ''' closed and a fresh MailSave records the date through WriteFolderDate, with SetDateTime as
    ''' fallback when that fails; otherwise SetDateTime is used directly. Finally releases _MailSave
    ''' on every path, so calling this ends a legacy run.
    ''' </summary>
    Public Function WriteFolderDateTime(ByVal DirectoryName As String, ByVal MyDateTime As Date) As Boolean
        Try
            ResetErr()
            If DirectoryName = "" Then
                _ErrMsg = "No DirectoryName argument supplied"
                Return False
            End If

            If Not Directory.Exists(DirectoryName) Then
                _ErrMsg = "Directory not found: '" + DirectoryName + "'"
                Return False
            End If

            'ALEEN gebruiken als flag UpdateLegacyData is true aangezet
            If PublicValues.UpdateLegacyData Then
                If _MailSave IsNot Nothing Then _MailSave.CloseXmlWriter(False)
                _MailSave = New MailSave()
                If _MailSave.WriteFolderDate(DirectoryName, MyDateTime) Then
                    'ok done
                Else
                    _ErrMsg = _MailSave.ErrorMsg
                    ' On this fallback the WriteFolderDate message stays in LastError even when
                    ' SetDateTime succeeds, because SetDateTime never writes LastError.
                    Return SetDateTime(DirectoryName, MyDateTime)
                End If
            Else
                Return SetDateTime(DirectoryName, MyDateTime)
            End If

            Return True

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        Finally
            _MailSave = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The parameters are untyped and therefore Object; ToString and Convert.ToDateTime turn them
    ''' back into a path and a date. Only LastWriteTime is set, and failures go to
    ''' PublicValues.LogError, so the caller sees only False.
    ''' </summary>
    Private Function SetDateTime(ByVal DirectoryName, ByVal MyDateTime) As Boolean
        Try
            Dim diTmp As New System.IO.DirectoryInfo(DirectoryName.ToString)

            With diTmp
                .LastWriteTime = Convert.ToDateTime(MyDateTime)
                .Refresh()
            End With

            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "SetDateTime (Directory=" & DirectoryName & ")")
            Return False
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Opens a legacy run in DirectoryName: any held writer is closed and a new MailSave is bound
    ''' to legacy.m2ftmp there, with a leftover file of that name deleted first. Once
    ''' CreateLegacyXml succeeds, Legacy is set True, which makes LegacyRunning True and keeps the
    ''' writer alive across SaveFileAsXml calls.
    ''' </summary>
    Public Function StartLegacy(ByVal DirectoryName As String) As Boolean
        Dim fiTmp As System.IO.FileInfo = Nothing

        Try
            ResetErr()
            If _MailSave IsNot Nothing Then
                _MailSave.CloseXmlWriter(False)
                _MailSave = Nothing
            End If
            _MailSave = New MailSave()
            _MailSave.LegacyFileName = M2FLib.GoodPath(DirectoryName, True, "\") + "legacy.m2ftmp"
            fiTmp = New System.IO.FileInfo(_MailSave.LegacyFileName)
            If fiTmp.Exists Then
                LogMessage("Legacy file '" & _MailSave.LegacyFileName & "' already exists. Trying to delete it...")
                fiTmp.Delete()
                LogMessage("Legacy file '" & _MailSave.LegacyFileName & "' deleted")
            End If
            fiTmp = Nothing
            If _MailSave.CreateLegacyXml() Then

                LogMessage("Legacy file '" & _MailSave.LegacyFileName & "' created")
                _MailSave.Legacy = True
                Return True
            Else
                ' On failure the writer is closed but stays in _MailSave, and this method has not
                ' set its Legacy flag.
                _ErrMsg = _MailSave.ErrorMsg
                _MailSave.CloseXmlWriter(False)
                Return False
            End If

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        Finally
            fiTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Ends a legacy run. Closing the writer must succeed first; then an existing legacy.m2fxml is
    ''' deleted and legacy.m2ftmp is moved onto that name. A failed move is only logged through
    ''' PublicValues.LogError and the method still returns True, and _MailSave is not released here.
    ''' </summary>
    Public Function StopLegacy() As Boolean
        Dim fiTmp As System.IO.FileInfo = Nothing
        Dim fiNew As System.IO.FileInfo = Nothing
        Try
            If _MailSave Is Nothing Then
                _ErrMsg = "MailSave object Is Nothing"
                Return False
            End If
            If _MailSave.CloseXmlWriter(False) = False Then
                _ErrMsg = _MailSave.ErrorMsg
                Return False
            End If
            fiTmp = New System.IO.FileInfo(_MailSave.LegacyFileName)
            fiNew = New System.IO.FileInfo(M2FLib.GoodPath(fiTmp.DirectoryName, True, "\") + "legacy.m2fxml")
            If fiNew.Exists Then fiNew.Delete()
            Try
                fiTmp.MoveTo(fiNew.FullName)
            Catch exMt As Exception
                PublicValues.LogError("fiTmp.MoveTo (index file probably not updated): " + exMt.Message, -3829)
            End Try
            Thread.Sleep(100)
            fiTmp = Nothing
            fiNew = Nothing
            Return True
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        Finally
            fiTmp = Nothing
            fiNew = Nothing
        End Try

    End Function

    ''' <summary>
    ''' True only while a writer is held whose Legacy flag is set; SaveFileAsXml reads this to
    ''' decide whether to keep the writer.
    ''' </summary>
    Public Function LegacyRunning() As Boolean
        If _MailSave Is Nothing Then Return False
        Return _MailSave.Legacy
    End Function

    ''' <summary>
    ''' Abandons a legacy run without publishing it: the writer is closed, legacy.m2ftmp is deleted
    ''' and _MailSave is always released. With no writer held it returns True at once, and a failed
    ''' close is noted in LastError while still returning True.
    ''' </summary>
    Public Function KillLegacyData() As Boolean
        Dim fiTmp As System.IO.FileInfo = Nothing

        Try
            If _MailSave Is Nothing Then
                LogMessage("_MailSave Is Nothing so cannot closexmlwriter and delete legacyfilename (if they exist)")
                Return True
            End If

            fiTmp = New System.IO.FileInfo(_MailSave.LegacyFileName)

            If _MailSave.CloseXmlWriter(False) = False Then
                _ErrMsg = _MailSave.ErrorMsg
            End If
            If fiTmp.Exists Then fiTmp.Delete()
            Return True

        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        Finally
            _MailSave = Nothing
            fiTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Looks up the message file for pMailID through a file exchange. A request built by
    ''' EFLibrary.CreateDBXml is written under a .m2ftemp name and moved to the request extension
    ''' once complete. The method then waits SleepInMs and polls about every 100 ms for the file
    ''' with the same base name and the answer extension until TimeOutInSecs has passed. From the
    ''' answer it sets pDBRef and pMsgFile, deletes it, and returns True only when pMsgFile is not
    ''' empty.
    ''' </summary>
    Public Function FindMail(ByVal DirectoryName As String, ByVal UserName As String, ByVal TimeOutInSecs As String, Optional ByVal RequestExtension As String = ".m2fdbr", Optional ByVal AnswerExtension As String = ".m2fdba") As Boolean

        Dim theDirectoryName As String = M2FLib.GoodPath(DirectoryName, True, "\")
        Dim dr As String = ""
        Dim uName As String = UserName

        Try

            ' A "LogFindMail" setting equal to "true" in any case switches on
            ' PublicValues.LOGFINDMAIL for this call only; Finally resets it to False.
            Dim doLog As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LogFindMail", "False")
            If doLog.ToLower() = "true" Then
                PublicValues.LOGFINDMAIL = True
            End If
            PublicValues.LogMethod("FindMail", True)
            ResetErr()
            ResetMsg()

            _Flow = ""
            _DBRef = ""

            ' pMsgFile is cleared first because a non-empty value is the success signal at the
            ' end.
            _MsgFile = ""

            If _MailID = "" Then
                _ErrMsg = "MailID not set"
                Return False
            End If

            If _InOut = "" Then
                _ErrMsg = "InOut not set"
                Return False
            End If

            ' An empty user name is replaced so the file name never has an empty segment.
            If uName = "" Then
                uName = "unknown_user"
            End If

            ' The base name is "m2fdb_", the user, "_" and a 17-digit timestamp down to
            ' milliseconds, so user1 gives "m2fdb_user1_" plus those digits; the request and
            ' answer names add RequestExtension and AnswerExtension, ".m2fdbr" and ".m2fdba" by
            ' default.
            Dim SubFullName As String = "m2fdb_" & uName & "_" & Now.ToString("yyyyMMddHHmmssfff")
            If _WatchDirectory = "" Then
                SubFullName = theDirectoryName & SubFullName
            Else
                SubFullName = _WatchDirectory & SubFullName
            End If
            PublicValues.LogValue("BasicFileName", SubFullName)
            Dim REquestFullName As String = SubFullName + RequestExtension
            Dim ANswerFullName As String = SubFullName + AnswerExtension

            Dim TempFullName As String = SubFullName + ".m2ftemp"

            ' CInt throws on a non-numeric TimeOutInSecs; the catch then returns False with the
            ' conversion message.
            Dim lngTimeOut As Integer = CInt(TimeOutInSecs)

            _Flow = "Voor CreateDB;"
            LogMessage("Creating DBXml")
            If EFLibrary.CreateDBXml(TempFullName, _MailID, _Title, _InOut) Then

                Dim blnFound As Boolean = False

                LogMessage("DBXml created")
                _Flow += "na CreateDB;"

                'Eerst RequestFullName opleveren, zodat legacy reader datetime van de eerstvorige file kan overnemen
                System.Threading.Thread.Sleep(10)
                ' Moving the finished temp file means the request name appears only after
                ' CreateDBXml has written the whole file.
                Dim fiDbr As FileInfo = New System.IO.FileInfo(TempFullName)
                fiDbr.MoveTo(REquestFullName)
                fiDbr.Refresh()
                Dim SubDirName As String = fiDbr.DirectoryName
                LogMessage("Before sleep")
                PublicValues.LogValue("_Sleep", _Sleep.ToString)
                System.Threading.Thread.Sleep(_Sleep)
                LogMessage("After sleep")
                Dim StartTime As Date = Now
                Dim sTmp As String = ""
                Dim intI As Integer = 1
                ' Dir returns the file name when it exists and "" otherwise; FileFound is
                ' consulted only when Dir gives nothing and UseSearchFunctions is True.
                dr = Dir(ANswerFullName)
                _Flow += "dr=" & dr & ";"
                If dr <> "" Then
                    blnFound = True
                Else
                    If m_UseSearchFunctions Then
                        LogMessage("Before FileFound")
                        blnFound = EFLibrary.FileFound(ANswerFullName, sTmp)
                        LogMessage("After FileFound")
                        _Flow += sTmp
                    End If
                End If
                _Flow += "Before loop (" & Now.ToString("hh.mm.ss") & ");$ "

                While blnFound = False
                    LogMessage("Do While " & intI.ToString)

                    ' DateDiff counts whole-second boundaries: with "5" the loop stops once five
                    ' boundaries have passed since StartTime, after roughly 50 polls; with "0" it
                    ' leaves on the first pass, so only the check before the loop counts.
                    If DateDiff(DateInterval.Second, StartTime, Now) >= lngTimeOut Then Exit While  'Tijd overschreden, dan eruit
                    Thread.Sleep(100)

                    dr = Dir(ANswerFullName)
                    _Flow += "dr(" & intI.ToString & ")=" & dr & ";"
                    intI += 1
                    If dr <> "" Then
                        blnFound = True
                    Else
                        If m_UseSearchFunctions Then
                            blnFound = EFLibrary.FileFound(ANswerFullName, sTmp)
                            _Flow += "x0431=" + sTmp + ";"
                        End If
                    End If
                End While

                LogMessage("After Do While")

                _Flow += " $After loop (" & Now.ToString("hh.mm.ss") & ");"

                If blnFound = True Then
                    _Flow += "before Using (" & Now.ToString("hh.mm.ss") & ");"
                    LogMessage("Before Sleep(10) and GetRdr")
                    System.Threading.Thread.Sleep(10)
                    ' GetXmlValuesXRdr sets pDBRef and pMsgFile and returns "" on success or its
                    ' error text, which replaces LastError here.
                    _ErrMsg = GetXmlValuesXRdr(ANswerFullName)
                    LogMessage("After Sleep(10) and GetRdr")

                    _Flow += "after Using (" & Now.ToString("hh.mm.ss") & ");"

                    'End Using, dus Reader nu gesloten en kan answer file verwijderd worden
                    LogMessage("TryDelete answer file")
                    ' The reader has closed the answer by now; a failed delete only sets LastError
                    ' and does not change the result when pMsgFile was read.
                    TryDelete(ANswerFullName)

                    If _MsgFile = "" = False Then
                        Return True
                    Else
                        ' When reading gave no error but still no pMsgFile, LastError stays empty
                        ' and the method returns False.
                        If _ErrMsg <> "" Then
                            _ErrMsg = "Iets fout gegaan met lezen xml: _MsgFile is leeg! ErrMsg: " & _ErrMsg
                        End If
                        Return False
                    End If
                Else
                    _ErrMsg = "File not found after " + TimeOutInSecs + " second(s): " + ANswerFullName
                    _DBRef = ""
                    Return False
                End If
            Else
                _ErrMsg = "Error creating file: " + REquestFullName
                _DBRef = ""
                Return False
            End If

        Catch ex As Exception
            _ErrMsg = ex.Message
            _DBRef = ""
            Return False
        Finally
            PublicValues.LogMethod("FindMail", False)
            PublicValues.LOGFINDMAIL = False
        End Try

    End Function

    ''' <summary>
    ''' Wait in milliseconds between publishing the request and the first answer check in FindMail,
    ''' 10 by default; SleepInMs exposes it as text, and its setter throws on text CInt cannot
    ''' convert.
    ''' </summary>
    Private _Sleep As Integer = 10
    Public Property SleepInMs As String
        Get
            Return _Sleep.ToString
        End Get
        Set(ByVal value As String)
            _Sleep = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Shows a message box and returns the chosen button's MsgBoxResult value as a Byte; Buttons
    ''' takes MsgBoxStyle values as an integer.
    ''' </summary>
    Public Function MsgBoxNET(ByVal Prompt As String, Optional ByVal Buttons As Integer = MsgBoxStyle.OkOnly, Optional ByVal Title As String = "") As Byte
        Return CByte(MsgBox(Prompt, Buttons, Title))
    End Function

    ''' <summary>
    ''' Reads a value under HKEY_CURRENT_USER. A missing value yields DefaultValue through GetValue;
    ''' a missing key makes OpenSubKey return Nothing, the call on it throws, and the catch also
    ''' returns DefaultValue. The LocalMachine and ClassesRoot readers below work the same way,
    ''' except that their catch returns "" instead.
    ''' </summary>
    Public Function GetCUKeyValue(ByVal KeyPath As String, ByVal KeyName As String, Optional ByVal DefaultValue As String = "") As String

        Try
            Dim sValue As String = ""
            Using RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath)
                sValue = RegKey.GetValue(KeyName, DefaultValue).ToString
            End Using
            Return sValue
        Catch ex As Exception
            Return DefaultValue
        End Try

    End Function

    Public Function GetLMKeyValue(ByVal KeyPath As String, ByVal KeyName As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Dim sValue As String = ""
            Using RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
                sValue = RegKey.GetValue(KeyName, DefaultValue).ToString
            End Using
            Return sValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function GetCRKeyValue(ByVal KeyPath As String, ByVal KeyName As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Dim sValue As String = ""
            Using RegKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(KeyPath)
                sValue = RegKey.GetValue(KeyName, DefaultValue).ToString
            End Using
            Return sValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes a string value under an existing HKEY_CURRENT_USER key opened for writing; OpenSubKey
    ''' creates no keys, so a missing key or missing rights end in the catch and False.
    ''' SetHKLMRegistryValue does the same under HKEY_LOCAL_MACHINE.
    ''' </summary>
    Public Function SetCUKeyValue(ByVal KeyPAth As String, ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Try
            Using RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPAth, True)
                RegKey.SetValue(KeyName, KeyValue)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function SetHKLMRegistryValue(ByVal Path As String, ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Try
            Using RegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(Path, True)
                RegKey.SetValue(KeyName, KeyValue)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A trailing backslash is added before Directory.Exists; errors go to LastError, which this
    ''' method does not clear first.
    ''' </summary>
    Public Function IsAFolder(ByVal SubDirectory As String) As Boolean
        Try
            Dim sTmp As String = SubDirectory
            If Not sTmp.EndsWith("\"c) Then sTmp += "\"c
            Return System.IO.Directory.Exists(sTmp)
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the files matching FileMask as full paths joined by "|", for example
    ''' "C:\m\a.msg|C:\m\b.msg", or "" when none match or on error.
    ''' </summary>
    Public Function GetFileList(ByVal SubDirectory As String, ByVal FileMask As String) As String
        Try
            Dim sTmp As String = SubDirectory
            Dim sFiles As String = ""
            If Not sTmp.EndsWith("\"c) Then sTmp += "\"c
            For Each sFile As String In System.IO.Directory.GetFiles(sTmp, FileMask)
                ' The path as Windows writes it, one "\" between folder and name (Mono joins with "/").
                sFiles += sTmp + System.IO.Path.GetFileName(sFile) + "|"
            Next
            If sFiles.Length > 0 AndAlso sFiles.EndsWith("|"c) Then sFiles = sFiles.Substring(0, sFiles.Length - 1)
            Return sFiles
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Works like GetFileList, for direct subfolders only.
    ''' </summary>
    Public Function GetDirectoryList(ByVal SubDirectory As String) As String
        Try
            Dim sTmp As String = SubDirectory
            Dim sDirectories As String = ""
            If Not sTmp.EndsWith("\"c) Then sTmp += "\"c
            For Each sFile As String In System.IO.Directory.GetDirectories(sTmp, "*.*", SearchOption.TopDirectoryOnly)
                sDirectories += sTmp + System.IO.Path.GetFileName(sFile) + "|"
            Next
            If sDirectories.Length > 0 AndAlso sDirectories.EndsWith("|"c) Then sDirectories = sDirectories.Substring(0, sDirectories.Length - 1)
            Return sDirectories
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Deletes matching files in the top folder only. A missing folder counts as success, and each
    ''' failed delete is only recorded in LastError by TryDelete, so the result is True unless
    ''' listing the folder throws. No return type is declared, so the result is typed Object and
    ''' holds a Boolean.
    ''' </summary>
    Public Function DeleteFiles(ByVal SubDirectory As String, ByVal FileMask As String)
        Try
            ResetErr()
            ResetMsg()

            Dim sTmp As String = SubDirectory
            If Not sTmp.EndsWith("\"c) Then sTmp += "\"c
            If Not Directory.Exists(sTmp) Then
                Return True
            End If

            For Each sFile As String In System.IO.Directory.GetFiles(sTmp, FileMask, SearchOption.TopDirectoryOnly)
                TryDelete(sFile)
            Next
            Return True
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the user's Documents folder, or "" when it cannot be resolved.
    ''' </summary>
    Public Function MyDocs() As String
        Try
            Return FileIO.SpecialDirectories.MyDocuments
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Property UseSearchFunctions As Boolean
        Get
            Return m_UseSearchFunctions
        End Get
        Set(value As Boolean)
            m_UseSearchFunctions = value
        End Set
    End Property

#Region "Update v6.4.0"
    ''' <summary>
    ''' Cached mi_MsgFile values from the last Index2FileList, each followed by "&lt;";
    ''' InIndexFileList searches it and ResetFileList empties it.
    ''' </summary>
    Private _FileList As String = New String(String.Empty)

    ''' <summary>
    ''' Loads mailtofileindex.xml.gz and caches every row's mi_MsgFile in _FileList, so two rows
    ''' give "C:\m\a.msg&lt;C:\m\b.msg&lt;". A missing index returns True with LastMessage set and
    ''' leaves the earlier list untouched; a load failure returns False; an index with no tables
    ''' empties the list.
    ''' </summary>
    Public Function Index2FileList(ByVal DirectoryName As String) As Boolean
        Dim fiTmp As System.IO.FileInfo = Nothing
        Dim dsTmp As System.Data.DataSet = Nothing
        Dim dtMailToFile As System.Data.DataTable = Nothing

        Try
            ResetErr()
            ResetMsg()

            Dim IndexFullName As String = M2FLib.GoodPath(DirectoryName, True, "\") + "mailtofileindex.xml.gz"
            Dim msg As String = New String(String.Empty)

            fiTmp = New System.IO.FileInfo(IndexFullName)
            If fiTmp.Exists = False Then
                _LastMsg = "Indexfile not found in '" + DirectoryName + "'"
                Return True
            End If

            dsTmp = EFLibrary.LoadCompressedXml(fiTmp.FullName, msg)
            If dsTmp Is Nothing Then
                _ErrMsg = "Exception in LoadCompressedXml (" + fiTmp.FullName + "): " + msg
                Return False
            End If
            If dsTmp.Tables.Count = 0 Then
                _FileList = ""
                Return True
            End If

            dtMailToFile = dsTmp.Tables(0)
            _FileList = ""
            For intI As Integer = 0 To dtMailToFile.Rows.Count - 1
                _FileList += dtMailToFile.Rows(intI).Item("mi_MsgFile").ToString + _FLChar
            Next

            Return True

        Catch ex As Exception
            _ErrMsg = "Index2FileList: " + ex.Message
            Return False
        Finally
            fiTmp = Nothing
            dtMailToFile = Nothing
            dsTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Case-insensitive test whether MsgFullName followed by the separator occurs in the cached
    ''' list; the separator stops a name from matching a longer entry that merely starts with it, as
    ''' "C:\m\a.m" against "C:\m\a.msg&lt;". An empty cache always gives False.
    ''' </summary>
    Public Function InIndexFileList(ByVal MsgFullName As String) As Boolean
        Try
            If _FileList = "" Then
                Return False
            End If

            Return _FileList.ToLower.Contains(MsgFullName.ToLower + _FLChar)

        Catch ex As Exception
            _ErrMsg = "InIndexFileList: " + ex.Message
            Return False
        End Try

    End Function

    Public Sub ResetFileList()

        Try
            _FileList = ""
        Catch ex As Exception
            _ErrMsg = "ResetFileList: " + ex.Message
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Line-based reader for an answer file: the text between "&lt;mi_DBRef&gt;" and the next
    ''' "&lt;" becomes DBRef, likewise for mi_MsgFile, after which reading stops. Example:
    ''' "&lt;mi_MsgFile&gt;C:\m\a.msg&lt;/mi_MsgFile&gt;" leaves "C:\m\a.msg&lt;/mi_MsgFile&gt;"
    ''' after the tag, and the "&lt;" at index 10 cuts it to "C:\m\a.msg". Because sTmp is cut after
    ''' the DBRef tag, a mi_MsgFile later on the same line is still found.
    ''' </summary>
    Private Function GetXmlValues(ByVal XmlFile As String, ByRef DBRef As String, ByRef MsgFile As String) As String
        Dim srTmp As StreamReader = Nothing

        Try
            srTmp = New StreamReader(XmlFile)
            While srTmp.Peek() >= 0
                Dim sTmp As String = srTmp.ReadLine()

                Dim sStartPos As String = "<mi_DBRef>"
                If sTmp.Contains(sStartPos) Then
                    sTmp = sTmp.Substring(sTmp.IndexOf(sStartPos) + sStartPos.Length)
                    DBRef = sTmp.Substring(0, sTmp.IndexOf(_FLChar))
                End If

                sStartPos = "<mi_MsgFile>"
                If sTmp.Contains(sStartPos) Then
                    sTmp = sTmp.Substring(sTmp.IndexOf(sStartPos) + sStartPos.Length)
                    MsgFile = sTmp.Substring(0, sTmp.IndexOf(_FLChar))
                    Exit While
                End If
            End While

            Return ""
        Catch ex As Exception
            Return "GetXmlValues: " + ex.Message
        Finally
            If Not srTmp Is Nothing Then
                srTmp.Close()
                srTmp = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' XmlReader version used by FindMail: it moves to the first mi_DBRef element, takes its text,
    ''' then reads forward to the next node named mi_MsgFile and takes its text. Without a mi_DBRef
    ''' neither value is set, which leaves pMsgFile empty and makes FindMail fail. The Using block
    ''' closes the file before FindMail deletes it.
    ''' </summary>
    Private Function GetXmlValuesXRdr(ByVal FullName As String) As String
        Try
            Using rdr As XmlReader = XmlReader.Create(FullName)
                If rdr.ReadToDescendant("mi_DBRef") Then
                    _DBRef = rdr.ReadString()
                    While rdr.Read()
                        If rdr.Name = "mi_MsgFile" Then
                            _MsgFile = rdr.ReadString()
                            Exit While
                        End If
                    End While
                End If
            End Using
            Return ""
        Catch ex As Exception
            Return "GetXmlValuesXRdr: " + ex.Message
        End Try
    End Function

    ''' <summary>
    ''' FileInfo.Delete does not throw for a missing file, so only real failures, such as access
    ''' problems, return False with the text in LastError.
    ''' </summary>
    Private Function TryDelete(ByVal FullName As String) As Boolean
        Try
            Dim fiTmp As System.IO.FileInfo = New System.IO.FileInfo(FullName)
            fiTmp.Delete()
            fiTmp.Refresh()
            Return True
        Catch ex As Exception
            _ErrMsg = "Error trying to delete: " + ex.Message
            Return False
        Finally
        End Try
    End Function

    Private Sub ResetErr()
        _ErrMsg = ""
    End Sub

    Private Sub ResetMsg()
        _LastMsg = ""
    End Sub

    ''' <summary>
    ''' Copies all mail fields from a DSO21Properties.PropertiesToUpdate object; GP_FullName wins
    ''' for pMsgFile, and FullName is used only when it is empty. Exceptions are swallowed, so
    ''' fields assigned before a failure keep their new values and the rest keep their old ones.
    ''' </summary>
    Friend Sub LoadProps(ByVal Props As DSO21Properties.PropertiesToUpdate, Optional ByVal FullName As String = "")
        Try
            _MsgFile = Props.GP_FullName
            If _MsgFile = "" Then
                _MsgFile = FullName
            End If
            _SaveAsName = Props.GP_DestinationName
            _MailID = Props.CP_MailID
            _Title = Props.DP_Title
            _Subject = Props.DP_Subject
            _From = Props.CP_From
            _To = Props.CP_To
            _CC = Props.CP_CC
            _BCC = Props.CP_BCC
            _MailToFile = Props.CP_MailToFile
            _InOut = Props.CP_InOut
            _OutlookVersion = Props.CP_OutlookVersion
            _WindowsVersion = Props.CP_WindowsVersion
            _Attachments = Props.CP_Attachments
            _DBRef = Props.CP_DBRef
            _Database = Props.CP_Database
            _Body = Props.CP_FullBody
            _InternalID = Props.CP_InternalID
            _Location = Props.CP_Location

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the name/value list that MailSave.AddProperties writes, in this fixed order.
    ''' Free-text fields pass through RemoveUnwantedControlChars, while paths, versions, DBRef and
    ''' Database go in unchanged, and mi_Conversation takes pInternalID. On an exception an empty
    ''' list is returned with the reason in LastError; clearing lstValues in Finally does not affect
    ''' a list already returned.
    ''' </summary>
    Private Function MakeProplist() As List(Of EFLibrary.Values)

        Dim lstValues As New List(Of EFLibrary.Values)

        Try

            lstValues.Add(New EFLibrary.Values("mi_MsgFile", _MsgFile))
            lstValues.Add(New EFLibrary.Values("mi_MailID", RemoveUnwantedControlChars(_MailID)))
            lstValues.Add(New EFLibrary.Values("mi_Title", RemoveUnwantedControlChars(_Title)))
            lstValues.Add(New EFLibrary.Values("mi_Subject", RemoveUnwantedControlChars(_Subject)))
            lstValues.Add(New EFLibrary.Values("mi_From", RemoveUnwantedControlChars(_From)))
            lstValues.Add(New EFLibrary.Values("mi_To", RemoveUnwantedControlChars(_To)))
            lstValues.Add(New EFLibrary.Values("mi_CC", RemoveUnwantedControlChars(_CC)))
            lstValues.Add(New EFLibrary.Values("mi_BCC", RemoveUnwantedControlChars(_BCC)))
            lstValues.Add(New EFLibrary.Values("mi_MailToFile", _MailToFile))
            lstValues.Add(New EFLibrary.Values("mi_InOut", _InOut))
            lstValues.Add(New EFLibrary.Values("mi_OutlookVersion", _OutlookVersion))
            lstValues.Add(New EFLibrary.Values("mi_WindowsVersion", _WindowsVersion))
            lstValues.Add(New EFLibrary.Values("mi_Attachments", RemoveUnwantedControlChars(_Attachments)))
            lstValues.Add(New EFLibrary.Values("mi_DBRef", _DBRef))
            lstValues.Add(New EFLibrary.Values("mi_Database", _Database))

            lstValues.Add(New EFLibrary.Values("mi_Body", RemoveUnwantedControlChars(_Body)))

            lstValues.Add(New EFLibrary.Values("mi_Conversation", _InternalID))

            Return lstValues

        Catch ex As Exception
            _ErrMsg = "MakeProplist: " + ex.Message
            Return New List(Of EFLibrary.Values)
        Finally
            lstValues = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Strips characters 0 to 31 except line feed (10) and carriage return (13), so line breaks
    ''' survive, plus the character Chr(&amp;H95). Example: "a" &amp; Chr(9) &amp; "b" &amp; vbCrLf
    ''' becomes "ab" &amp; vbCrLf. Empty input returns "" at once, and on an exception the input
    ''' comes back unchanged.
    ''' </summary>
    Private Function RemoveUnwantedControlChars(ByVal Input As String) As String
        If Input = "" Then
            Return ""
        End If
        Try
            Dim sTmp As String = Input
            For ix As Integer = 0 To 31
                If Not ix = 10 And Not ix = 13 Then
                    sTmp = sTmp.Replace(Chr(ix), "")
                End If
            Next
            sTmp = sTmp.Replace(Chr(&H95), "")
            Return sTmp
        Catch ex As Exception
            Return Input
        End Try

    End Function

    ''' <summary>
    ''' Writes MsgFullName as UTF-8 into a new hidden file named deleted.m2ftmp plus a numbered
    ''' suffix, built from the folder part of MsgFullName, and RenameToXml then gives it an .m2fxml
    ''' name: "deleted.m2ftmp_1" when free becomes "deleted.m2fxml_1". Failures only set LastError.
    ''' </summary>
    Private Sub RemoveFromXml(ByVal MsgFullName As String)
        Dim fiTmp As FileInfo = Nothing

        Try

            Dim WorkDir As String = MsgFullName.Substring(0, MsgFullName.LastIndexOf("\"))
            fiTmp = New FileInfo(NextFile(M2FLib.GoodPath(WorkDir, True, "\") + "deleted.m2ftmp"))
            Using fs As FileStream = fiTmp.OpenWrite()
                Dim info As Byte() = New UTF8Encoding().GetBytes(MsgFullName)
                fs.Write(info, 0, info.Length)
            End Using
            fiTmp.Attributes = fiTmp.Attributes Or FileAttributes.Hidden

            RenameToXml(fiTmp)

        Catch ex As Exception
            _ErrMsg = "RemoveFromXml: " + ex.Message
        Finally
            fiTmp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first free name of the form FullName + "_" + n, counting from 1; a suffix is
    ''' always added, so a free FullName still becomes FullName_1. With "x.m2fxml_1" taken and
    ''' "x.m2fxml_2" free, "x.m2fxml" gives "x.m2fxml_2". On an error FullName itself is returned.
    ''' </summary>
    Friend Function NextFile(ByVal FullName As String) As String
        Dim fiTmp As FileInfo = Nothing
        Dim intI As Integer = 1

        Try
            fiTmp = New FileInfo(FullName + "_" + intI.ToString)
            While fiTmp.Exists
                intI += 1
                fiTmp = Nothing
                fiTmp = New FileInfo(FullName + "_" + intI.ToString)
            End While
            Return fiTmp.FullName
        Catch ex As Exception
            _ErrMsg = "NextFile: " + ex.Message
            Return FullName
        Finally
            fiTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Replaces everything after the last dot of the full path with "m2fxml" and adds a free
    ''' numbered suffix from NextFile, so "C:\m\deleted.m2ftmp_1" becomes "C:\m\deleted.m2fxml_1" or
    ''' the next free number; the old suffix goes with the old extension.
    ''' </summary>
    Private Sub RenameToXml(ByRef xmlFile As FileInfo)
        Dim sNewName As String = ""

        Try

            sNewName = NextFile(xmlFile.FullName.Substring(0, xmlFile.FullName.LastIndexOf(".") + 1) + "m2fxml")
            xmlFile.MoveTo(sNewName)

        Catch ex As Exception
            _ErrMsg = "RenameToXml: " + ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Reports whether the index holds an empty value: it returns True as soon as any row has "" in
    ''' any field of FieldList, a DBNull counting as "". False covers everything else: no empty
    ''' value, a missing index (note in LastMessage), a load failure or an unknown column (reason in
    ''' LastError).
    ''' </summary>
    Public Function GetFieldValueList(ByVal DirectoryName As String, ByVal FieldList As List(Of String), ByVal Separator As String) As Boolean

        Dim fiTmp As System.IO.FileInfo = Nothing
        Dim dsTmp As System.Data.DataSet = Nothing
        Dim dtMailToFile As System.Data.DataTable = Nothing

        Try
            ResetErr()
            ResetMsg()

            Dim IndexFullName As String = M2FLib.GoodPath(DirectoryName, True, "\") + "mailtofileindex.xml.gz"
            Dim msg As String = New String(String.Empty)
            Dim FieldValue As String = New String(String.Empty)

            If Separator = "" Then
                Separator = _FLChar
            End If

            fiTmp = New System.IO.FileInfo(IndexFullName)
            If fiTmp.Exists = False Then
                _LastMsg = "Indexfile not found in '" + DirectoryName + "'"
                Return False
            End If

            dsTmp = EFLibrary.LoadCompressedXml(fiTmp.FullName, msg)
            If dsTmp Is Nothing Then
                _ErrMsg = "Exception in LoadCompressedXml (" + fiTmp.FullName + "): " + msg
                Return False
            End If
            If dsTmp.Tables.Count = 0 Then
                Return False
            End If

            dtMailToFile = dsTmp.Tables(0)
            For intI As Integer = 0 To dtMailToFile.Rows.Count - 1
                For intC As Integer = 0 To FieldList.Count - 1
                    If dtMailToFile.Rows(intI)(FieldList(intC)).ToString() = "" Then
                        Return True
                    End If
                Next
            Next

            Return False

        Catch ex As Exception
            _ErrMsg = "GetFieldValueList: " + ex.Message
            Return False
        Finally
            fiTmp = Nothing
            dtMailToFile = Nothing
            dsTmp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns one field of every index row, each followed by Separator ("&lt;" when none is
    ''' given), so the result ends with a separator, as "a.msg&lt;b.msg&lt;". mi_MsgFile is reduced
    ''' to the bare file name by OnlyFileName. EmptyValues becomes True when any value is "" but is
    ''' never reset to False, so a caller must start it at False. A missing index returns "" with
    ''' LastMessage set; failures return "" with LastError set.
    ''' </summary>
    Public Function GetFieldValueList(ByVal DirectoryName As String, ByVal FieldName As String, Optional ByVal Separator As String = "", Optional ByRef EmptyValues As Boolean = False) As String

        Dim fiTmp As System.IO.FileInfo = Nothing
        Dim dsTmp As System.Data.DataSet = Nothing
        Dim dtMailToFile As System.Data.DataTable = Nothing

        Try
            ResetErr()
            ResetMsg()

            Dim IndexFullName As String = M2FLib.GoodPath(DirectoryName, True, "\") + "mailtofileindex.xml.gz"
            Dim msg As String = New String(String.Empty)
            Dim FieldValue As String = New String(String.Empty)
            Dim ReturnValue As String = New String(String.Empty)

            If Separator = "" Then
                Separator = _FLChar
            End If

            fiTmp = New System.IO.FileInfo(IndexFullName)
            If fiTmp.Exists = False Then
                _LastMsg = "Indexfile not found in '" + DirectoryName + "'"
                Return ""
            End If

            dsTmp = EFLibrary.LoadCompressedXml(fiTmp.FullName, msg)
            If dsTmp Is Nothing Then
                _ErrMsg = "Exception in LoadCompressedXml (" + fiTmp.FullName + "): " + msg
                Return ""
            End If
            If dsTmp.Tables.Count = 0 Then
                Return ""
            End If

            dtMailToFile = dsTmp.Tables(0)
            ReturnValue = ""
            For intI As Integer = 0 To dtMailToFile.Rows.Count - 1
                If FieldName = "mi_MsgFile" Then
                    FieldValue = OnlyFileName(dtMailToFile.Rows(intI).Item("mi_MsgFile").ToString)
                Else
                    FieldValue = dtMailToFile.Rows(intI).Item(FieldName).ToString
                End If
                ReturnValue += FieldValue + Separator
                If FieldValue = "" Then
                    EmptyValues = True
                End If
            Next

            Return ReturnValue

        Catch ex As Exception
            _ErrMsg = "GetFieldValueList: " + ex.Message
            Return ""
        Finally
            fiTmp = Nothing
            dtMailToFile = Nothing
            dsTmp = Nothing
        End Try

    End Function

    Public ReadOnly Property Separator() As String
        Get
            Return _FLChar
        End Get
    End Property

    ''' <summary>
    ''' Returns the text after the last backslash, or after the last slash when there is no
    ''' backslash, or the whole input when neither occurs. InStrRev is 1-based, so using its result
    ''' as a 0-based Substring start skips the separator: "C:\m\a.msg" gives position 5 and "a.msg".
    ''' </summary>
    Private Function OnlyFileName(ByVal FullName As String) As String
        Try
            Dim ipos As Integer = InStrRev(FullName, "\")
            If ipos = 0 Then
                ipos = InStrRev(FullName, "/")
            End If
            If ipos = 0 Then
                Return FullName
            End If
            Return FullName.Substring(ipos)

        Catch ex As Exception
            _ErrMsg = "OnlyFileName: " + ex.Message
            Return FullName
        End Try
    End Function

End Class
