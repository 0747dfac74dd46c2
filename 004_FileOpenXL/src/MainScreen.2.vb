' Handles the main window's user events: sorting the message grid by column header, lazily filling
' the directory tree as nodes expand, navigating from the directory and shortcut combos, the
' context menus that open folders or copy paths, the per-message info dialog, text search in the
' message body, and the F5 refresh. Most handlers funnel into SetDirectoriesText, SelectPath and
' FindMsgs and guard that path with shared flags such as _SkipEvent, _Interrupt, _ViaDirCombo,
' _SkipActivateMainscreen and _BusyExporting. Flags raised before a nested call are lowered in a
' Finally block so an exception cannot leave later events suppressed. Grid focus is kept with
' timestamps: GotFocus records _dgvFocus and LostFocus compares the elapsed ticks against it and
' against _brwLostFocus.
Option Explicit On
Option Strict Off

Imports FileOpenXL.Library
Imports System.ComponentModel
Imports System.IO
Imports FileOpenXL.Library.Export
Imports FileOpenXL.Library.Reader
Imports System.Data.OleDb
Imports FileOpenXL.LocalNetwork
Imports System.Runtime.CompilerServices
Imports Light
Imports Microsoft.WindowsAPICodePack.Shell

Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' True only for the span of tsmiRefresh_Click; its Finally block resets it to False.
    ''' </summary>
    Private CheckSubdirs As Boolean

    ''' <summary>
    ''' Combo index n of tscbShortcuts maps to Path(n - 1) here, because combo index 0 is not a
    ''' shortcut.
    ''' </summary>
    Friend _Shortcuts As New ShortcutList
    ''' <summary>
    ''' Refresh removes the entry keyed by the selected directory path.
    ''' </summary>
    Private _DSList As New DatasetList
    ''' <summary>
    ''' Reset to Nothing on every tree selection, including selections skipped while an arrow key is
    ''' held.
    ''' </summary>
    Private _DataFilter As DataTable
    ''' <summary>
    ''' Refresh reads its chkSubdirs box when search results are shown; closing the form drops the
    ''' reference.
    ''' </summary>
    Private _FindForm As Find
    ''' <summary>
    ''' Remembered between searches and offered as the input box default.
    ''' </summary>
    Private _FindText As String
    ''' <summary>
    ''' One-based, to match InStr; converted to zero-based when it is written to SelectionStart.
    ''' </summary>
    Private _FindTextPos As Integer
    ''' <summary>
    ''' Refresh falls back to this text when SetDirectoriesText returns False for the selected
    ''' node's path.
    ''' </summary>
    Private _PreviousDirectoriesText As String
    ''' <summary>
    ''' While True, tv_AfterSelect records the selection in _SelectSkipped instead of loading it.
    ''' </summary>
    Private _ArrowPressed As Boolean
    Private _SelectSkipped As Boolean
    Private _ActiveControl As Control

    ''' <summary>
    ''' A grid that loses focus within pTimeDifference ticks of this time takes focus back.
    ''' </summary>
    Private _brwLostFocus As DateTime
    ''' <summary>
    ''' Created on first use and reused, so the position recorded at creation is taken only once.
    ''' </summary>
    Private InfoFrm As InfoForm
    ''' <summary>
    ''' True only while a combo handler runs; each handler resets it in Finally.
    ''' </summary>
    Private _ViaDirCombo As Boolean
    ''' <summary>
    ''' While True, dgvMsgData_LostFocus lets the grid lose focus without trying to take it back.
    ''' </summary>
    Private _ViaTreeview As Boolean

    Friend WithEvents tsmiFind As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents FindContextMenuItem As ToolStripMenuItem
    Friend WithEvents RefreshContextMenuItem As ToolStripMenuItem
    Friend WithEvents context2OpenFolder As ToolStripMenuItem
    Friend WithEvents OpenFolderContextMenuItem As ToolStripMenuItem
#End Region

#Region "Datagridview events"
    ''' <summary>
    ''' Clicking the column that already shows an ascending glyph sorts it descending. Any other
    ''' header click, including a third click on the same column, sorts ascending. For example,
    ''' Date, Date, Date gives A, D, A. Right clicks and clicks during an export change nothing. The
    ''' sort is written to the DataTable's DefaultView, so the grid's DataSource must be a
    ''' DataTable; any other source makes the cast throw, and the exception is logged.
    ''' </summary>
    Private Sub dgvMsgData_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMsgData.ColumnHeaderMouseClick
        Try
            If _BusyExporting Then Exit Sub
            If e.Button = MouseButtons.Right Then Exit Sub
            ' Taken before the view is re-sorted, so the same records can be selected again
            ' afterwards.
            SaveRowSelection()
            Dim ColHeader As DataGridViewColumn
            Dim SortD As ListSortDirection
            With dgvMsgData
                ColHeader = .Columns(e.ColumnIndex)
                ' Mono's grid does not report a sort made through the DataView, so the column that
                ' carries the sort glyph stands in for it there.
                Dim scol As DataGridViewColumn = If(.SortedColumn, .Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.HeaderCell.SortGlyphDirection <> SortOrder.None))
                If Not scol Is Nothing Then
                    If scol Is ColHeader AndAlso scol.HeaderCell.SortGlyphDirection = SortOrder.Ascending Then
                        SortD = ListSortDirection.Descending
                    Else
                        SortD = ListSortDirection.Ascending
                        ' Clears the glyph of the previously sorted column. When it is the clicked
                        ' column itself (descending), the glyph is set to Ascending again below.
                        scol.HeaderCell.SortGlyphDirection = SortOrder.None
                    End If
                Else
                    SortD = ListSortDirection.Ascending
                End If
                ' dgvColInfo keeps the column name and an "A" or "D" flag, and the same pair
                ' builds the view's sort string.
                dgvColInfo.SortColumn = ColHeader.Name
                If SortD = ListSortDirection.Ascending Then
                    ColHeader.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                    dgvColInfo.SortDirection = "A"
                Else
                    ColHeader.HeaderCell.SortGlyphDirection = SortOrder.Descending
                    dgvColInfo.SortDirection = "D"
                End If
                DirectCast(.DataSource, DataTable).DefaultView.Sort = GetSortString(ColHeader.Name, dgvColInfo.SortDirection)
                ' Mono's grid raises no DataBindingComplete for the re-sorted view, so the saved
                ' selection is put back here (under Windows that event has put it back already).
                RestoreRowSelection()
            End With
        Catch ex As Exception
            Logger.Error_("dgvMsgData_ColumnHeaderMouseClick", ex.Message)
        Finally
            ' Runs even on the early Exit Sub paths, so every header click suppresses the next
            ' double-click handling.
            _SkipDblClick = True
        End Try
    End Sub
#End Region

    Private Sub tsmiExit_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub MainScreen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Raised while the About and Info dialogs are open, so their closing does not rerun the
        ' activation below.
        If _SkipActivateMainscreen Then Exit Sub
        Try
            Logger.Log("MainScreen_Shown > Splashscreen sluiten; datagridview zetten; ActivateForm uitvoeren")
            _sScreen.Close()

            ' Lets the splash screen's close be processed before the form is pushed.
            Application.DoEvents()
            PushForm(Me)
        Catch ex As Exception
            Logger.Error_("MainScreen_Shown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Teardown runs in a fixed order: folder browser check, readers, the window property, the find
    ''' form and the OL app are released first, then the logger is shut down, and settings are saved
    ''' last. A failing RemoveFormProp is swallowed so that the remaining steps still run.
    ''' </summary>
    Private Sub Form_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            Logger.Log("Form_Closing..")

            CheckFolderBrowser(True)

            DestroyReaders()
            Try : RemoveFormProp(Handle) : Catch : End Try
            _FindForm = Nothing
            DestroyOLApp()

            Logger.ShutDown()
            SaveSettings()

        Catch ex As Exception
            Logger.Error_("Form_Closing", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a timestamped line to Mylogfile.log in My Documents. Only a newly created file gets
    ''' a first line holding the date as eight digits (yyyyMMdd); later calls append without it. Any
    ''' I/O failure is silently ignored, so logging can never interrupt the caller.
    ''' </summary>
    Private Sub LogLines(Line As String)
        Dim FileNo As Integer
        Dim MyDir As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim Logline As String
        Dim rightNow As Date = Now
        ' A space separates the time from Line. At 09:05:12 the entry starts "09:05:12 ".
        Logline = rightNow.Hour.ToString("00") & ":" & rightNow.Minute.ToString("00") & ":" & rightNow.Second.ToString("00") & " "
        Logline = Logline & Line
        If System.IO.File.Exists(MyDir & "\Mylogfile.log") Then
            Try
                ' FreeFile returns a file number not currently open, which the VB file functions
                ' need.
                FileNo = FreeFile()
                ' LockWrite keeps other processes from writing while the line is appended.
                FileOpen(FileNo, MyDir & "\Mylogfile.log", OpenMode.Append, OpenAccess.Write, OpenShare.LockWrite)
                PrintLine(FileNo, Logline)
                FileClose(FileNo)
            Catch
            End Try
        Else
            Try
                FileNo = FreeFile()
                FileOpen(FileNo, MyDir & "\Mylogfile.log", OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
                PrintLine(FileNo, Now.ToString("yyyyMMdd"))
                PrintLine(FileNo, Logline)
                FileClose(FileNo)
            Catch
            End Try
        End If
    End Sub

#Region "Menu command buttons"
    ''' <summary>
    ''' About dialog, built once with its about-only labels switched on and then reused on each menu
    ''' click.
    ''' </summary>
    Private ad As FOSplashScreen
    Private Sub AboutFileOpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutFileOpenXmlToolStripMenuItem.Click
        Try
            If ad Is Nothing Then
                ad = New FOSplashScreen
                With ad
                    .lblCompany.Visible = True
                    .lblCopyright.Visible = True
                    .lnklblOnlineSupport.Visible = True
                    .lblExit.Visible = True
                    .AboutScreen = True
                End With
            End If
            _SkipActivateMainscreen = True
            ad.ShowDialog(Me)
            Application.DoEvents()
        Catch ex As Exception
            Logger.Error_("AboutFileOpenToolStripMenuItem_Click", ex.Message)
        Finally
            _SkipActivateMainscreen = False
            ' Hands window activation and focus back to the main screen once the modal dialog
            ' closes or fails.
            SetActiveWnd(Me.Handle)
            Me.Focus()
        End Try
    End Sub
#End Region


#Region "Combobox and text events"

    ''' <summary>
    ''' Only Enter commits the typed path. It trims the text, clears _Interrupt, passes the path to
    ''' SetDirectoriesText and sets _MoveFocus. Other keys only toggle _ViaDirCombo. Exceptions are
    ''' swallowed, and the flag is reset in Finally.
    ''' </summary>
    Private Sub tscbDirectories_KeyUp(sender As Object, e As KeyEventArgs) Handles tscbDirectories.KeyUp
        Try
            _ViaDirCombo = True
            If e.KeyCode = Keys.Return Then
                _Interrupt = False
                Logger.Value("_Interrupt (Enter)", "False")
                Logger.Log("Looking for directory '" & tscbDirectories.Text.Trim() & "' (F5?) KeyDown")
                SetDirectoriesText(tscbDirectories.Text.Trim)
                _MoveFocus = True
            End If
        Catch ex As Exception
        Finally
            _ViaDirCombo = False
        End Try
    End Sub

    ''' <summary>
    ''' Also called directly with Nothing arguments by the shortcut handler. It is ignored while
    ''' _SkipEvent is set so that programmatic changes do not trigger a reload.
    ''' </summary>
    Private Sub tscbDirectories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscbDirectories.SelectedIndexChanged
        Try
            If _SkipEvent Then Exit Sub
            _Interrupt = False
            Logger.Value("_Interrupt (Selection changed)", "False")
            Logger.Log("Looking for directory '" & tscbDirectories.Text.Trim() & "' (F5?) SelectedIndexChanged")
            SetDirectoriesText(tscbDirectories.Text.Trim)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 and an empty text are ignored. Index 3, for example, reads _Shortcuts.Path(2). The
    ''' resolved directory is put in the directories combo and loaded through its
    ''' SelectedIndexChanged handler. If the directory does not exist, the shortcut text is blanked
    ''' afterwards.
    ''' </summary>
    Private Sub tscbShortcuts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tscbShortcuts.SelectedIndexChanged
        Dim Dir As String
        Try
            If tscbShortcuts.Text = "" Then Exit Sub
            If tscbShortcuts.SelectedIndex < 1 Then Exit Sub
            _ViaDirCombo = True
            Dir = GetDir(_Shortcuts.Path(tscbShortcuts.SelectedIndex - 1), True)
            tscbDirectories.Text = Dir
            tscbDirectories_SelectedIndexChanged(Nothing, Nothing)
            If Not System.IO.Directory.Exists(Dir) Then tscbShortcuts.Text = ""
        Catch ex As Exception
            Logger.Error_("tscbShortcuts_SelectedIndexChanged", ex.Message)
        Finally
            _ViaDirCombo = False
        End Try
    End Sub

    Private Sub WebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        ShellExec(SupportSite(), "")
    End Sub

#End Region


    Private Sub tsmiFind_Click(sender As Object, e As EventArgs) Handles tsmiFind.Click
        FindMsgs(tv.SelectedNode)
    End Sub

    ''' <summary>
    ''' Same action as tsmiFind: a search starting from the selected tree node.
    ''' </summary>
    Private Sub FindEmailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FindEmailsToolStripMenuItem.Click
        tsmiFind_Click(Nothing, Nothing)
    End Sub

#Region "Contextmenu click events"
    ''' <summary>
    ''' Forwards to the F5 handler, so the context menu refresh behaves exactly like the toolbar
    ''' refresh.
    ''' </summary>
    Private Sub RefreshContextMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshContextMenuItem.Click
        tsmiRefresh_Click(sender, e)
    End Sub
    Private Sub FindContextMenuItem_Click(sender As Object, e As EventArgs) Handles FindContextMenuItem.Click
        FindMsgs(tv.SelectedNode)
    End Sub

    ''' <summary>
    ''' The target path comes from the Tag set by tv_MouseDown on right click. Paths containing a
    ''' space are quoted so explorer.exe receives them as one argument.
    ''' </summary>
    Private Sub OpenFolderContextMenuItem_Click(sender As Object, e As EventArgs) Handles OpenFolderContextMenuItem.Click
        Try
            Dim Dir As String = GetDir(OpenFolderContextMenuItem.Tag.ToString, True)
            If Dir = "" Then Exit Sub
            If foDirectoryExists(Dir) Then
                If Dir.Contains(" ") Then
                    Library.MyShell("explorer.exe """ & Dir & """", AppWinStyle.NormalFocus, False, -1)
                Else
                    Library.MyShell("explorer.exe " & Dir, AppWinStyle.NormalFocus, False, -1)
                End If
            End If
        Catch ex As Exception
            Logger.Error_("OpenFolderContextMenuItem_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the tree's "Computer\" root and collapses doubled backslashes. For example,
    ''' "Computer\C:\\Data" is copied as "C:\Data".
    ''' </summary>
    Private Sub CopyPathToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyPathToolStripMenuItem.Click
        Try
            Dim path As String = GetDir(tv.SelectedNode.FullPath, True)
            If path.StartsWith("Computer\") Then path = path.Substring("Computer\".Length)
            path = path.Replace("\\", "\")
            Clipboard.SetText(path)
        Catch ex As Exception
            Logger.Error_("CopyPathToolStripMenuItem_Click", ex.Message)
        End Try
    End Sub


#End Region


#Region "TreeView events"

    ''' <summary>
    ''' Fills a node's children only when it is expanded. Each subdirectory becomes a child whose
    ''' text is the part after the last "\" or "/", so "C:\Data\Mail" shows as "Mail". Each child
    ''' gets one empty placeholder child so that it shows an expand box before its own
    ''' subdirectories are read. The root node and paths that are not existing directories are left
    ''' untouched.
    ''' </summary>
    Private Sub tv_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles tv.BeforeExpand
        Dim NodePath As String = Node2Path(e.Node, False, True)
        Try
            _Interrupt = False
            If NodePath = "" Then Exit Sub
            NodePath = ResolvePath(NodePath)
            If e.Node Is tv.Nodes(0) Then Exit Sub
            If Not foDirectoryExists(NodePath) Then Exit Sub
            Logger.Log("BeforeExpand: " & NodePath)
            tv.SuspendLayout()
            Dim col As New List(Of String)
            ' Removes the placeholder (or stale children) before the current subdirectories are
            ' added.
            e.Node.Nodes.Clear()
            Dim nodes As TreeNodeCollection = e.Node.Nodes
            col = GetSubdirs(NodePath)
            If Not col Is Nothing Then
                For Each str As String In col
                    If str <> "" Then nodes.Add(str.Substring(str.LastIndexOfAny({"\"c, "/"c}) + 1)).Nodes.Add("")
                Next
            End If
        Catch ex As Exception
            Logger.Error_("tv_BeforeExpand", ex.Message)
        Finally
            tv.ResumeLayout(False)
        End Try
    End Sub

    ''' <summary>
    ''' stap records how far the handler got and is logged in Finally. A normal selection logs
    ''' "acdefg", a selection under _SkipEvent logs "acefg", an arrow-key skip logs "ab", and a
    ''' failure appends "e[rror]".
    ''' </summary>
    Private Sub tv_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tv.AfterSelect
        Dim stap As String = "a"
        Try
            _DataFilter = Nothing
            If _ArrowPressed Then
                stap &= "b"
                _SelectSkipped = True
                Exit Sub
            End If
            stap &= "c"
            If Not _SkipEvent Then
                stap &= "d"
                SelectPath()
            End If
            stap &= "e"
            ' Lets pending messages from SelectPath be processed before the tree takes focus back.
            Application.DoEvents()
            stap &= "f"
            tv.Focus()
            stap &= "g"
        Catch
            stap &= "e[rror]"
        Finally
            Logger.Log("AfterSelect (" & stap & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Right click rebuilds the context menu texts around the clicked node's path and stores that
    ''' path in OpenFolderContextMenuItem.Tag. It selects the node first, which runs tv_AfterSelect,
    ''' and then shows the menu. Left clicks and clicks during an export do nothing here.
    ''' </summary>
    Private Sub tv_MouseDown(sender As Object, e As MouseEventArgs) Handles tv.MouseDown
        Logger.Log("tv_MouseDown")
        Try
            If _BusyExporting Then Exit Sub
            If e.Button = MouseButtons.Left Then
            ElseIf e.Button = MouseButtons.Right Then
                Dim node As TreeNode = tv.GetNodeAt(e.X, e.Y)
                If node Is Nothing Then Exit Sub
                Dim path As String = GetDir(GetNodePath(node), True)
                Dim str1 As String = My.Resources.Refresh & " '" & path & "'"
                Dim str2 As String = My.Resources.Find & " '" & path & "'"
                Dim str3 As String = My.Resources.Open & " '" & path & "'"
                OpenFolderContextMenuItem.Tag = path
                With RefreshContextMenuItem
                    .Text = str1
                    .ShortcutKeys = Keys.F5
                End With
                With FindContextMenuItem
                    .Text = str2
                    .ShortcutKeys = tsmiFind.ShortcutKeys
                End With
                OpenFolderContextMenuItem.Text = str3
                If Not tv.SelectedNode Is node Then
                    tv.SelectedNode = node
                    Application.DoEvents()
                End If
                ' Offsets by the tree's and form's locations plus fixed 5 and 80 pixel margins to
                ' place the menu near the cursor on screen.
                ContextMenuStrip1.Show(e.X + tv.Location.X + Location.X + 5, e.Y + tv.Location.Y + Location.Y + 80)
            End If
        Catch ex As Exception
            Logger.Error_("tv_MouseDown", ex.Message)
        End Try
    End Sub
#End Region

#Region "Contextmenu MsgData events"
    ''' <summary>
    ''' The Tag is used as a List(Of String) of folder paths, converted implicitly under Option
    ''' Strict Off. A path that does not exist is retried as the combo's directory plus its last
    ''' segment. For example, a missing "D:\Old\Inbox" becomes that directory followed by "\Inbox".
    ''' The first folder still not found shows a warning and stops the loop, so earlier folders stay
    ''' opened.
    ''' </summary>
    Private Sub context2OpenFolder_Click(sender As Object, e As EventArgs) Handles context2OpenFolder.Click
        Dim col As List(Of String) = context2OpenFolder.Tag
        If Not col Is Nothing Then
            Dim Dir As String
            For i As Integer = 0 To col.Count - 1
                Dir = GetDir(col.Item(i), True)
                If Not foDirectoryExists(Dir) Then
                    Dir = GetDir(tscbDirectories.Text, False) & Dir.Substring(Dir.LastIndexOf("\"))
                End If
                If FileIO.FileSystem.DirectoryExists(Dir) Then
                    If Dir.Contains(" ") Then
                        Library.MyShell("explorer.exe """ & Dir & """", AppWinStyle.NormalFocus, False, -1)
                    Else
                        Library.MyShell("explorer.exe " & Dir, AppWinStyle.NormalFocus, False, -1)
                    End If
                Else
                    MessageBox.Show(My.Resources.DirNotFound & Chr(13) & Chr(10) & Dir, My.Application.Info.ProductName,
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Joins the first cell of every selected row with CRLF, in SelectedRows order, then cuts the
    ''' trailing CRLF. For example, two rows a and b give "a" CRLF "b".
    ''' </summary>
    Private Sub context2CopyPath_Click(sender As Object, e As EventArgs) Handles context2CopyPath.Click
        Try
            Dim Clip As String = ""
            For Each DGVRow As DataGridViewRow In dgvMsgData.SelectedRows
                Clip &= DGVRow.Cells(0).Value & vbCrLf
            Next
            If Clip <> "" Then Clip = Clip.Substring(0, Clip.Length - vbCrLf.Length)
            Clipboard.SetText(Clip)
        Catch ex As Exception
            Logger.Error_("context2CopyPath_Click", ex.Message)
        End Try
    End Sub

    Private Sub context2OpenMsgfile_Click(sender As Object, e As EventArgs) Handles context2OpenMsgfile.Click
        OpenMsgFiles()
    End Sub

    ''' <summary>
    ''' Fills the info dialog from the single selected grid row and shows it modally. With zero or
    ''' several rows selected it returns without showing anything. The window title falls back to
    ''' the NoSubject resource when the title cell is empty.
    ''' </summary>
    Private Sub context2Info_Click(sender As Object, e As EventArgs) Handles context2Info.Click
        Try
            If InfoFrm Is Nothing Then
                ' The main screen position is recorded before InfoForm is constructed, and only on
                ' first creation.
                pMainScreenLeft = Me.Left
                pMainScreenTop = Me.Top
                InfoFrm = New InfoForm
            End If
            If dgvMsgData.SelectedRows.Count <> 1 Then Exit Sub
            With dgvMsgData.SelectedRows(0)
                With InfoFrm
                    FillTextboxWithColumnValue(.txtFile, "mi_MsgFile")
                    FillTextboxWithColumnValue(.txtTitle, "mi_Title")
                    FillTextboxWithColumnValue(.txtSubject, "mi_Subject")
                    FillTextboxWithColumnValue(.txtCC, "mi_CC")
                    FillTextboxWithColumnValue(.txtBCC, "mi_BCC")
                    FillTextboxWithColumnValue(.txtAttachments, "mi_Attachments")
                    FillTextboxWithColumnValue(.txtInOut, "mi_InOut")
                    If InfoFrm.txtInOut.Text = My.Resources.ColOut Then
                        'weetjenouwel waarom ik dit doe: Bij Uitgaande berichten is in IMAP "To" en "From" omgedraaid
                        FillTextboxWithColumnValue(.txtFrom, "mi_To")
                        FillTextboxWithColumnValue(.txtTo, "mi_From")
                    Else
                        FillTextboxWithColumnValue(.txtFrom, "mi_From")
                        FillTextboxWithColumnValue(.txtTo, "mi_To")
                    End If
                    FillTextboxWithColumnValue(.txtDBRef, "mi_DBRef")
                    FillTextboxWithColumnValue(.txtFormattedDateTime, "mi_MailID")
                    FillTextboxWithColumnValue(.txtVersion, "mi_MailToFile")
                End With
                InfoFrm.Text = "Info - " & CStr(IIf(.Cells("mi_Title").FormattedValue.ToString = "",
                                My.Resources.NoSubject, .Cells("mi_Title").FormattedValue))

                _SkipActivateMainscreen = True
                InfoFrm.ShowDialog(Me)
            End With
        Catch ex As Exception
            Logger.Error_("context2Info_Click", Err.Description)
        Finally
            _SkipActivateMainscreen = False
        End Try
    End Sub

    ''' <summary>
    ''' Copies the cell's FormattedValue, so the text matches what the grid displays. An unknown
    ''' column name throws, and the calling handler's Catch logs it.
    ''' </summary>
    Private Sub FillTextboxWithColumnValue(ByRef oTextBox As TextBox, ColumnName As String)
        oTextBox.Text = dgvMsgData.SelectedRows(0).Cells(ColumnName).FormattedValue.ToString
        If oTextBox.SelectedText <> "" Then
            oTextBox.SelectedText = oTextBox.Text
        End If
    End Sub
#End Region

#Region "RichTextBody events"

    ''' <summary>
    ''' Opens only absolute URIs whose scheme passes IsBrowsableLink. Any other link text, and any
    ''' failure to start the process, is ignored.
    ''' </summary>
    Private Sub rtbBody_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles rtbBody.LinkClicked
        Try
            Dim target As Uri = Nothing
            If Uri.TryCreate(e.LinkText, UriKind.Absolute, target) AndAlso IsBrowsableLink(target) Then
                Process.Start(e.LinkText)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Accepts http, https, mailto and ftp, compared ordinally and ignoring case, so "HTTP" also
    ''' passes.
    ''' </summary>
    Private Shared Function IsBrowsableLink(target As Uri) As Boolean
        Dim scheme As String = target.Scheme
        Return String.Equals(scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(scheme, Uri.UriSchemeMailto, StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(scheme, Uri.UriSchemeFtp, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub rtbBody_MouseHover(sender As Object, e As EventArgs) Handles rtbBody.MouseHover
        Dim t As String = e.GetType.ToString
    End Sub


#End Region


#Region "dgvMsgData events"
    ''' <summary>
    ''' An empty grid passes focus straight back to the tree. Otherwise the normal selection color
    ''' and the message buttons are restored, and _dgvFocus is stamped for the LostFocus check.
    ''' </summary>
    Private Sub dgvMsgData_GotFocus(sender As Object, e As EventArgs) Handles dgvMsgData.GotFocus
        Try
            If _BusyExporting Then Exit Sub
            Logger.Log("dgvMsgData_GotFocus")
            If dgvMsgData.Rows.Count = 0 Then
                tv.Focus()
                Exit Sub
            End If
            dgvMsgData.RowsDefaultCellStyle.SelectionBackColor = Color.Empty
            EnableDisableMsgButtons(dgvMsgData.SelectedRows.Count > 0)
            EnableDisableFindText(True)
            EnableDisableEditMenu(False)
            _dgvFocus = Now
            _ActiveControl = dgvMsgData
            StealBackFocus()
        Catch ex As Exception
            Logger.Error_("dgvMsgData_GotFocus", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The grid takes focus back if it loses focus less than pTimeDifference ticks after gaining
    ''' it, or less than that after the browser lost focus. The check is skipped while _ViaTreeview
    ''' is set or before _dgvFocus was ever stamped (Ticks 0). In all other cases the selection is
    ''' greyed and the message buttons and edit menu are disabled.
    ''' </summary>
    Private Sub dgvMsgData_LostFocus(sender As Object, e As EventArgs) Handles dgvMsgData.LostFocus
        Try
            If _BusyExporting Then Exit Sub
            Logger.Log("dgvMsgData_LostFocus")
            If Not _ViaTreeview And _dgvFocus.Ticks > 0 Then
                Dim t As Long = Now.Ticks
                ' Elapsed time since GotFocus in 100-nanosecond ticks.
                Dim d As Long = t - _dgvFocus.Ticks
                Logger.Value("Difference", d.ToString)
                If d < pTimeDifference Then
                    Logger.Log("Setting focus back to datagridview (dgv got and lost focus)")
                    dgvMsgData.Focus()
                    Exit Sub
                Else
                    d = t - _brwLostFocus.Ticks
                    If d < pTimeDifference Then
                        Logger.Log("Setting focus back to datagridview (dgv lost focus right after brw lost focus")
                        dgvMsgData.Focus()
                        Exit Sub
                    End If
                End If
            End If
            dgvMsgData.RowsDefaultCellStyle.SelectionBackColor = SystemColors.GrayText
            EnableDisableMsgButtons(False)
            EnableDisableEditMenu(False)
        Catch ex As Exception
            Logger.Error_("dgvMsgData_LostFocus", ex.Message)
        End Try
    End Sub

    Private Sub dgvMsgData_MouseHover(sender As Object, e As EventArgs) Handles dgvMsgData.MouseHover
        Try
            ' Puts the grid cursor back to default once the form itself shows the default cursor
            ' again.
            If Me.Cursor = Cursors.Default Then dgvMsgData.Cursor = Cursors.Default
        Catch ex As Exception
            Logger.Error_("dgvMsgData_MouseHover", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Searches the plain-text body case-insensitively, starting just after the current selection.
    ''' With a selection starting at index 10 and 5 characters long, InStr starts at one-based
    ''' position 16, which is zero-based index 15, the first character after the selection. A
    ''' cancelled or empty input does nothing, and a miss shows a warning titled with the search
    ''' text.
    ''' </summary>
    Private Sub tsmiFindText_Click(sender As Object, e As EventArgs) Handles tsmiFindText.Click
        If dgvMsgData.RowCount = 0 Then Exit Sub
        Dim s As String = ""
        Dim st As Integer
        Dim MyBox As New MyInputBox

        MyBox.Prompt = My.Resources.IBPrompt
        MyBox.Title = My.Resources.IBTitle
        MyBox.DefaultResponse = _FindText
        If MyBox.ShowDialog(Me) = DialogResult.OK Then s = MyBox.txtInput.Text
        MyBox = Nothing
        If s = "" Then Exit Sub
        _FindText = s
        _FindTextPos = rtbBody.SelectionStart + rtbBody.SelectionLength + 1
        st = InStr(_FindTextPos, rtbBody.Text, _FindText, CompareMethod.Text)
        If st > 0 Then
            _FindTextPos = st
            ' When the HTML browser is shown, only the browser receives focus. The stored position
            ' then comes from a zero-based, case-sensitive IndexOf on the document source.
            If brwHTMLBody.Visible Then
                _FindTextPos = brwHTMLBody.DocumentText.IndexOf(_FindText)
                brwHTMLBody.Focus()
            Else
                With rtbBody
                    .Focus()
                    ' Back to zero-based: a match at InStr position 20 selects from index 19.
                    .SelectionStart = _FindTextPos - 1
                    .SelectionLength = Len(_FindText)
                    .ScrollToCaret()
                    ' Colors the match magenta on white in the text box itself, so the highlight
                    ' remains after the selection moves.
                    .SelectionBackColor = Color.Magenta
                    .SelectionColor = Color.White
                    .Select(.SelectionStart, .SelectionLength)
                End With
            End If
        Else
            MessageBox.Show(My.Resources.TextNotFound, _FindText,
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' On the root node, refresh only rebuilds the drive list. Otherwise it records whether search
    ''' results are shown, rebuilds the drives, restores the directory text (falling back to
    ''' _PreviousDirectoriesText) and removes the cached dataset for the directory. It then reloads
    ''' with SelectPath. Both flags are reset in Finally, even when a step throws.
    ''' </summary>
    Private Sub tsmiRefresh_Click(sender As Object, e As EventArgs) Handles tsmiRefresh.Click
        If tv.SelectedNode Is tv.Nodes(0) Then
            AddDrives()
            Exit Sub
        End If
        Try
            Dim bHasSearchResults As Boolean = HasSearchResults()
            CheckSubdirs = True
            Dim sDir As String = Node2Path(tv.SelectedNode, False, False)
            AddDrives()
            If Not SetDirectoriesText(sDir) Then sDir = _PreviousDirectoriesText
            UpdateColumnValues()
            ' If the directory has vanished, selection moves to a higher node while _SkipEvent is
            ' set, so tv_AfterSelect does not load that node.
            If Not foDirectoryExists(sDir) Then
                _SkipEvent = True
                Dim MyNode As TreeNode = GetHigherNode(tv.SelectedNode)
                If Not MyNode Is Nothing Then tv.SelectedNode = MyNode
                _SkipEvent = False
            End If
            If bHasSearchResults Then
                _DSList.RemoveDS(sDir)
                ' With the find form's subdirectory option checked, entries under sDir are removed
                ' from the list as well.
                If _FindForm.chkSubdirs.Checked Then RemoveAllFromList(sDir)
                SetDirectoriesText(sDir)
                SelectPath()
                tv.SelectedNode.Expand()
            Else
                _DSList.RemoveDS(sDir)
                ' Collapsing and re-expanding an expanded node runs tv_BeforeExpand again, so its
                ' children are reread from disk.
                If tv.SelectedNode.IsExpanded Then
                    tv.SelectedNode.Collapse()
                    tv.SelectedNode.Expand()
                End If
                SetDirectoriesText(sDir)
                SelectPath()
            End If
        Catch ex As Exception
            Logger.Error_("tsmiRefresh_Click (F5)", ex.Message)
        Finally
            _SkipEvent = False
            CheckSubdirs = False
        End Try
    End Sub
#End Region

End Class
