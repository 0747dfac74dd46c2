' Handles the main form's commands for the message grid dgvMsgData and the folder tree: refresh,
' copy to clipboard, print, Excel export, open, the edit commands, menu enabling and navigating
' the tree to a path. Copy, print and open all resolve each selected row's mi_MsgFile cell through
' FixFilename and then GetUserMappedFileName before checking that the file exists. The Excel
' export shares the _BusyExporting and _Interrupt flags with the rest of the form and resets both
' when it finishes. EditValues must be filled by SetEditMenuValues before the edit menu items can
' be switched.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports Library
Imports LocalNetwork
Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

#Region "Main"
    Private EditValues As New List(Of Boolean)
    Private _ShowErrors As Boolean
    Friend WithEvents tsmiOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblAttachments As System.Windows.Forms.Label
    Friend WithEvents tsmiFindText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Reloads the folder that is selected in the tree: its path goes into the directories box,
    ''' then SelectPath runs, and focus returns to the grid.
    ''' </summary>
    Private Sub RefreshEmailsIncurrentFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshEmailsIncurrentFolderToolStripMenuItem.Click
        Try
            Dim SelectedPath As String = Node2Path(tv.SelectedNode, False, False)
            SetDirectoriesText(SelectedPath)
            SelectPath()
            dgvMsgData.Focus()
        Catch ex As Exception
            Logger.Error_("tsmiRefreshCurrent_Click (Shift-F5)", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' When another control has focus, Ctrl+C is passed on through SendKeys so that control does
    ''' its own copy; only a focused grid copies message files.
    ''' </summary>
    Private Sub tsmiCopyMails_Click(sender As Object, e As EventArgs) Handles tsmiCopyMails.Click, context2CopyMsgfile.Click
        Dim MailFileInfo As FileInfo
        Try
            If Not dgvMsgData.Focused Then
                SendKeys.Send("^C")
                Exit Sub
            End If
            Dim CopyMails As New DataObject()
            Dim NotFound As String = ""
            Dim NotFoundCounter As Integer = 0
            Dim MailList As New List(Of String)
            Dim FullName As String
            ' Only files that exist go to the clipboard; missing ones are counted and listed. For
            ' example, with 3 rows selected and 1 file missing, the message reads "2 … copied"
            ' followed by the path of the missing file.
            For Each xRow As DataGridViewRow In dgvMsgData.SelectedRows
                FullName = FixFilename(xRow.Cells("mi_MsgFile").Value.ToString)
                FullName = GetUserMappedFileName(FullName)
                MailFileInfo = New FileInfo(FullName)
                If MailFileInfo.Exists Then
                    MailList.Add(MailFileInfo.FullName)
                Else
                    NotFound &= MailFileInfo.FullName & vbCrLf
                    NotFoundCounter += 1
                End If
                MailFileInfo = Nothing
            Next
            ' If no file exists, only the error box appears and the clipboard keeps whatever it
            ' held before.
            If MailList.Count = 0 Then
                MsgBox(NotFoundCounter.ToString & " " & My.Resources.FilesNotFound & ControlChars.CrLf & NotFound, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Else
                ' The FileDrop format takes a string array, so the list is copied into an array
                ' with upper bound Count - 1.
                Dim _CopyList(MailList.Count - 1) As String
                For i = 0 To MailList.Count - 1
                    _CopyList(i) = MailList(i)
                Next
                CopyMails.SetData(DataFormats.FileDrop, True, _CopyList)
                Clipboard.Clear()
                ' Passing True as the copy argument keeps the file list on the clipboard after the
                ' application closes.
                Clipboard.SetDataObject(CopyMails, True)
                MsgBox(MailList.Count.ToString & " " & My.Resources.FilesCopiedToClipboard & IIf(NotFound = "", "", " " & My.Resources.FilesNotFound & ControlChars.CrLf & NotFound).ToString, MsgBoxStyle.Information, My.Application.Info.ProductName)
            End If
        Catch ex As Exception
            Logger.Error_("tsmiCopyMails_Click", ex.Message)
        Finally
            MailFileInfo = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Checks for printers first and then asks for confirmation, so declining changes nothing.
    ''' Existing files are then printed one by one through PrintMsgFile, in SelectedRows order.
    ''' </summary>
    Private Sub tsmiPrint_Click(sender As Object, e As EventArgs) Handles tsmiPrint.Click
        Dim MailFileInfo As FileInfo
        Try
            If NoPrinters() Then
                MsgBox(My.Resources.NoPrinters, MsgBoxStyle.Critical)
                Exit Sub
            End If
            Dim CopyMails As New DataObject()
            Dim NotFound As String = ""
            Dim NotFoundCounter As Integer = 0
            Dim MailList As New List(Of String)
            Dim FullName As String = ""
            If MsgBox(My.Resources.Print, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            For Each xRow As DataGridViewRow In dgvMsgData.SelectedRows
                FullName = FixFilename(xRow.Cells("mi_MsgFile").Value.ToString)
                FullName = GetUserMappedFileName(FullName)
                MailFileInfo = New FileInfo(FullName)
                If MailFileInfo.Exists Then
                    MailList.Add(MailFileInfo.FullName)
                Else
                    NotFound &= MailFileInfo.FullName & vbCrLf
                    NotFoundCounter += 1
                End If
                MailFileInfo = Nothing
            Next
            ' If no selected file exists, nothing is printed. Otherwise the final message gives
            ' the printed count and lists any missing files.
            If MailList.Count = 0 Then
                MsgBox(NotFoundCounter.ToString & " " & My.Resources.FilesNotFound & ControlChars.CrLf & NotFound, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            Else
                _ShowErrors = True 'Didn't work with the latest update of Outlook-23
                For i = 0 To MailList.Count - 1
                    PrintMsgFile(MailList(i))
                Next
                MsgBox(MailList.Count.ToString & " " & My.Resources.FilesPrinted & IIf(NotFound = "", "", " " & My.Resources.FilesNotFound & ControlChars.CrLf & NotFound).ToString, MsgBoxStyle.Information, My.Application.Info.ProductName)
            End If
        Catch ex As Exception
            Logger.Error_("tsmiCopyMails_Click", ex.Message)
        Finally
            MailFileInfo = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Drives Excel through late binding (CreateObject), so the project needs no Excel interop
    ''' reference. The Finally block restores the culture, the cursor and the _BusyExporting and
    ''' _Interrupt flags on every path, including the early Exit Sub after the confirmation or the
    ''' Excel check.
    ''' </summary>
    Private Sub tsBtnExcel_Click(sender As Object, e As EventArgs) Handles tsmiExport.Click
        Dim OldCulture As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim xlApp As Object = Nothing
        Try
            If MsgBox(My.Resources.Export, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            Logger.Log("Exporting to Excel")
            If Not ExcelInstalled() Then
                Logger.Log("Excel not installed!")
                MsgBox(My.Resources.InstallExcel, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Exit Sub
            End If
            _BusyExporting = True
            Me.Cursor = Cursors.WaitCursor
            Dim ExcelRow As Integer = 1
            Dim ExcelCol As Integer = 1
            Dim CellContents As String
            'change culture temporarely to en-US:
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            xlApp = CreateObject("Excel.Application")
            Dim xlWorkB As Object = xlApp.Workbooks.Add
            Dim xlWorkS As Object = xlWorkB.Worksheets
            ' xlRange is cell A1 of the first sheet, so Cells(row, col) relative to it matches the
            ' sheet's own row and column numbers.
            Dim xlRange As Object = xlWorkB.Worksheets.Item(1).Range("A1")
            ExcelRow = 1
            ExcelCol = 1
            ' Excel stays hidden while it is being filled. UserControl = True keeps the Excel
            ' instance open after this method's reference goes away.
            xlApp.Visible = False
            xlApp.UserControl = True
            Me.Focus()
            'Write the headers of the data columns
            UpdateColumnValues()
            ' Row 1 receives the HeaderText of each column, in the display order that dgvColInfo
            ' gives after UpdateColumnValues.
            Dim SelectedColumns As List(Of String) = dgvColInfo.DisplayOrderColumns
            ' AllOK counts cells written successfully, so a complete export gives MsgCount ×
            ' SelectedColumns.Count.
            Dim MsgCount As Integer = dgvMsgData.SelectedRows.Count
            Dim AllOK As Integer = 0

            For i = 0 To SelectedColumns.Count - 1
                xlRange.Cells(ExcelRow, ExcelCol).Value = dgvMsgData.Columns(SelectedColumns.Item(i)).HeaderText.ToString
                ExcelCol += 1
            Next
            ExcelRow = 2
            'Write the columns
            For EmailIdx = 0 To dgvMsgData.RowCount - 1
                'Only export the selected rows (messages)
                If dgvMsgData.Rows(EmailIdx).Selected Then
                    ' ExcelRow starts at 2, so ExcelRow - 1 is the number of the row being
                    ' written. With 5 rows selected, the first row shows "(1/5)".
                    tsStatusLabel.Text = My.Resources.BusyExporting & " (" & (ExcelRow - 1).ToString & "/" & MsgCount.ToString & ")"
                    ExcelCol = 1
                    For ColIdx = 0 To SelectedColumns.Count - 1
                        'If user pressed Cancel stop exporting and remain the data in Excel
                        ' And give a message user pressed Cancel.
                        CellContents = dgvMsgData.Rows(EmailIdx).Cells(SelectedColumns.Item(ColIdx)).Value.ToString
                        Select Case SelectedColumns.Item(ColIdx)
                            Case "mi_MailID"
                                ' A mi_MailID value shorter than 19 characters makes Substring
                                ' throw; the outer Catch then ends the whole export and shows the
                                ' workbook with the rows written so far.
                                AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, CellContents.Substring(0, 19))
                            ' The leading apostrophe makes Excel store the reference as text, so
                            ' it is not converted to a number.
                            Case "mi_DBRef"
                                AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, "'" & CellContents)
                            ' Only whether attachments exist is exported: an empty cell stays
                            ' empty, and anything else becomes the localized "yes" text.
                            Case "mi_Attachments"
                                If CellContents = "" Then
                                    AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, "")
                                Else
                                    AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, My.Resources.ColYes)
                                End If
                            ' "In" and "Out" become localized texts, and any other value is
                            ' written as "<?>".
                            Case "mi_InOut"
                                If CellContents = "In" Then
                                    AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, My.Resources.ColIn)
                                ElseIf CellContents = "Out" Then
                                    AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, My.Resources.ColOut)
                                Else
                                    AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, "<?>")
                                End If
                            Case Else
                                AllOK += SetXlValue(SelectedColumns.Item(ColIdx), xlRange, ExcelRow, ExcelCol, CellContents)
                        End Select
                        ExcelCol += 1
                    Next
                    ' _Interrupt is checked only after a whole row is written, so the sheet never
                    ' ends with a partly written row.
                    If _Interrupt Then Exit For
                    ExcelRow += 1
                End If
            Next
            tsStatusLabel.Text = My.Resources.Ready
            ' Excel stays hidden while it is being filled and is shown after the last row or a failure.
            xlApp.Visible = True
            ActivateProcess("excel")
            Me.ShowInTaskbar = True
            Application.DoEvents()
            ' Example: 4 messages × 5 columns expect 20 cells. If AllOK is 17, Int(17 / 5) = 3, so
            ' 4 - 3 = 1 is reported as not exported. If the export is interrupted after 2 full
            ' rows, AllOK is 10, 2 are reported, and the Interrupted text is added.
            If MsgCount * SelectedColumns.Count <> AllOK Then
                Me.Cursor = Cursors.Default
                MsgBox((MsgCount - Int(AllOK / SelectedColumns.Count)).ToString & " " & My.Resources.NotExported & IIf(_Interrupt, ControlChars.NewLine & " " & My.Resources.Interrupted, " " & My.Resources.SeeLogfile).ToString, MsgBoxStyle.Critical, My.Application.Info.ProductName)
            End If
        Catch ex As Exception
            Logger.Error_("tsBtnExcel_Click", ex.Message)
            ' If Excel was already started, it is made visible so the rows written before the
            ' failure can be seen. An error while doing so is ignored.
            If xlApp IsNot Nothing Then
                Try
                    xlApp.Visible = True
                Catch
                End Try
            End If
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName)
        Finally
            _BusyExporting = False
            _Interrupt = False
            Logger.Value("_Interrupt (Excel)", "False")
            Thread.CurrentThread.CurrentCulture = OldCulture
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns 1 on success and 0 on failure so the caller can add up the written cells. A failure
    ''' logs the column name and the value. DoEvents after each cell keeps the form handling
    ''' messages during a long export.
    ''' </summary>
    Private Function SetXlValue(ColumnName As String, xlRange As Object, xlRow As Integer, xlCol As Integer, CellValue As String) As Integer
        Try
            xlRange.Cells(xlRow, xlCol).Value = CellValue
            Application.DoEvents()
            Return 1
        Catch ex As Exception
            Logger.Error_("SetXlValue, Column " & ColumnName, ex.Message)
            Logger.Value("CellValue", CellValue)
            Return 0
        End Try
    End Function

    Private Sub tsmiOpen_Click(sender As Object, e As EventArgs) Handles tsmiOpen.Click
        OpenMsgFiles()
    End Sub
    ''' <summary>
    ''' The same file edit routine serves both move and copy; the flag is False for move and True
    ''' for copy.
    ''' </summary>
    Private Sub tsmiMove_Click(sender As Object, e As EventArgs) Handles tsmiMove.Click, context2EditMove.Click
        RunFileEditCommand(False)
    End Sub
    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs) Handles tsmiCopy.Click, context2EditCopy.Click
        RunFileEditCommand(True)
    End Sub
    ''' <summary>
    ''' What Delete does depends on focus: with the grid focused it deletes the selected files, with
    ''' the directories box focused it clears that box's text, and otherwise it does nothing.
    ''' </summary>
    Private Sub tsmiDelete_Click(sender As Object, e As EventArgs) Handles tsmiDelete.Click, context2EditDelete.Click
        If dgvMsgData.Focused Then
            RunFileEditDeleteCommand()
        ElseIf tscbDirectories.Focused Then
            tscbDirectories.Text = ""
        End If
    End Sub
    Private Sub tsmiRename_Click(sender As Object, e As EventArgs) Handles tsmiRename.Click, context2EditRename.Click
        If dgvMsgData.Focused Then
            RunFileEditRenameCommand()
        End If
    End Sub
    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' When called from another thread, the call is passed to the UI thread through Invoke with a
    ''' delegate to this same method, so the second call takes the Else branch.
    ''' </summary>
    Private Sub SetActiveWindow(WindowHandle As IntPtr)
        If InvokeRequired Then
            Dim d As New SafeSetActiveWnd(AddressOf SetActiveWindow)
            Me.Invoke(d, New Object() {WindowHandle})
        Else
            SetActiveWnd(WindowHandle)
        End If
    End Sub
    ''' <summary>
    ''' Blanks the attachment label, the status bar and whichever body view is visible. Each control
    ''' is refreshed right away so the old content disappears before the next load.
    ''' </summary>
    Friend Sub ClearScreen()
        lblAttachments.Text = ""
        tsStatusLabel.Text = ""
        StatusStrip.Refresh()

        If rtbBody.Visible Then
            rtbBody.Text = ""
            rtbBody.Refresh()
        End If

        If brwHTMLBody.Visible Then
            Try
                With brwHTMLBody
                    ' Single-line If: both the OpenNew and the Write statements after Else belong
                    ' to the Else branch. A browser with no document gets DocumentText instead,
                    ' and any failure here is ignored.
                    If .Document Is Nothing Then .DocumentText = "" Else .Document.OpenNew(True) : .Document.Write("")
                    .Refresh()
                End With
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Switches together all the commands that need selected messages: open, copy, print and
    ''' export.
    ''' </summary>
    Private Sub EnableDisableMsgButtons(SetValue As Boolean)
        With Me
            .tsmiOpen.Enabled = SetValue
            .tsmiCopyMails.Enabled = SetValue
            .tsmiPrint.Enabled = SetValue
            .tsmiExport.Enabled = SetValue
        End With
    End Sub
    Private Sub EnableDisableFindText(SetValue As Boolean)
        With Me
            .tsmiFindText.Enabled = SetValue
        End With
    End Sub
    ''' <summary>
    ''' SetEditMenuValues must leave exactly 5 flags, in the order Edit, Move, Copy, Delete, Rename.
    ''' With any other count, the error is logged and the menu items keep their state, even when
    ''' ForceDisable is set.
    ''' </summary>
    Private Sub EnableDisableEditMenu(Optional ForceDisable As Boolean = False)
        SetEditMenuValues()
        If EditValues.Count <> 5 Then
            Logger.Error_("EnableDisableEditMenu", "EditValues not yet set!")
        Else
            If ForceDisable Then
                tsmiEdit.Enabled = False
                tsmiMove.Enabled = False
                tsmiCopy.Enabled = False
                tsmiDelete.Enabled = False
                tsmiRename.Enabled = False
            Else
                tsmiEdit.Enabled = EditValues(0)
                tsmiMove.Enabled = EditValues(1)
                tsmiCopy.Enabled = EditValues(2)
                tsmiDelete.Enabled = EditValues(3)
                tsmiRename.Enabled = EditValues(4)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds a sort expression with mi_MailID descending as the tiebreaker. For example,
    ''' ("mi_Date", "d") gives "mi_Date Desc,mi_MailID Desc" and ("mi_MailID", "A") gives "mi_MailID
    ''' Asc". A direction other than A or D adds no direction word.
    ''' </summary>
    Private Function GetSortString(SortColumn As String, Direction As String) As String
        GetSortString = SortColumn
        If Direction.ToUpper = "A" Then
            GetSortString &= " Asc"
        ElseIf Direction.ToUpper = "D" Then
            GetSortString &= " Desc"
        End If
        If SortColumn <> "mi_MailID" Then
            GetSortString &= ",mi_MailID Desc"
        End If
    End Function
    ''' <summary>
    ''' Opens each selected message with its associated program. The form window is activated first,
    ''' and again after Outlook has been started.
    ''' </summary>
    Private Sub OpenMsgFiles()
        SetActiveWnd(Me.Handle)
        For Each Item As DataGridViewRow In dgvMsgData.SelectedRows
            Dim FileToOpen As String = FixFilename(Item.Cells("mi_MsgFile").Value.ToString)
            FileToOpen = GetUserMappedFileName(FileToOpen)
            Dim Fn = FileToOpen
            Try
                ' If the mapped path is missing, the file name is tried in the directory shown in
                ' tscbDirectories. For example, "\\old\x\a.msg" becomes GetDir(…) & "\a.msg",
                ' because Substring from LastIndexOf keeps the backslash. A name with no backslash
                ' makes Substring throw, and the row's Catch shows the error.
                If Not FileIO.FileSystem.FileExists(FileToOpen) Then
                    FileToOpen = GetDir(tscbDirectories.Text, False) & FileToOpen.Substring(FileToOpen.LastIndexOf("\"))
                End If
                If FileIO.FileSystem.FileExists(FileToOpen) Then
                    ' Outlook is started only when it is not running. If it fails to start, the
                    ' remaining rows are not opened.
                    If Not OutlookRunning() Then
                        If Not StartOutlook() Then
                            Exit Sub
                        End If
                        SetActiveWnd(Me.Handle)
                    End If
                    If Not OpenMsgFile(FileToOpen) Then
                        Logger.Error_("OpenMsgFiles", "Cannot open '" & FileToOpen & "'")
                    End If
                Else
                    ' The prompt shows Fn, the mapped path before the retry. Yes removes the entry
                    ' from the XML data and the grid and renumbers the rows, No skips it, and
                    ' Cancel stops the remaining rows.
                    Select Case MessageBox.Show(My.Resources.FileNotFound & ControlChars.CrLf & Fn & ControlChars.CrLf & ControlChars.CrLf & My.Resources.RemoveFromList,
                                                My.Application.Info.ProductName,
                                                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                        Case MsgBoxResult.No
                            'Nop
                        Case MsgBoxResult.Yes
                            'Delete record and reload data
                            RemoveXmlData(Fn)
                            RemoveGridRow(Item.Index)
                            dgvMsgData.Refresh()
                            SetDataGridViewIndexes()
                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Opening goes through ShellExec with no arguments, so the program used depends on the .msg
    ''' file association.
    ''' </summary>
    Private Function OpenMsgFile(FullName As String) As Boolean
        OpenMsgFile = ShellExec(FullName, "")
    End Function
    ''' <summary>
    ''' Returns the "FileOpen" folder under the roaming application data folder and creates it when
    ''' needed. An empty string means the folder could not be made or found, so callers must check
    ''' for it.
    ''' </summary>
    Private Function CreateFOCache() As String
        Try
            Dim FOCache As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\FileOpen"
            If Not foDirectoryExists(FOCache) Then
                FileIO.FileSystem.CreateDirectory(FOCache)
                Application.DoEvents()
            End If
            If FileIO.FileSystem.DirectoryExists(FOCache) Then
                Return FOCache
            Else
                Return ""
            End If
        Catch ex As Exception
            Logger.Error_("CreateFOCache", ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Searches only the direct children of RootNode, comparing Text exactly. Returns Nothing when
    ''' nothing matches.
    ''' </summary>
    Private Function GetNode(ByRef RootNode As TreeNode, NodeName As String) As TreeNode
        Try
            For Each tn As TreeNode In RootNode.Nodes
                If tn.Text = NodeName Then
                    Return tn
                End If
            Next
        Catch ex As Exception
            Logger.Error_("GetNode", Err.Description)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects the tree node for a folder path. The path is normalised (UNC paths through RemapDir)
    ''' and checked on disk, then split into names by GetNodeNames. The walk starts at the first
    ''' root node and descends one level per name, expanding each node on the way. Returns False,
    ''' with a message where shown, when the folder or any level of the path is missing.
    ''' </summary>
    Private Function ExpandNode(NodePath As String) As Boolean
        Dim Folder As String = NodePath
        FixName(Folder)
        ' Paths shorter than 2 characters are rejected before Substring(0, 2) could throw.
        If Folder.Length < 2 Then
            Return False
        End If
        If Folder.Substring(0, 2) = "\\" Then
            Folder = RemapDir(Folder)
        End If
        If Not foDirectoryExists(Folder) Then
            MessageBox.Show(My.Resources.DirNotFound & ControlChars.CrLf & ControlChars.CrLf & Folder, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Dim Names As List(Of String) = GetNodeNames(Folder)
        If Names.Count = 0 Then Return False
        Dim SearchNode As TreeNode = tv.Nodes(0)
        If SearchNode Is Nothing Then Return False

        Try
            Logger.Value("SearchNode", SearchNode.ToString)
            Logger.Value("SearchNode.Nodes.Count", SearchNode.Nodes.Count.ToString)
            ' The root node is expanded only when the path has more than one name.
            If Names.Count > 1 Then
                If Not SearchNode.IsExpanded Then
                    SearchNode.Expand()
                End If
            End If
            For i = 0 To Names.Count - 1
                ' Empty names are skipped, so doubled separators do not add a level.
                If Names(i) <> "" Then
                    SearchNode = GetChildNode(SearchNode, Names(i))
                    If SearchNode Is Nothing Then
                    ElseIf Not SearchNode.IsExpanded Then
                        SearchNode.Expand()
                    End If
                End If
            Next
            ' SearchNode is Nothing when some level had no matching child. The user is asked to
            ' refresh the tree, because the tree may be missing folders that exist on disk.
            If SearchNode Is Nothing Then
                Logger.Error_("ExpandNode", "F5, path='" & Folder)
                MessageBox.Show(My.Resources.TryRefresh, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            tv.SelectedNode = SearchNode
            If tv.SelectedNode IsNot Nothing Then
                Logger.Log("ExpandNode. NodePath=" & NodePath & "; tv.SelectedNode=" & tv.SelectedNode.Text.ToString)
                DisplayScreenHeader("")
            End If
            Return True
        Catch ex As Exception
            Logger.Error_("ExpandNode", ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "Menu"
#End Region

End Class
