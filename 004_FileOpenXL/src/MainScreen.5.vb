' Runs the message grid's file commands: copying or moving the selected message files to a chosen
' folder, renaming a message by a new subject, and deleting the selected files. It also logs the
' current search criteria and fills the folder tree with drives. Each command reads file paths
' from the mi_MsgFile cell of the selected dgvMsgData rows, works on disk, then updates the
' _DSList store and removes grid rows. Row changes are bracketed by GetDataGridViewIndexes and
' SetDataGridViewIndexes. Several methods append a letter to an ErrLocation string at each branch
' and log it on exit, so the trace shows the path taken.
Imports FileOpenXL.Library
Imports FileOpenXL.INIRegistryLib.RegType
Imports FileOpenXL.TreeViewMS
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Threading

Partial Public Class MainScreen
    Inherits Form
    ''' <summary>
    ''' Search object whose Criteria LogCriteria writes to the log.
    ''' </summary>
    Friend _Search As Search
    ''' <summary>
    ''' Its font is copied to the tree in LoadDrives, so the tree text matches this label.
    ''' </summary>
    Friend WithEvents ToolStripLabel1 As ToolStripLabel

    ''' <summary>
    ''' Copies (CopyMsg True) or moves (False) every selected message file to a folder the user
    ''' picks. The first selected row sets the starting folder and the folder check. Then each row's
    ''' file is handled on its own, its _DSList entry is updated, moved rows are dropped from the
    ''' grid, and counts go to the log.
    ''' </summary>
    Private Sub RunFileEditCommand(CopyMsg As Boolean)
        Dim mS2 As IO.FileInfo
        Dim mS2new As IO.FileInfo
        Dim MsgFolder1 As String
        Dim MsgFolder2 As String
        Dim DeleteOriginal As Boolean
        Dim ClassicFolderBrowser As Boolean = False
        Dim CheckSave As CheckXml
        ' Gathers one letter per branch passed, logged in the Finally. A copy with the newer
        ' dialog, no search results and one good file ends as "abefijoqrst".
        Dim ErrLocation As String = "a"
        Try
            Logger.MethodTrace("RunFileEditCommand", True)
            If CopyMsg Then
                ErrLocation &= "b"
                Logger.Log("COPY")
            Else
                ErrLocation &= "c"
                Logger.Log("MOVE")
            End If
            _Interrupt = False
            Logger.Value("_Interrupt (FileEdit)", "False")

            ' When this check fails, the loop below shows the classic fldBrowser dialog instead of
            ' BrowseFolder.
            If Not CheckFolderBrowser(False) Then
                ErrLocation &= "d"
                ClassicFolderBrowser = True
                Logger.Log("Check=False, use OLD folderbrowser")
            End If

            Cursor = Cursors.WaitCursor
            ErrLocation &= "e"
            ' At least one row must be selected. SelectedRows(0) throws otherwise, and the outer
            ' Catch only logs the error.
            mS2 = New IO.FileInfo(GetUserMappedFileName(dgvMsgData.SelectedRows(0).Cells("mi_MsgFile").FormattedValue.ToString))  'original

            MsgFolder1 = mS2.DirectoryName
            ErrLocation &= "f"
            ' Search results can list files from several folders, so only the folder's existence
            ' is tested. A normal folder view goes through CheckDirectory with the file's full
            ' path instead.
            Dim HasSearchResult As Boolean = HasSearchResults()
            If HasSearchResult Then
                ErrLocation &= "g"
                If Not LocalNetwork.foDirectoryExists(MsgFolder1) Then
                    ErrLocation &= "h[MsgBox]"
                    MessageBox.Show(My.Resources.DirNotFound & vbCrLf & MsgFolder1, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                ErrLocation &= "i"
                If Not CheckDirectory(mS2.FullName) Then
                    Exit Sub
                End If
            End If

            Dim MsgText As String
            Dim SelectedFolder As String

            ' With search results, the dialog starts at the folder of the tree's selected node
            ' rather than the first file's folder.
            If HasSearchResult Then
                Dim tvN = tv.SelectedNode
                Dim Folder As String = GetNodePath(tvN)
                tv.SelectedNode = tvN
                MsgFolder1 = Folder
            End If

            If CopyMsg Then
                ErrLocation &= "j"
                ' The menu caption becomes the dialog text with its mnemonic marker removed, e.g.
                ' "&Copy" gives "Copy:".
                MsgText = Replace(tsmiCopy.Text, "&", "") & ":"
            Else
                ErrLocation &= "k"
                MsgText = Replace(tsmiMove.Text, "&", "") & ":"
            End If
            ' Repeats the dialog until a usable folder is picked. An empty choice (cancel) leaves
            ' the command before any file is touched.
            Do
                Cursor = Cursors.Default
                If ClassicFolderBrowser Then
                    ErrLocation &= "l"
                    With fldBrowser
                        .SelectedPath = MsgFolder1
                        .Description = MsgText
                        If .ShowDialog = DialogResult.OK Then
                            ErrLocation &= "m"
                            SelectedFolder = .SelectedPath
                        Else
                            ErrLocation &= "n"
                            SelectedFolder = ""
                        End If
                    End With
                Else
                    ErrLocation &= "o"
                    SelectedFolder = BrowseFolder(Me, fldBrowser, MsgFolder1, MsgText)
                End If
                If SelectedFolder = "" Then Exit Sub
                ' Compares source and target case-insensitively after GetDir. Without search
                ' results, picking the source folder again shows OtherFolder and asks again. With
                ' search results any folder is accepted, because rows may come from other folders.
                If GetDir(MsgFolder1.ToLower, True).ToLower = GetDir(SelectedFolder, True).ToLower And Not HasSearchResult Then
                    ErrLocation &= "p[MsgBox]"
                    MessageBox.Show(My.Resources.OtherFolder, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    Exit Do
                End If
            Loop
            ErrLocation &= "q"
            MsgFolder2 = SelectedFolder

            Dim MovedOrCopied As Integer = 0
            Dim FailedFilesText As String = ""
            Dim FailedFiles As Integer = 0
            Dim FailedFilesList As New List(Of String)
            ' Used only for the log line, e.g. "3 files from 'C:\A' to 'D:\B'".
            Dim NumberSelected As String = dgvMsgData.SelectedRows.Count.ToString & " files from '" & MsgFolder1 & "' to '" & MsgFolder2 & "'"
            Dim RowCountInitial As Integer
            Dim rowsToRemove As List(Of Integer)
            Dim udrNey As DataRow
            RowCountInitial = dgvMsgData.Rows.Count
            rowsToRemove = New List(Of Integer)
            udrNey = Nothing
            Cursor = Cursors.WaitCursor
            Application.DoEvents()
            If CopyMsg Then
                Logger.Log("Copying " & NumberSelected)
            Else
                Logger.Log("Moving " & NumberSelected)
            End If
            GetDataGridViewIndexes()
            Dim udr() As Object = Nothing
            ' The source is rebuilt from each row because search rows can sit in different
            ' folders. MsgFolder1 is overwritten each time, so after the loop it holds the last
            ' row's folder, and the refresh test below uses that.
            For Each SelRow As DataGridViewRow In dgvMsgData.SelectedRows
                ErrLocation &= "r"
                mS2 = New IO.FileInfo(GetUserMappedFileName(SelRow.Cells("mi_MsgFile").FormattedValue.ToString)) 'original
                MsgFolder1 = mS2.DirectoryName
                If mS2.Exists Then
                    ErrLocation &= "s"
                    Dim MoveOK As Boolean = True
                    'take the file's lock (fails while another program holds it), leaving its content, so Outlook doesn't reopen.
                    Try
                        mS2.Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()
                    Catch ex As Exception
                    End Try
                    Try
                        If CopyMsg Then
                            ' A found row's file can already be in the target; copied onto itself
                            ' it would be emptied, so it stays as it is.
                            mS2new = New IO.FileInfo(GetDir(MsgFolder2, True) & mS2.Name)
                            If mS2new.FullName.ToLower <> mS2.FullName.ToLower Then mS2new = mS2.CopyTo(mS2new.FullName, True)
                        Else
                            Dim mS2newFullName As String = GetDir(MsgFolder2, True) & mS2.Name
                            mS2new = New IO.FileInfo(mS2newFullName)
                            ' In .NET Framework, MoveTo fails when the destination exists. A
                            ' same-named file in the target is therefore made writable and deleted
                            ' first, so a move overwrites just as CopyTo(..., True) does. A found
                            ' row's file can already be in the target: it is the source and stays.
                            If mS2new.Exists And mS2new.FullName.ToLower <> mS2.FullName.ToLower Then
                                mS2new.IsReadOnly = False
                                mS2new.Delete()
                            End If
                            ' FileInfo.MoveTo repoints mS2 to the new path. That is why the old
                            ' folder is taken from MsgFolder1, captured before the move, and a
                            ' fresh FileInfo describes the destination.
                            mS2.MoveTo(mS2newFullName)
                            mS2new = Nothing
                            mS2new = New IO.FileInfo(mS2newFullName)
                        End If
                    Catch ex As Exception
                        ' A failed copy or move is only logged and counted. The row stays in the
                        ' grid and _DSList is left as it was.
                        Logger.Error_("RunFileEditCommand " & IIf(CopyMsg, "Coping", "Moving"), ex.Message)
                        MoveOK = False
                        mS2new = Nothing
                    End Try
                    If MoveOK Then
                        ErrLocation &= "t"
                        ' Waits 100 ms after every file handled successfully, so 50 files add
                        ' about 5 seconds.
                        Threading.Thread.Sleep(100)
                        If Not pSaveAsXml Then CheckSave = CheckXml.NotXml
                        If pSaveAsXml Then
                            XmlLibrary.SaveAsXml(SelRow, MsgFolder2, CheckSave)
                        End If
                        ' When saving as XML and the source folder has the compressed index file,
                        ' the whole folder entries for source and (if different) target are
                        ' dropped from _DSList. Otherwise the single row is carried over.
                        If pSaveAsXml And File.Exists(GetDir(MsgFolder1, True) & "mailtofileindex.xml.gz") Then
                            _DSList.RemoveDS(MsgFolder1)
                            If mS2new.DirectoryName.ToLower <> MsgFolder1.ToLower Then
                                _DSList.RemoveDS(mS2new.DirectoryName)
                            End If
                        Else
                            ' When _DSList has no row for the file, Continue For skips the count.
                            ' The file has already been copied or moved on disk by then.
                            udrNey = _DSList.GetDSRow(MsgFolder1, mS2.Name)
                            If udrNey Is Nothing Then Continue For
                            udr = udrNey.ItemArray

                            ' Only a move takes the row out of the source and marks the grid row
                            ' for removal. A copy leaves the source entry and adds a duplicate
                            ' under the target.
                            If Not CopyMsg Then
                                rowsToRemove.Add(SelRow.Index)
                                _DSList.RemoveDS(MsgFolder1, mS2.Name)
                            End If
                            _DSList.AddDSMsg(MsgFolder2, udr)
                        End If
                        MovedOrCopied += 1
                    Else
                        ErrLocation &= "u"
                        FailedFiles += 1
                    End If
                Else
                    ErrLocation &= "v"
                    ' A file missing on disk counts as failed and nothing else happens to its row.
                    FailedFilesText &= mS2.FullName & vbCrLf
                    FailedFiles += 1
                End If
                mS2 = Nothing
            Next
            If FailedFiles > 0 Then
                Logger.Value("Number not found", FailedFiles.ToString)
            End If
            ' Rows are removed from the highest index down so earlier removals don't shift later
            ' indexes. With rows 2 and 5, removing 2 first would turn row 5 into row 4.
            If rowsToRemove.Count > 0 Then
                rowsToRemove.Sort()
                With dgvMsgData
                    For i = rowsToRemove.Count - 1 To 0 Step -1
                        RemoveGridRow(rowsToRemove(i))
                    Next
                End With
            End If
            ' After a move whose last source folder has the compressed index, the grid is reloaded
            ' through the Refresh handler and the counts are logged.
            If Not CopyMsg And File.Exists(GetDir(MsgFolder1, True) & "mailtofileindex.xml.gz") Then
                ErrLocation &= "x"
                tsmiRefresh_Click(Nothing, Nothing)
                Logger.Value("InitialCount", RowCountInitial.ToString)
                Logger.Value("Number Moved", MovedOrCopied.ToString)
                Logger.Value("Number not moved/not found", FailedFiles.ToString)
            End If
            SetDataGridViewIndexes()
            Cursor = Cursors.Default
        Catch ex As Exception
            Logger.Error_("", ex.Message)
        Finally
            mS2 = Nothing
            mS2new = Nothing
            Cursor = Cursors.Default
            Logger.MethodTrace("RunFileEditCommand (" & ErrLocation & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the subject of the first selected message. tForm asks for the new subject, and
    ''' GetProposedName derives the new file name. ModifyTitleProp writes the title into the file,
    ''' and RenameAndSetMsgDateTime renames it. The result then gets the "msg" extension, and the
    ''' grid, status label, _DSList and, when saving as XML, a marker file are updated.
    ''' </summary>
    Private Sub RunFileEditRenameCommand()
        Dim FullMsgPath As String
        Dim MsgID As String
        Dim mS As IO.FileInfo
        Dim NewSubject As String
        Dim DBRef As String
        Dim mSNew As IO.FileInfo
        Dim TmpLabel As String
        Dim Body As String
        Try
            If Not CheckTitleForm() Then Exit Sub
            Logger.MethodTrace("RunFileEditRenameCommand", True)
            If Not dgvMsgData.Focused Then dgvMsgData.Focus()
            ' Title, path, reference and body all come from the first selected row, so the command
            ' acts on one message even when more are selected.
            MsgID = dgvMsgData.SelectedRows(0).Cells("mi_Title").FormattedValue.ToString
            FullMsgPath = dgvMsgData.SelectedRows(0).Cells("mi_MsgFile").FormattedValue.ToString
            DBRef = dgvMsgData.SelectedRows(0).Cells("mi_DBRef").FormattedValue.ToString
            Body = dgvMsgData.SelectedRows(0).Cells("mi_Body").FormattedValue.ToString
            ' With the LogBody setting on, the first 30 body characters are logged at stages A to
            ' F, so grid and file contents can be compared across the rename. Line breaks are
            ' stripped after cutting to 30, so a logged value can be shorter.
            If INIRegistryLib.GetRegINIValue(FileOpen_USER_SETTINGS, "LogBody", "False", False) Then
                If Body.Length > 30 Then
                    Body = Trim(Body.Substring(0, 30)).Replace(vbLf, "").Replace(vbCr, "").Trim
                End If
                Logger.Value("Body A", Body)
                Body = ReadCustomProp(FullMsgPath, "Body0", 30)
                Logger.Value("Body B (from file)", Body)
            End If

            If Not CheckDirectory(FullMsgPath) Then Exit Sub
            With tForm.txtSubject
                .Text = MsgID
                .SelectionStart = 0
                .SelectionLength = tForm.txtSubject.TextLength
                .Focus()
            End With
            If tForm.ShowDialog(Me) = DialogResult.OK Then
                NewSubject = tForm.txtSubject.Text
                Dim TitlePropertyCurrentValue As String = ""
                TmpLabel = ""
                ' An unchanged subject ends the command without touching the file.
                If MsgID = NewSubject Then Exit Sub
                Dim OriginalMsgPath As String = FullMsgPath
                If FullMsgPath = "" Then
                    MsgBox(My.Resources.FileNotFound & vbCrLf & vbCrLf & FullMsgPath, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                    Exit Sub
                End If
                ' An empty name means failure. TmpLabel may carry the reason, and "<Unknown
                ' error>" is shown when it does not.
                Dim ProposedName As String = GetProposedName(FullMsgPath, NewSubject, MsgID.Length, DBRef, TmpLabel)
                If ProposedName = "" Then
                    MsgBox(My.Resources.ErrorOccurred & vbCrLf & IIf(TmpLabel = "", "<Unknown error>", TmpLabel).ToString, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                    Exit Sub
                End If
                mSNew = New IO.FileInfo(ProposedName)
                ' An existing file at the proposed name is never overwritten; the command stops
                ' instead.
                If mSNew.Exists Then
                    MsgBox(My.Resources.AlreadyExists & vbCrLf & ProposedName, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                    Exit Sub
                End If
                mSNew = Nothing
                Logger.Log("Renaming from '" & FullMsgPath & "' to '" & ProposedName & "'")
                ' The title property is written before any renaming, and the grid title changes
                ' only when that succeeds. A failure with a TmpLabel text is reported by the
                ' ElseIf below.
                If ModifyTitleProp(FullMsgPath, NewSubject, TitlePropertyCurrentValue, TmpLabel) Then
                    dgvMsgData.SelectedRows(0).Cells("mi_Title").Value = NewSubject
                    ' The row index is kept so the same row can be reselected after each Refresh.
                    Dim index As Integer = dgvMsgData.SelectedRows(0).Index
                    dgvMsgData.Refresh()
                    dgvMsgData.Rows(index).Selected = True
                    MsgBox(My.Resources.SubjectRenamed, MsgBoxStyle.Information, My.Application.Info.ProductName)
                    If INIRegistryLib.GetRegINIValue(FileOpen_USER_SETTINGS, "LogBody", "False", False) Then
                        Body = ReadCustomProp(FullMsgPath, "Body0", 30)
                        Logger.Value("Body C (after msgbox)", Body)
                    End If
                    ' The title has already been changed when this runs. If the rename fails, only
                    ' TmpLabel is shown, and the grid keeps the new title with the old path.
                    If RenameAndSetMsgDateTime(FullMsgPath, ProposedName, TitlePropertyCurrentValue) Then
                        mS = New IO.FileInfo(ProposedName)
                        ' ProposedName now carries the "msg" extension, and that final path is
                        ' what the grid, status label and _DSList receive.
                        ProposedName = RenameExtension(ProposedName, "msg")
                        mS.MoveTo(ProposedName)
                        If INIRegistryLib.GetRegINIValue(FileOpen_USER_SETTINGS, "LogBody", "False", False) Then
                            Body = ReadCustomProp(ProposedName, "Body0", 30)
                            Logger.Value("Body D (after rename)", Body)
                        End If
                        dgvMsgData.SelectedRows(0).Cells("mi_MsgFile").Value = ProposedName
                        Me.tsStatusLabel.Text = ProposedName
                        _DSList.RenameFile(FullMsgPath, ProposedName)
                        ' Writes a small UTF-8 text of three lines into the new folder: the new
                        ' path, the original path and the new subject. It is written under a
                        ' temporary extension and only then moved to the .m2fxml name.
                        If pSaveAsXml Then
                            Dim FileNewXml As IO.FileInfo = New IO.FileInfo(GetDir(mS.DirectoryName, True) & "renamed.m2ftmp")
                            ' OpenWrite does not truncate an existing file, so deleting first
                            ' keeps no bytes of an older, longer marker. Delete on a missing file
                            ' does nothing.
                            FileNewXml.Delete()
                            Using ofs As System.IO.FileStream = FileNewXml.OpenWrite()
                                Dim toEncode() As Byte = _
                                    (New System.Text.UTF8Encoding).GetBytes(ProposedName & vbCrLf & OriginalMsgPath & vbCrLf & NewSubject)
                                ofs.Write(toEncode, 0, toEncode.Length)
                            End Using
                            ' Clears the attributes set on the new file before it is moved to the
                            ' .m2fxml name.
                            FileNewXml.Attributes = 0
                            MyMoveTo(FileNewXml, RenameExtension(FileNewXml.FullName, "m2fxml"), False, False, True)
                        End If
                        Thread.Sleep(1)
                        dgvMsgData.Refresh()
                        dgvMsgData.Rows(index).Selected = True
                        If INIRegistryLib.GetRegINIValue(FileOpen_USER_SETTINGS, "LogBody", "False", False) Then
                            Body = ReadCustomProp(ProposedName, "Body0", 30)
                            Logger.Value("Body E (at end)", Body)
                            Body = dgvMsgData.SelectedRows(0).Cells("mi_Body").FormattedValue.ToString
                            If Body.Length > 30 Then
                                Body = Trim(Body.Substring(0, 30)).Replace(vbLf, "").Replace(vbCr, "").Trim
                            End If
                            Logger.Value("Body F (from datagrid)", Body)
                        End If
                    Else
                        MsgBox(TmpLabel, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                    End If
                ElseIf TmpLabel <> "" Then
                    MsgBox(TmpLabel, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                End If
            End If
        Catch ex As Exception
            Logger.Error_("RunFileEditRenameCommand", ex.Message)
        Finally
            Cursor = Cursors.Default
            mSNew = Nothing
            mS = Nothing
            Logger.MethodTrace("RunFileEditRenameCommand", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns its argument as it is. Every grid path in the copy, move and delete commands passes
    ''' through here before use.
    ''' </summary>
    Private Function GetUserMappedFileName(ByVal UnmappedFileName As String) As String
        Try
            Return UnmappedFileName
        Catch ex As Exception
            Logger.Error_("GetUserMappedFileName", ex.Message)
            Return UnmappedFileName
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Deletes the selected files after one confirmation. Locked files can be retried. Rows whose
    ''' file is already gone may be removed from the list. The collected rows are then dropped from
    ''' the grid and from the XML data.
    ''' </summary>
    Private Sub RunFileEditDeleteCommand()
        Dim mS2 As IO.FileInfo
        Try
            Dim FilesDeleted As Integer = 0
            Dim FilesNotDeleted As Integer = 0
            If MsgBox(DeleteQuestion(dgvMsgData.SelectedRows.Count), MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.ProductName) = MsgBoxResult.No Then
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            Dim SearchFolder As Boolean = HasSearchResults()
            Dim rowsToRemove As New List(Of Integer)
            Dim filesToRemove As New List(Of String)
            GetDataGridViewIndexes()
            Dim deletionOK As Boolean = False
            Dim Response As MsgBoxResult = MsgBoxResult.Ok
            Dim SelectedRowsCount As Integer = dgvMsgData.SelectedRows.Count
            ' Walks the selection from the last item to the first, each time reading the row at
            ' that position.
            For i = SelectedRowsCount To 1 Step -1
                Dim row As DataGridViewRow = dgvMsgData.SelectedRows(i - 1)

                mS2 = New IO.FileInfo(GetUserMappedFileName(row.Cells("mi_MsgFile").FormattedValue.ToString))
                If mS2.Exists Then
                    deletionOK = TryDeleteMsg(mS2.FullName)
                    ' A single selection offers Retry and Cancel. With several files, Yes retries,
                    ' No skips this file, and Cancel also stops the remaining files through the
                    ' check below.
                    While deletionOK = False
                        If SelectedRowsCount = 1 Then
                            Response = MsgBox(My.Resources.Deleting & mS2.Name & My.Resources.NotSuccessful & " " & My.Resources.FileOpened, MsgBoxStyle.RetryCancel + MsgBoxStyle.Critical, My.Application.Info.ProductName)
                        Else
                            Response = MsgBox(My.Resources.Deleting & mS2.Name & My.Resources.NotSuccessful & " " & My.Resources.FileOpened & vbCrLf & My.Resources.FileOpenedRetry, MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, My.Application.Info.ProductName)
                        End If
                        If Response = MsgBoxResult.Cancel Or Response = MsgBoxResult.No Then
                            FilesNotDeleted += 1
                            Exit While
                        Else
                            deletionOK = TryDeleteMsg(mS2.FullName)
                        End If
                    End While
                    If SelectedRowsCount > 1 And Response = MsgBoxResult.Cancel Then
                        Exit For
                    ElseIf deletionOK Then
                        FilesDeleted += 1
                        _DSList.RemoveDSRow(mS2.DirectoryName, mS2.FullName)
                    End If
                    Threading.Thread.Sleep(100)
                Else
                    deletionOK = False
                    ' A missing file: Yes removes it from the list and _DSList, and No keeps it.
                    ' Cancel ends the command at once, before the grid removal below runs.
                    Dim NotFoundResult As MsgBoxResult = MessageBox.Show(My.Resources.FileNotFound & vbCrLf & mS2.FullName & vbCrLf & vbCrLf & My.Resources.RemoveFromList, My.Application.Info.ProductName, MessageBoxButtons. _
                                                                                YesNoCancel, MessageBoxIcon.Exclamation)
                    ' Offsets the increment at the end of this pass, because deletionOK stays
                    ' False here. A missing file therefore nets 0 failures (-1 then +1).
                    FilesNotDeleted -= 1
                    Select Case NotFoundResult
                        Case MsgBoxResult.No
                        Case MsgBoxResult.Yes
                            rowsToRemove.Add(row.Index)
                            filesToRemove.Add(mS2.FullName)
                            _DSList.RemoveDSRow(mS2.DirectoryName, mS2.FullName)
                            mS2 = Nothing
                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select
                End If
                If deletionOK Then
                    rowsToRemove.Add(row.Index)
                    filesToRemove.Add(mS2.FullName)
                    mS2 = Nothing
                Else
                    FilesNotDeleted += 1
                End If
            Next
            ' Sorting ascending and walking backward removes the highest index first.
            ' RemoveXmlData gets the path at the same list position.
            rowsToRemove.Sort()
            For i = rowsToRemove.Count - 1 To 0 Step -1
                RemoveGridRow(rowsToRemove(i))
                RemoveXmlData(filesToRemove(i))
            Next
            dgvMsgData.Refresh()
            SetDataGridViewIndexes()
            Cursor = Cursors.Default
        Catch ex As Exception
            Logger.Error_("tsmiDelete_Click", ex.Message)
        Finally
            Cursor = Cursors.Default
            mS2 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the file is gone, either already missing or deleted after clearing its
    ''' read-only flag. Any exception is logged and gives False.
    ''' </summary>
    Private Function TryDeleteMsg(FullName As String) As Boolean
        Dim mS2 As IO.FileInfo = Nothing
        Dim OldReadOnlyStatus As Boolean = True
        Try
            mS2 = New IO.FileInfo(FullName)
            If Not mS2.Exists Then Return True
            OldReadOnlyStatus = mS2.IsReadOnly
            mS2.IsReadOnly = False
            mS2.Delete()
            mS2 = Nothing
            Application.DoEvents()
            Return True
        Catch ex As Exception
            Logger.Error_("TryDeleteMsg (" & FullName & ")", ex.Message)
            Return False
        Finally
            ' mS2 is still set only when Delete did not complete. The read-only flag read before
            ' deletion is then put back on the file that remains.
            If mS2 IsNot Nothing Then
                mS2.IsReadOnly = OldReadOnlyStatus
                mS2 = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds the delete question from two resource texts, placing the count by language. With 3
    ''' files, "en" or "fr" gives DeleteFiles1 " 3 " DeleteFiles2 "?", and "nl" or "de" gives "3 "
    ''' DeleteFiles1 " " DeleteFiles2 "?". Any other language yields only "?".
    ''' </summary>
    Private Function DeleteQuestion(ByVal iFiles As Integer) As String
        Dim DeleteFiles1 As String = ""
        Select Case MyLanguage(False)
            Case "en", "fr"
                DeleteFiles1 = My.Resources.DeleteFiles1 & " " & iFiles.ToString & " " & My.Resources.DeleteFiles2
            Case "nl", "de"
                DeleteFiles1 = iFiles.ToString & " " & My.Resources.DeleteFiles1 & " " & My.Resources.DeleteFiles2
        End Select
        DeleteQuestion = DeleteFiles1 & "?"
    End Function

    ''' <summary>
    ''' Writes each search criterion to the log between trace markers. In each group of flags the
    ''' first one set decides the word logged.
    ''' </summary>
    Private Sub LogCriteria()
        Logger.MethodTrace("SEARCH CRITERIA", True)

        With _Search.Criteria
            Logger.Log("Text        = '" & .CTText & "'")
            'CTCondition
            With .CTCondition
                If .Cond_Whole Then
                    Logger.Log("Condition   = Whole")
                ElseIf .Cond_And Then
                    Logger.Log("Condition   = And")
                ElseIf .Cond_Or Then
                    Logger.Log("Condition   = Or")
                Else
                    Logger.Log("Condition   = <none>")
                End If
            End With
            If .CTAllFields Then
                Logger.Log("Location    = All")
            ElseIf .CTBody Then
                Logger.Log("Location    = Body")
            ElseIf .CTSubject Then
                Logger.Log("Location    = Subject")
            Else
                Logger.Log("Location    = <???>")
            End If
            Logger.Log("Sent        = " & .CTSent.ToString)
            Logger.Log("Received    = " & .CTRcvd.ToString)
            Logger.Log("From        = " & .CTFrom)
            Logger.Log("To          = " & .CTTo)
            Logger.Log("CC          = " & .CTCC)
            Logger.Log("BCC         = " & .CTBCC)
            Logger.Log("Any         = " & .CTAny.ToString)
            'CTAttachments
            With .CTAttachments
                ' Nothing is logged for attachments when none of the three flags is set.
                If .ATAll Then
                    Logger.Log("Attachments = All")
                ElseIf .ATWith Then
                    Logger.Log("Attachments = With")
                ElseIf .ATWithout Then
                    Logger.Log("Attachments = Without")
                End If
            End With
            'ctAttachnames
            If .CTAttachNames <> "" Then Logger.Log("Att. Names  = '" & .CTAttachNames & "'")


            ' The time range appears only when date filtering is on.
            If .CTDate Then
                Logger.Log("Between     = " & .CTFromTime & " and " & .CTTillTime)
            End If
            Logger.Log("Directory   = " & .CTDirectory)
            Logger.Log("Subdirs     = " & .CTSubdirs.ToString)
            Logger.Log("Reread      = " & .CTReread.ToString)
        End With
        Logger.MethodTrace("SEARCH CRITERIA", False)
    End Sub

#Region "Drives"
    ''' <summary>
    ''' Rebuilds the tree from scratch: a single "Computer" root, the accepted drives beneath it,
    ''' then the UNC paths added into _VisibleDrives and the tooltips.
    ''' </summary>
    Private Sub LoadDrives()
        Try
            Cursor = Cursors.WaitCursor
            tv.Font = ToolStripLabel1.Font
            tv.Nodes.Clear()
            tv.Nodes.Add(New TreeNode("Computer", 0, 0))

            AddDrives()
            Library.AddUncPaths(_VisibleDrives)
            AddTooltips()

        Catch ex As Exception
            Logger.Error_("LoadDrives", ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds a node under the root for each drive that passes every filter. The drive must not be in
    ''' the DriveExceptions setting, not excluded by the GetNoDrives value, of known type, not
    ''' removable, and ready. Each accepted drive is also recorded in _VisibleDrives.
    ''' </summary>
    Private Sub AddDrives()
        Dim ErrLocation As String = "a"
        Try
            Logger.MethodTrace("AddDrives", True)
            Dim Exceptions As String = GetRegINIValue(FileOpen_USER_SETTINGS, "DriveExceptions", "", False)
            Dim ExcludeLast As Integer = GetNoDrives()
            ErrLocation &= "b"
            Logger.Value("Exceptions", Exceptions)
            ' Old drive nodes under the root are cleared, so calling this again does not duplicate
            ' them in the tree.
            If tv.Nodes(0).Nodes.Count > 0 Then tv.Nodes(0).Nodes.Clear()
            ErrLocation &= "c"
            For Each dr As IO.DriveInfo In IO.DriveInfo.GetDrives
                ErrLocation &= "d"
                Logger.Value("SingleDrive", dr.Name)
                If DriveExcepted(dr.Name, Exceptions) Then Continue For
                ErrLocation &= "e"
                If DriveExcluded(dr.Name, ExcludeLast) Then Continue For
                ErrLocation &= "f"
                If dr.DriveType = IO.DriveType.Unknown Or dr.DriveType = IO.DriveType.Removable Then Continue For
                If dr.IsReady Then
                    ErrLocation &= "g"
                    ' The empty child gives the drive node an expand sign before any of its
                    ' folders have been added.
                    tv.Nodes(0).Nodes.Add(dr.RootDirectory.Name).Nodes.Add("") 'needed for treeview
                    _VisibleDrives.Add(New MyDriveInfo(dr.RootDirectory.Name, dr.DriveType))
                End If
            Next
            ErrLocation &= "h"
            ' The root is expanded so the drive list is visible right away.
            tv.Nodes(0).Expand()
            ErrLocation &= "i"
        Catch ex As Exception
            Logger.Error_("AddDrives", ex.Message)
        Finally
            Logger.MethodTrace("AddDrives (" & ErrLocation & ")", False)
        End Try
    End Sub

#End Region
End Class
