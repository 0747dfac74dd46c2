' Runs the main window's folder tree, message grid, title bar and saved settings, and offers small
' helpers for starting and finding Outlook and Excel. Paths are split into segment names by
' GetNodeNames, and Path2Node walks those names down the tree with GetRootNode and GetSubNode.
' LoadSettings and SaveSettings keep window state, size, splitter positions and column layout in
' the user-settings store under matching keys and codes. The window title doubles as state:
' DisplaySearchResults writes a search-results title, DisplayScreenHeader writes a folder title,
' and HasSearchResults reads which one is showing. SetEditMenuValues fills the shared EditValues
' flags, and AdjustContextMenu2 reads them right after to enable the grid's context menu.
Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drives whose UNC paths RemapDir matches against, in list order, so the first matching entry
    ''' wins.
    ''' </summary>
    Private _VisibleDrives As New List(Of MyDriveInfo)
    ''' <summary>
    ''' Loaded from the "RemapNetwork" setting, which defaults to True when nothing is stored.
    ''' </summary>
    Private _RemapNetwork As Boolean

    ''' <summary>
    ''' Created on demand by CheckFolderBrowser and dropped when it is called with KillObject, so
    ''' each showing can get a fresh dialog.
    ''' </summary>
    Private fldBrowser As FolderBrowserDialog
    ''' <summary>
    ''' Created lazily by CheckTitleForm and released by DisposeTitleForm; Nothing means no instance
    ''' exists yet.
    ''' </summary>
    Private tForm As TitleForm

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents context2Info As ToolStripMenuItem
    Friend WithEvents context2EditMove As ToolStripMenuItem
    Friend WithEvents context2EditCopy As ToolStripMenuItem
    Friend WithEvents context2EditDelete As ToolStripMenuItem
    Friend WithEvents context2EditRename As ToolStripMenuItem
    '=================================================
    '=================================================
    Private Function GetChildNode(ByRef RootNode As TreeNode, SubNodeName As String) As TreeNode
        ' pStep collects one letter per step reached, so the logged error shows how far the search
        ' got, for example "abcdd" means two top-level children were compared before the failure.
        Dim pStep As String = "a"
        Try
            ' With no root given, the search runs over the children of the tree's first top-level
            ' node.
            If RootNode Is Nothing Then 'Get from Root Node
                pStep &= "b"
                If tv.Nodes(0).Nodes IsNot Nothing Then
                    pStep &= "c"
                    For i = 0 To tv.Nodes(0).Nodes.Count - 1
                        pStep &= "d"
                        ' Matching ignores case, and the first child whose text matches is
                        ' returned.
                        If tv.Nodes(0).Nodes(i).Text.ToLower = SubNodeName.ToLower Then
                            pStep &= "e"
                            Return tv.Nodes(0).Nodes(i)
                        End If
                    Next
                End If
            Else 'Get from provided root node
                pStep &= "f"
                For i = 0 To RootNode.Nodes.Count - 1
                    pStep &= "g"
                    If RootNode.Nodes(i).Text.ToLower = SubNodeName.ToLower Then
                        pStep &= "h"
                        Return RootNode.Nodes(i)
                    End If
                Next
            End If
            ' Reached when no child matches, or when the chosen node has no children.
            pStep &= "i"
            Return Nothing
        Catch ex As Exception
            Logger.Error_("GetChildNode (" & pStep & ")", ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns a UNC path into a drive-letter path when it lies under one of the visible drives' UNC
    ''' roots. For example, with DrvUNCPath "\\srv\share", the input "\\srv\share\a\b" becomes
    ''' DrvName &amp; "a\b". If nothing matches, the input comes back unchanged.
    ''' </summary>
    Private Function RemapDir(NetworkPath As String) As String
        Try
            Dim RetVal As String = NetworkPath
            '=====================================
            For i = 0 To _VisibleDrives.Count - 1
                Dim uncDir As String = _VisibleDrives(i).DrvUNCPath
                ' Drives with an empty UNC path are skipped, since an empty prefix would match
                ' every path.
                If uncDir.Length > 0 Then
                    If NetworkPath.Length >= uncDir.Length Then
                        ' The prefix is compared without case, and the next character must be a
                        ' backslash or the end of the string. This way "\\srv\share" does not
                        ' match "\\srv\shareX\...".
                        If NetworkPath.Substring(0, uncDir.Length).ToLower = uncDir.ToLower AndAlso (NetworkPath.Length = uncDir.Length OrElse NetworkPath(uncDir.Length) = "\"c) Then
                            ' The backslash that follows the UNC root is dropped, so DrvName
                            ' supplies the separator before the remaining path.
                            RetVal = _VisibleDrives(i).DrvName & NetworkPath.Substring(uncDir.Length + 1)
                            Exit For
                        End If
                    End If
                End If
            Next
            Return RetVal
        Catch ex As Exception
            Logger.Error_("RemapDir", ex.Message)
            Return NetworkPath
        End Try
    End Function

    ''' <summary>
    ''' Splits a directory path into the node names used to walk the tree. For example, "C:\a\b"
    ''' gives the list "C:", "a", "b", with the first segment passed through GetDir with True. Empty
    ''' input gives an empty list.
    ''' </summary>
    Private Function GetNodeNames(DirectoryName As String) As List(Of String)

        Dim RetVal As New List(Of String)
        If DirectoryName = "" Then Return RetVal
        '-------------------------------
        Dim dirs() As String = GetDir(DirectoryName, False).Replace("/", "/\").Split(Chr(92))
        If dirs.Length > 0 Then
            If Not dirs(0) = "" Then
                RetVal.Add(GetDir(dirs(0), True))
            End If
        End If
        ' Empty segments, such as those from doubled or trailing backslashes, are dropped.
        For i = 1 To dirs.Length - 1
            If Not dirs(i) = "" Then RetVal.Add(dirs(i))
        Next
        '-----------------------------
        Return RetVal

    End Function

    ''' <summary>
    ''' Walks the tree along the path's segments. The first segment must equal a top-level node's
    ''' text exactly, and later segments match children without case. The result is Nothing as soon
    ''' as any segment has no node.
    ''' </summary>
    Private Function Path2Node(PathName As String) As TreeNode
        Dim PathList As List(Of String) = GetNodeNames(PathName)
        '----------------------------------------------------------------
        Dim aRootNode As TreeNode = GetRootNode(PathList(0))
        If aRootNode Is Nothing Then Return Nothing
        '----------------------------------------------------------------
        For i = 1 To PathList.Count - 1
            aRootNode = GetSubNode(aRootNode, PathList(i))
            If aRootNode Is Nothing Then Exit For
        Next
        '----------------------------------------------------------
        Return aRootNode
        '----------------------------------------------------------
    End Function

    ''' <summary>
    ''' The window state is read first because the size and start-position settings depend on it.
    ''' The debug flags follow, so that tracing is switched on before the rest is logged.
    ''' </summary>
    Private Sub LoadSettings()

        Try
            '=======================================================================================
            'Read current state of the window
            '0 = Normal
            '1 = Minimized
            '2 = Maximized
            Dim CurrentState As String = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "StartupScreen", "2", False)
            ' The codes 0, 1 and 2 match CStr(Me.WindowState) as written by SaveSettings, since
            ' FormWindowState's Normal, Minimized and Maximized are 0, 1 and 2. Any other stored
            ' text falls back to Normal.
            Select Case CurrentState
                Case "0"
                    Me.WindowState = FormWindowState.Normal
                Case "1"
                    Me.WindowState = FormWindowState.Minimized
                Case "2"
                    Me.WindowState = FormWindowState.Maximized
                Case Else
                    Me.WindowState = FormWindowState.Normal
            End Select
            '==============================================================
            'Debug Mode - should not be seen by users. Updated only via reg-file
            If GetDebugValue() Then
                Logger.LogIt = True
                Dim DirectValue As Boolean = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DebugDirect", "False", False)
                ' Logger.Direct is only ever turned on here; it is never reset to False.
                If DirectValue Then Logger.Direct = True
            End If
            '=================================================================
            Logger.MethodTrace("MainScreen_Load", True)
            '=========================================================================================
            'Screen dimensions and starting position if Normal
            '0 = custom
            '1 = center of screen
            '2 = Windows default
            Logger.Log("Reading Registry values...")
            ' The stored size is applied only when the window opens Normal, and such windows are
            ' always centred. Any other state uses the StartPos code instead.
            If Me.WindowState = FormWindowState.Normal Then
                ' Stored text is converted to Integer implicitly. A non-numeric value throws into
                ' the outer Catch, which skips every setting after this point.
                Dim FormW As Integer = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "FormWidth", "800", False)
                Dim FormH As Integer = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "FormHeight", "600", False)
                Dim s As New Size(FormW, FormH)
                Me.Size = s
                s = Nothing
                Me.StartPosition = FormStartPosition.CenterScreen
                '------------------------------------------------------------
                'Cannot save STARTPOS with position
                '------------------------------------------------------------
            Else
                Dim pStartPos As Integer = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "StartPos", "2", False)
                ' Codes outside 0 to 4 are forced to 2, the Windows default location, so the Case
                ' Else below only repeats that default.
                If pStartPos < 0 Or pStartPos > 4 Then pStartPos = 2
                Select Case pStartPos
                    Case 0
                        Me.StartPosition = FormStartPosition.Manual
                    Case 1
                        Me.StartPosition = FormStartPosition.CenterScreen
                    Case 2
                        Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                    Case 3
                        Me.StartPosition = FormStartPosition.WindowsDefaultBounds
                    Case 4
                        Me.StartPosition = FormStartPosition.CenterParent
                    Case Else
                        Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                End Select
            End If
            Logger.Value("StartPosition", Me.StartPosition.ToString)

            '================================================================================
            With SplitContainer1
                Try
                    ' Layout is suspended while the splitter moves, and ResumeLayout is called on
                    ' both the success and error paths so the container is never left suspended.
                    .SuspendLayout()
                    ' The stored width is clamped by CheckSplit so that both panels keep at least
                    ' their minimum size.
                    .SplitterDistance = CheckSplit(INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "TreeWidth", "340", False), SplitContainer1)
                    .ResumeLayout()
                Catch ex As Exception
                    Logger.Error_("LoadSettings -> SplitContainer1", ex.Message)
                    .ResumeLayout()
                End Try
            End With
            '-------------------------------------------------
            With SplitContainer2
                Try
                    .SuspendLayout()
                    .SplitterDistance = CheckSplit(INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "GridHeight", "340", False), SplitContainer2)
                    .ResumeLayout()
                Catch ex As Exception
                    Logger.Error_("LoadSettings -> SplitContainer2", ex.Message)
                    .ResumeLayout()
                End Try
            End With
            '======================================================
            'Get network re-mapping value
            _RemapNetwork = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "RemapNetwork", "True", False)
            '============================================================================================================
            'Get time-difference offset to DB in order for Submit-dates to draw correctly
            'Reason: For certain period of the year, Time Diff to DB is +1, for else +2.
            'This cannot be backed-out of the DB very easily why I have made it possible
            'to manually quick-fix it using the TimeTicks value
            '==============================================================
            Dim pTimeTicks As String = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_SETTINGS, "TimeTicks", "", False)
            ' Only a positive number replaces pTimeDifference. An empty or non-positive value
            ' keeps its current value, and non-numeric text throws into the outer Catch.
            If pTimeTicks <> "" Then
                If CLng(pTimeTicks) > 0 Then pTimeDifference = CLng(pTimeTicks) ''-- Change to your specific value
            End If
            '===========================================================

        Catch ex As Exception
            Logger.Error_("LoadSettings", ex.Message)
        Finally
            Logger.Log("LoadSettings complete")
        End Try

    End Sub

    ''' <summary>
    ''' Only the stored text "true", in any letter case, turns debug mode on. A missing value or any
    ''' other text gives False.
    ''' </summary>
    Private Function GetDebugValue() As Boolean
        Try
            Return CBool(INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DebugMode", "", False).ToLower = "true")
        Catch ex As Exception
            Logger.Error_("GetDebugValue", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clamps a saved splitter distance between Panel1MinSize and Width minus Panel2MinSize. For
    ''' example, with Width 800 and both minimums 25, a saved value of 900 becomes 775 and a saved
    ''' value of 10 becomes 25.
    ''' </summary>
    Private Function CheckSplit(SavedValue As Integer, SCObject As SplitContainer) As Integer
        Try
            Dim RetVal As Integer = SavedValue
            If RetVal < SCObject.Panel1MinSize Then RetVal = SCObject.Panel1MinSize
            If RetVal > SCObject.Width - SCObject.Panel2MinSize Then RetVal = SCObject.Width - SCObject.Panel2MinSize
            Return RetVal
        Catch ex As Exception
            Logger.Error_("CheckSplit", ex.Message)
            Return SavedValue
        End Try
    End Function

    Private Sub SaveSettings()

        Try
            '=======================================================================================
            'Save state of the window
            '0 = Normal
            '1 = Minimized
            '2 = Maximized
            Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "StartupScreen", CStr(Me.WindowState))
            ' The size is stored only for a Normal window, so closing while maximized or minimized
            ' keeps the last normal size.
            If Me.WindowState = FormWindowState.Normal Then
                Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "FormWidth", Me.Size.Width.ToString)
                Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "FormHeight", Me.Size.Height.ToString)
            End If
            '----------------------------------------------------------------------------------------------
            UpdateColumnValues()
            '------------------------------------------------
            Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "ColWidth", dgvColInfo.ColumnWidths)
            Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "ColDisplay", dgvColInfo.DisplayIndices)
            '------------------------------------------------
            With SplitContainer1
                Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "TreeWidth", .SplitterDistance.ToString)
            End With
            '----------------------------------------------------
            With SplitContainer2
                Call INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "GridHeight", .SplitterDistance.ToString)
            End With

        Catch ex As Exception
            Logger.Error_("SaveSettings", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' SelectedNode is ByRef because it can be swapped for its parent, and the caller's variable
    ''' then points at the node that was actually refreshed.
    ''' </summary>
    Private Sub RefreshNode(ByRef SelectedNode As TreeNode)
        '---------------------
        If SelectedNode Is Nothing Then Return
        '-----------------------------------
        If Not LocalNetwork.foDirectoryExists(GetNodePath(SelectedNode)) Then
            ' If the node's folder no longer exists, the refresh moves up one level, but only if
            ' the parent folder exists. Otherwise nothing is refreshed.
            Dim ParentNode As TreeNode = SelectedNode.Parent
            If ParentNode Is Nothing Then
                Exit Sub
            Else
                If LocalNetwork.foDirectoryExists(GetNodePath(ParentNode)) Then
                    SelectedNode = ParentNode
                Else
                    Exit Sub
                End If
            End If
        End If '-----> Root-node does not exist

        Try
            Me.Cursor = Cursors.WaitCursor
            Logger.Log("Refreshing " & GetNodePath(SelectedNode))
            ' The child nodes and grid rows are cleared before the header and grid are redrawn for
            ' the refreshed node.
            SelectedNode.Nodes.Clear()
            dgvMsgData.Rows.Clear()
            Call DisplayScreenHeader()
            Call DatagridDisplay()
        Catch ex As Exception
            ' On error the status text is blanked. The cursor is also reset again in Finally.
            Me.Cursor = Cursors.Default
            tsStatusLabel.Text = ""
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' With an empty FolderName, the selected tree node's folder is used instead. The title then
    ''' reads: quoted name shortened to 38, the SearchResults text, the row count with the Found
    ''' text, then " - " and the window text.
    ''' </summary>
    Private Sub DisplaySearchResults(FolderName As String, Optional ExportText As String = "")
        Try
            If FolderName = "" Then
                If tv.SelectedNode IsNot Nothing Then
                    FolderName = GetDir(GetNodePath(tv.SelectedNode), False)
                End If
            End If
            '----------------------------------------------------------
            Dim RetVal As String = "'" & ShortenedName(FolderName, 38) & "'"
            If ExportText = "" Then
                RetVal &= " " & My.Resources.SearchResults & " (" & dgvMsgData.Rows.Count.ToString & " " & My.Resources.Found & ")"
            Else
                ' An export text replaces the whole title, quoted folder name included, so the
                ' SearchResults text is absent and HasSearchResults returns False.
                RetVal = ExportText
            End If
            If _Interrupt Then RetVal &= " " & My.Resources.Interrupted
            RetVal &= " - " & MyWindowText()
            Me.Text = RetVal
        Catch ex As Exception
            Logger.Error_("DisplaySearchResults", ex.Message)
        End Try
    End Sub

    Private Function HasSearchResults() As Boolean
        ' Search mode is read back from the window title. This stays True only while the title
        ' contains the SearchResults resource text, which DisplaySearchResults adds unless
        ' ExportText replaces it. A title set by DisplayScreenHeader makes it False.
        ' Without that text (the string table's texts are left out here) no title shows it.
        Return My.Resources.SearchResults <> "" AndAlso Me.Text.ToLower.Contains(My.Resources.SearchResults.ToLower)
    End Function

    ''' <summary>
    ''' Sets the title to OverridingText, or to the selected node's folder when none is given. If
    ''' that comes out empty, the title is just MyWindowText.
    ''' </summary>
    Private Sub DisplayScreenHeader(Optional OverridingText As String = "")
        Try
            Dim RetVal As String = OverridingText
            If RetVal = "" Then
                RetVal = GetDir(GetNodePath(tv.SelectedNode), False)
            End If
            Me.Text = RetVal
            If _Interrupt Then Me.Text &= " " & My.Resources.Interrupted
            If Me.Text = "" Then
                Me.Text = MyWindowText()
            Else
                Me.Text &= " - " & MyWindowText()
            End If
            ' The directory box follows only the folder title, so an overriding text never lands
            ' in it.
            If OverridingText = "" Then tscbDirectories.Text = RetVal
        Catch ex As Exception
            Logger.Error_("DisplayScreenHeader", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the grid's context menu for the selected rows. Info needs exactly one row, and the
    ''' open-folder caption switches between its singular and plural resource texts.
    ''' </summary>
    Private Sub AdjustContextMenu2()
        Dim SceneRows As Integer = dgvMsgData.SelectedRows.Count
        Dim DirList As New List(Of String)
        '--------------------------
        context2Info.Enabled = CBool(SceneRows = 1)
        context2OpenFolder.Text = CStr(IIf(SceneRows = 1, My.Resources.OpenContainingFolder, My.Resources.OpenContainingFolders))
        '---------------------------------------------------------------------------------------------------------------------------------------
        Dim aDir As String
        Dim theLine As String
        For i = 0 To SceneRows - 1
            theLine = dgvMsgData.SelectedRows(i).Cells("mi_MsgFile").FormattedValue.ToString
            ' The folder is the text before the last backslash of the row's mi_MsgFile value.
            aDir = theLine.Substring(0, theLine.LastIndexOf("\"))
            ' A folder that no longer exists is replaced by the folder in the directory box, and
            ' the Contains check keeps each folder once in the list.
            If Not LocalNetwork.foDirectoryExists(aDir) Then aDir = GetDir(tscbDirectories.Text, False)
            If Not aDir = "" Then
                If Not DirList.Contains(aDir) Then DirList.Add(aDir)
            End If
        Next
        '----------------------------------------------
        If SceneRows > 0 Then context2OpenFolder.Tag = DirList
        '---------------------------------------------------
        SetEditMenuValues()
        '----------------------------------------------------------------------------------
        context2OpenFolder.Enabled = EditValues(0)
        context2EditMove.Enabled = EditValues(1)
        context2EditCopy.Enabled = EditValues(2)
        context2EditDelete.Enabled = EditValues(3)
        context2EditRename.Enabled = EditValues(4)


    End Sub

    ''' <summary>
    ''' EditValues always ends with five flags, in the order Open, Move, Copy, Delete and Rename.
    ''' They are created on the first call and reset to False on later calls.
    ''' </summary>
    Private Sub SetEditMenuValues()
        Dim SceneRows As Integer = dgvMsgData.SelectedRows.Count
        '----------------------------------------------------
        If EditValues.Count = 0 Then
            For i = 1 To 5
                EditValues.Add(False)
            Next
        Else
            For i = 0 To 4
                EditValues(i) = False
            Next
        End If
        '-----------------------------------------------------------------------------------------
        Dim Valid As Boolean
        ' Open, Move, Copy and Delete need the grid to have focus and at least one selected row.
        If dgvMsgData.Focused Then
            Valid = CBool(SceneRows > 0)
        Else
            Valid = False
        End If
        EditValues(0) = Valid ''-- Open
        EditValues(1) = Valid ''-- Move
        EditValues(2) = Valid ''-- Copy
        EditValues(3) = Valid ''-- Delete
        '=======================================================================================
        EditValues(4) = CBool(SceneRows = 1) ''-- Rename - Only one at a time

    End Sub

    ''' <summary>
    ''' The node's FullPath, joined with the tree's path separator, is passed through GetDir with
    ''' True. A missing node gives "".
    ''' </summary>
    Friend Function GetNodePath(ByRef aNode As TreeNode) As String
        If aNode Is Nothing Then Return ""
        Return GetDir(aNode.FullPath, True)
    End Function

    ''' <summary>
    ''' Unlike GetSubNode, this comparison is case-sensitive, so the first path segment must match
    ''' the root node's text exactly.
    ''' </summary>
    Private Function GetRootNode(RootNodeName As String) As TreeNode
        For i = 0 To tv.Nodes.Count - 1
            If tv.Nodes(i).Text = RootNodeName Then Return tv.Nodes(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first child whose text matches without case, or Nothing when RootNode is Nothing
    ''' or no child matches.
    ''' </summary>
    Private Function GetSubNode(ByRef RootNode As TreeNode, SubNodeName As String) As TreeNode
        If RootNode Is Nothing Then
            Return Nothing
        Else
            For i = 0 To RootNode.Nodes.Count - 1
                If RootNode.Nodes(i).Text.ToLower = SubNodeName.ToLower Then Return RootNode.Nodes(i)
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears any selection and puts the current cell on the first row's mi_MailID cell.
    ''' </summary>
    Private Sub DatagridDisplay()

        Try
            With dgvMsgData

                If .Rows.Count > 0 Then
                    If .SelectedRows.Count > 0 Then .ClearSelection()
                    .CurrentCell = .Rows(0).Cells("mi_MailID")
                End If
            End With
        Catch ex As Exception
            Logger.Error_("DatagridDisplay", ex.Message)
        Finally
            ' The grid is given focus even after an error, and SetEditMenuValues relies on that
            ' focus to enable the edit commands.
            dgvMsgData.Select()
        End Try
    End Sub

    ''' <summary>
    ''' Each word is stripped at most once, in list order, and the comparison is case-sensitive. For
    ''' example, "Re: Fw: x" with the list {"Re: ", "Fw: "} becomes "x", but with {"Fw: ", "Re: "}
    ''' it becomes "Fw: x", because "Fw: " is tested before "Re: " has been removed.
    ''' </summary>
    Private Function RemoveWords(Input As String, Words As List(Of String)) As String
        '----------------------------------------------------------------------------
        'Remove leading words from the input
        '-----------------------------------------
        Dim RetVal As String = Input
        For i = 0 To Words.Count - 1
            Dim EraseThis As String = Words(i)
            If RetVal.Length >= EraseThis.Length Then
                If RetVal.Substring(0, EraseThis.Length) = EraseThis Then
                    RetVal = RetVal.Substring(EraseThis.Length)
                End If
            End If
        Next
        '--------------------------------
        Return RetVal
        '--------------------------------
    End Function

    ''' <summary>
    ''' Only the first child is examined. It counts as a placeholder when its text is empty or its
    ''' Tag is Nothing, and then it is removed.
    ''' </summary>
    Private Sub RemoveTempNode(ByRef aNode As TreeNode)
        '==================================================
        'Verify existence of Tempnode (ie. which is not a pptnode)
        'and remove it
        '==========================================================
        If aNode Is Nothing Then Exit Sub
        If aNode.Nodes.Count = 0 Then Exit Sub
        If aNode.Nodes(0).Text = "" Then
            aNode.Nodes(0).Remove()
        Else
            If aNode.Nodes(0).Tag Is Nothing Then
                aNode.Nodes(0).Remove()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the folder part of FolderName, without case, to the selected node's path. For
    ''' example, "C:\Data\a.xlsx" tests "c:\data" after GetDir.
    ''' </summary>
    Private Function IsSelectedFolder(FolderName As String) As Boolean
        '----------------------------------------------------------
        'Determine if provided folder name is equal to selected
        'folder name (ie. TVName), either root- or child folder
        '------------------------------------------------------
        Dim pFolder As String = FolderName.ToLower
        Dim LastBackslash As Integer = pFolder.LastIndexOf("\")
        ' A last backslash at index 0 or 1, or no backslash at all, means there is no usable
        ' parent folder, so the result is False.
        If LastBackslash < 2 Then
            Return False
        Else
            Dim testDir As String = GetDir(pFolder.Substring(0, LastBackslash), True)
            Return testDir.Equals(GetDir(GetNodePath(tv.SelectedNode), True).ToLower)
        End If
    End Function

    ''' <summary>
    ''' Process names carry no ".exe", so "outlook" is compared against each running process name
    ''' without case.
    ''' </summary>
    Private Function OutlookRunning() As Boolean
        '------------------------------------------
        Dim Plist As Process() = Process.GetProcesses
        For Each theP As Process In Plist
            If theP.ProcessName.ToLower = "outlook" Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True once the launch call succeeds, which does not mean Outlook has finished
    ''' starting. The cursor is restored in every case.
    ''' </summary>
    Private Function StartOutlook() As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            Dim OutlookProcess As System.Diagnostics.Process = New System.Diagnostics.Process
            OutlookProcess.StartInfo.FileName = "Outlook.exe"
            OutlookProcess.Start()
            Application.DoEvents()
            Return True
        Catch ex As Exception
            Logger.Error_("StartOutlook", ex.Message)
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Same check as OutlookRunning, with "excel" as the process name.
    ''' </summary>
    Private Function ExcelRunning() As Boolean
        '----------------------------------------------------------------
        'Don't try to start Excel if its already running
        '---------------------------------------------
        Dim Plist As Process() = Process.GetProcesses
        For Each theP As Process In Plist
            If theP.ProcessName.ToLower = "excel" Then Return True
        Next
        Return False
    End Function

    Private Function StartExcel(Optional ExcelFile As String = "") As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            Dim ExcelProcess As System.Diagnostics.Process = New System.Diagnostics.Process
            '==============================================================================
            ExcelProcess.StartInfo.FileName = "Excel.exe"
            If Not ExcelFile = "" Then
                ' The file path is wrapped in double quotes (Chr(34)) so that a path with spaces
                ' reaches Excel as one argument.
                ExcelProcess.StartInfo.Arguments = Chr(34) & ExcelFile & Chr(34)
            End If
            '============================================================================================================
            ExcelProcess.Start()
            Application.DoEvents()
            Return True
        Catch ex As Exception
            Logger.Error_("StartExcel", ex.Message)
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Every process whose name matches without case is passed to SetActiveWindow. A matching
    ''' process that has no main window passes a zero handle.
    ''' </summary>
    Private Sub ActivateProcess(ProcessName As String)

        Try
            Dim Plist As Process() = Process.GetProcesses
            For Each pr In Plist
                If pr.ProcessName.ToLower.ToLower = ProcessName.ToLower Then
                    SetActiveWindow(pr.MainWindowHandle)
                End If
            Next
        Catch ex As Exception
            Logger.Error_("ActivateProcess", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Measures the first non-empty column header text in the row-header font and returns
    ''' MinimumValue of twice that height and 30. If every header text is empty, the grid's current
    ''' ColumnHeadersHeight is returned instead.
    ''' </summary>
    Private Function GetDesiredRowHeaderHeight() As Integer

        Dim TheHeight As Single = 0
        Dim SFont As Font = dgvMsgData.RowHeadersDefaultCellStyle.Font
        '----------------------------------------
        Using g As Graphics = Graphics.FromHwnd(Me.Handle)
        With dgvMsgData
            For i = 0 To .Columns.Count - 1
                Dim aText As String = .Columns(i).HeaderText
                If Not aText = "" Then
                    Dim Lngth As SizeF = g.MeasureString(aText, SFont)
                    If TheHeight < Lngth.Height Then TheHeight = Lngth.Height
                    Return MinimumValue(CInt((TheHeight * 2)), 30)
                End If
            Next
        End With
        End Using
        Return dgvMsgData.ColumnHeadersHeight
    End Function

    Private Function CheckFolderBrowser(Optional KillObject As Boolean = False) As Boolean
        '-------------------------------------------------------------------------------------
        'Folder browsing dialogue repeatedly grows in size if same instance is used
        'Best to re-instantiate it every time it is popped up
        '-----------------------------------------------------------------
        Try
            ' With KillObject, only the reference is dropped, so the next call without it builds a
            ' new dialog with the new-folder button shown.
            If KillObject Then
                If Not fldBrowser Is Nothing Then
                    fldBrowser = Nothing
                    Application.DoEvents()
                End If
                Return True
            End If
            If fldBrowser Is Nothing Then
                fldBrowser = New FolderBrowserDialog
                fldBrowser.ShowNewFolderButton = True
            End If
            Return True
        Catch ex As Exception
            Logger.Error_("CheckFolderBrowser", ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The title form is built once and reused until DisposeTitleForm. Its caption is the Rename
    ''' menu text with "&amp;" mnemonic markers removed.
    ''' </summary>
    Private Function CheckTitleForm() As Boolean

        Try
            If tForm Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                tForm = New TitleForm
                tForm.Text = tsmiRename.Text.Replace("&", "")
                Me.Cursor = Cursors.Default
            End If
            '---------------------------------------------------------------------
            Return True
        Catch ex As Exception
            Logger.Error_("CheckTitleForm", ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Disposes the title form and clears the field, so the next CheckTitleForm call builds a fresh
    ''' form. It returns True when there is nothing to dispose.
    ''' </summary>
    Private Function DisposeTitleForm() As Boolean

        Try
            If Not tForm Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                tForm.Dispose()
                tForm = Nothing
                Me.Cursor = Cursors.Default
            End If
            '-------------------------------------------------------------------
            Return True
        Catch ex As Exception
            Logger.Error_("DisposeTitleForm", ex.Message)
            Return False
        End Try


    End Function

End Class
