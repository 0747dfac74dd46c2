' Main window that shows a grid of message rows with a tree, directory and shortcut lists, and a
' body pane. On load it positions the form from an optional command-line argument, reads settings
' from the registry or INI, fills the directory, MRU and shortcut combos, and decides whether HTML
' body display is offered. After that the grid's events do most of the work: entering or
' right-clicking a row shows its details, Enter or a double-click opens the selected files, Delete
' runs the delete command and Escape raises an interrupt flag. Private flags shared by the
' handlers (_BusyExporting, _SkipEvent, _StartUp, _FirstTime1, _SkipDblClick) make them skip or
' change their normal work during export, startup and code-driven changes.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports FileOpenXL.FolderBrowserDialog
Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

    Friend WithEvents dgvMsgData As System.Windows.Forms.DataGridView
    Friend WithEvents tscbDirectories As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tscbShortcuts As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents tsStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutFileOpenXmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopyMails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents context2CopyMsgfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindEmailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FilterDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents context2CopyPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyPathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rtbBody As System.Windows.Forms.RichTextBox
    Friend WithEvents RefreshEmailsIncurrentFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayHTMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents brwHTMLBody As System.Windows.Forms.WebBrowser

    ''' <summary>
    ''' Column display order, widths and sort settings. Load builds it only if it is still Nothing,
    ''' reading "ColDisplay" and "ColWidth" from user settings and defaulting the sort to mi_MailID,
    ''' direction "D".
    ''' </summary>
    Private dgvColInfo As ColumnInfo

    Private _Interrupt As Boolean
    ''' <summary>
    ''' When True, RowsAdded skips updating the message buttons and ColumnDisplayIndexChanged
    ''' ignores column moves.
    ''' </summary>
    Private _SkipEvent As Boolean
    ''' <summary>
    ''' When True, the next grid double-click opens nothing. The double-click handler clears it in
    ''' every case, so it suppresses only one double-click.
    ''' </summary>
    Private _SkipDblClick As Boolean
    ''' <summary>
    ''' _SkipActivateMainscreen blocks the one-time activation in Paint. Paint only clears
    ''' _MoveFocus.
    ''' </summary>
    Private _SkipActivateMainscreen, _
        _MoveFocus As Boolean
    Private _sScreen As FOSplashScreen
    ''' <summary>
    ''' Window state that the first Paint restores if the form is still minimized at that point.
    ''' </summary>
    Private _WindowState As FormWindowState
    Private _DefaultDir As String
    ''' <summary>
    ''' _DisplayIndexChanged records that a visible column was moved. _BusyExporting makes the
    ''' grid's row, key, mouse, selection and double-click handlers return at once.
    ''' </summary>
    Private _DisplayIndexChanged, _
            _BusyExporting As Boolean
    ''' <summary>
    ''' _FirstTime1 lets Paint run its activation block once. _StartUp lets RowsAdded select the
    ''' grid and show row 0 for rows added before it is cleared.
    ''' </summary>
    Private _FirstTime1,
            _StartUp As Boolean
    ''' <summary>
    ''' Time of the most recent Up or Down key press in the grid.
    ''' </summary>
    Private _dgvFocus As DateTime

#Region " MainScreen "

    Private Sub MainScreen_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            Cursor = Cursors.WaitCursor
            ' A non-empty first argument becomes the form's Left position. If the text is not
            ' numeric, CInt throws and the outer Catch skips all remaining setup.
            If My.Application.CommandLineArgs.Count > 0 Then
                Dim sArgument As String = My.Application.CommandLineArgs(0)
                If sArgument <> "" Then
                    Me.Left = CInt(sArgument)
                End If
            End If
            ' Any exception from SetFormProp is swallowed, so ret stays 0 and is only logged
            ' further down.
            Dim ret As Integer : Try : ret = Library.SetFormProp(Handle) : Catch : End Try
            SetLanguage(RegModule.MyLanguage(True))
            _sScreen = New FOSplashScreen

            'Application is just starting.
            LoadSettings()
            Library.Logger.Log("Settings loaded")
            Library.Logger.Value("pLanguage", Library.pLanguage)
            Application.DoEvents()

            tv.Sort()
            Library.Logger.Value("SetFormProp", ret.ToString)

            _DefaultDir = INIRegistryLib.GetDefaultDirectory(False)

            Library.Logger.Value("_DefaultDir (=GetDefaultDirectory)", _DefaultDir)

            ' Column info is built only when none exists yet, so a value set earlier is kept.
            If dgvColInfo Is Nothing Then
                dgvColInfo = New ColumnInfo
                dgvColInfo.DisplayIndices = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "ColDisplay", "", False)
                dgvColInfo.ColumnWidths = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "ColWidth", "", False)
                dgvColInfo.SortColumn = "mi_MailID"
                dgvColInfo.SortDirection = "D"
            End If
            Library.Logger.Log("dgvColInfo set")

            InitDataTable()
            Library.Logger.Log("Datatable initialized")

            LoadDrives()
            Library.Logger.Log("Drives loaded")
            INIRegistryLib.LoadDirs(Me.tscbDirectories)
            Library.Logger.Log("Dirs loaded")
            INIRegistryLib.LoadMRU(Me.tscbDirectories)
            Library.Logger.Log("MRU loaded")
            INIRegistryLib.LoadShortcuts(Me.tscbShortcuts)
            Library.Logger.Log("Shortcuts loaded")

            INIRegistryLib.LoadRegValues()
            Library.Logger.Log("Reg values loaded")

            ' True only when the stored text equals "true", ignoring case. An empty or missing
            ' value gives False.
            Library.pSaveAsXml = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.MailToFile_SETTINGS, "SaveXml", "", False).ToLower = "true"
            Dim OLVersion As String = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_SETTINGS, "OLVersion", "", False)
            ' The default "-1" marks a missing DisplayHTML setting. CheckUS is therefore False
            ' only on first use, and only then is a value written back.
            Dim CheckUS As Boolean = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", "-1", False) <> "-1"
            ' Example: OLVersion "14" gives 14 < 15, so HTML display is forced off and its menu
            ' item disabled. "16" or an empty value uses the stored user choice instead.
            ' Non-numeric text makes CInt throw into the outer Catch.
            If OLVersion <> "" AndAlso CInt(OLVersion) < 15 Then
                Library.pDisplayHTML = False
                DisplayHTMLToolStripMenuItem.Checked = False
                DisplayHTMLToolStripMenuItem.Enabled = False
                If Not CheckUS Then INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", "False")
            Else
                Library.pDisplayHTML = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", "false", False).ToLower = "true"
                If Not CheckUS Then INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", Library.pDisplayHTML.ToString)
                ' When HTML display is on, Library.OLApp(True) is called here during startup.
                If Library.pDisplayHTML Then Library.OLApp(True)
                DisplayHTMLToolStripMenuItem.Checked = Library.pDisplayHTML
            End If
            EnableDisableEditMenu(True)
            Library.Logger.Value("Threading.Thread.CurrentThread.CurrentUICulture", Threading.Thread.CurrentThread.CurrentUICulture.ToString)
        Catch ex As Exception
            Library.Logger.Error_("MainScreen_Load", ex.Message)
        Finally
            Cursor = Cursors.Default
            TryToBringToFront()
            Library.Logger.MethodTrace("MainScreen_Load", False)
            _StartUp = False
        End Try
    End Sub

#End Region

#Region "_Paint"

    Private Sub MainScreen_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Activate MainScreen after initialisation
        Dim sTest As String = "a"
        Try
            If _MoveFocus Then
                sTest += "b"
                _MoveFocus = False
            End If
            If _SkipActivateMainscreen = True Then
                sTest += "c"
            Else
                sTest += "d"
                ' _FirstTime1 is cleared before activating, so a throw in ActivateForm is not
                ' retried on later paints.
                If _FirstTime1 Then
                    sTest += "e"
                    _FirstTime1 = False
                    Library.ActivateForm(Me.Handle, Me.Text, False)
                    sTest += "f"
                    If Me.WindowState = FormWindowState.Minimized Then
                        sTest += "g"
                        Me.WindowState = _WindowState
                        Library.Logger.Log("MainScreen_Paint: WindowState set to " & _WindowState.ToString & " !")
                    End If
                    EnableDisableEditMenu(False)
                End If
            End If
        Catch ex As Exception
            Library.Logger.Error_("Paint event (" & sTest & ")", ex.Message)
        End Try
    End Sub

#End Region

#Region "Treeview"
    ''' <summary>
    ''' Returns the node's FullPath, or the placeholder text if reading it throws, for example when
    ''' aNode is Nothing.
    ''' </summary>
    Private Function GetFullPath(ByRef aNode As TreeNode) As String
        Try
            GetFullPath = aNode.FullPath
        Catch ex As Exception
            GetFullPath = "<No FullPath found>"
        End Try
    End Function
#End Region

#Region "DataGridView"

#Region "Build columns"
    Private Sub dgvMsgData_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvMsgData.CellFormatting
        Try
            ' The displayed value is replaced with FormatCell's result for this column name. On an
            ' error the raw value is shown and the error is logged.
            e.Value = FormatCell(dgvMsgData.Columns.Item(e.ColumnIndex).Name, e.Value, False)
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_CellFormatting", ex.Message)
        End Try
    End Sub
#End Region

#Region "RowEnter"
    Private Sub dgvMsgData_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMsgData.RowEnter
        Try
            If _BusyExporting Then Exit Sub
            ' With several rows selected, the status shows the count, e.g. "3 " plus the Selected
            ' resource text. Otherwise the entered row's details are displayed.
            If dgvMsgData.SelectedRows.Count > 1 Then
                tsStatusLabel.Text = dgvMsgData.SelectedRows.Count.ToString & " " & My.Resources.Resources.Selected
            Else
                DisplaySingleRow(e.RowIndex)
            End If
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_RowEnter", ex.Message)
        End Try
    End Sub

#End Region

    Private Sub dgvMsgData_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgvMsgData.KeyDown
        Try
            If _BusyExporting Then Exit Sub
            Library.Logger.Value("e.KeyCode", e.KeyCode.ToString)
            Select Case e.KeyCode
                Case Keys.Enter
                    OpenMsgFiles()
                    ' Marking Enter as handled keeps the grid from also moving to the next row.
                    e.Handled = True
                Case Keys.Delete
                    RunFileEditDeleteCommand()
                Case Keys.Escape
                    _Interrupt = True
                    Library.Logger.Log("Escape pressed (dgv)")
                Case Keys.Up, Keys.Down
                    _dgvFocus = Now
            End Select
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_KeyDown", ex.Message)
        End Try
    End Sub

    Private Sub dgvMsgData_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dgvMsgData.MouseDown
        If _BusyExporting Then Exit Sub
        If e.Button <> MouseButtons.Right Then Exit Sub
        Try
            With dgvMsgData
                ' Only right-clicks on a non-empty grid get here and show the menu.
                If .Rows.Count = 0 Then Exit Sub
                .Focus()
                Dim Rw As DataGridView.HitTestInfo = sender.HitTest(e.X, e.Y)
                If Rw.Type = DataGridViewHitTestType.Cell Then
                    ' Right-clicking a row that is not selected replaces the selection with that
                    ' row, so the menu acts on it. Right-clicking inside an existing
                    ' multi-selection keeps the whole selection. A click outside any cell still
                    ' shows the menu for the current selection.
                    If Not dgvMsgData.Rows.Item(Rw.RowIndex).Selected Then
                        dgvMsgData.ClearSelection()
                        dgvMsgData.Rows.Item(Rw.RowIndex).Selected = True
                        DisplaySingleRow(Rw.RowIndex)
                    End If
                End If

                AdjustContextMenu2()
                ' The menu position adds the grid's and the form's offsets, plus 7 and the tree's
                ' width horizontally and 80 vertically. Example: e.X 10, grid X 0, form Left 100,
                ' tree width 200 gives x = 317.
                ContextMenuStrip2.Show(e.X + dgvMsgData.Location.X + Me.Location.X + 7 + tv.Width,
                                            e.Y + dgvMsgData.Location.Y + Me.Location.Y + 80)
            End With
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_MouseDown", ex.Message)
        End Try
    End Sub

#Region "Rows Added / Removed."

    Private Sub dgvMsgData_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvMsgData.RowsAdded
        Try
            ' Find is enabled even when _SkipEvent is set, because that exit comes after this
            ' line.
            EnableDisableFindText(True)
            If _SkipEvent Then Exit Sub
            EnableDisableMsgButtons(dgvMsgData.SelectedRows.Count > 0)
        Catch ex As Exception
        Finally
            ' This Finally block runs even after the _SkipEvent exit or a swallowed error. The
            ' first batch of rows added during startup therefore always selects the grid and shows
            ' row 0, with DoEvents letting pending window messages run around the Select.
            If _StartUp Then
                Application.DoEvents()
                dgvMsgData.Select()
                Application.DoEvents()
                DisplaySingleRow(0)
                _StartUp = False
            End If
        End Try
    End Sub

    Private Sub dgvMsgData_RowsRemoved(sender As Object, e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgvMsgData.RowsRemoved
        Try
            ' When the last row goes, ClearScreen runs. Button and find states then follow the
            ' remaining rows.
            If dgvMsgData.Rows.Count = 0 Then
                ClearScreen()
            End If
            EnableDisableMsgButtons(dgvMsgData.SelectedRows.Count > 0)
            EnableDisableFindText(dgvMsgData.Rows.Count > 0)
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_RowsRemoved", ex.Message)
        End Try
    End Sub

#End Region

    Private Sub dgvMsgData_SelectionChanged(sender As Object, e As System.EventArgs) Handles dgvMsgData.SelectionChanged
        Try
            If _BusyExporting Then Exit Sub
            EnableDisableEditMenu(False)
            With dgvMsgData
                ' Only a multi-row selection updates the status here. A single row's details come
                ' from RowEnter.
                If .SelectedRows.Count > 1 Then
                    tsStatusLabel.Text = dgvMsgData.SelectedRows.Count.ToString & " " & My.Resources.Resources.Selected
                End If
                EnableDisableMsgButtons(.SelectedRows.Count > 0)
                EnableDisableFindText(.Rows.Count > 0)
                .Focus()
            End With
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_SelectionChanged", ex.Message)
        End Try

    End Sub

    Private Sub dgvMsgData_ColumnDisplayIndexChanged(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvMsgData.ColumnDisplayIndexChanged
        If _SkipEvent Then Exit Sub
        ' Moves of hidden columns are ignored, and so are moves made while _SkipEvent is set.
        If e.Column.Visible Then _DisplayIndexChanged = True
    End Sub

    Private Sub dgvMsgData_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvMsgData.DataBindingComplete
        ' Runs after every bind or reset of the grid's data, putting back the previous row
        ' selection.
        RestoreRowSelection()
    End Sub

    Private Sub dgvMsgData_CellMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvMsgData.CellMouseDoubleClick
        If _BusyExporting Then Exit Sub
        Try
            If Not _SkipDblClick Then OpenMsgFiles()
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_CellMouseDoubleClick", ex.Message)
            ' Errors while opening are shown to the user as well as logged.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _SkipDblClick = False
        End Try
    End Sub
#End Region
    Private Sub dgvMsgData_ColumnAdded(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvMsgData.ColumnAdded
        Try
            ' Programmatic sort mode means clicking a header does not sort by itself. Any sorting
            ' and sort glyphs have to come from code.
            dgvMsgData.Columns.Item(e.Column.Name).SortMode = DataGridViewColumnSortMode.Programmatic
        Catch ex As Exception
            Library.Logger.Error_("dgvMsgData_ColumnAdded", ex.Message)
        End Try
    End Sub

End Class
