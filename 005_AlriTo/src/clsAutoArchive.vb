' Shows a dialog for managing auto-archive rules and for starting or stopping their timed
' execution. Rules are kept as one string of "|"-separated entries, each holding five
' "*"-separated fields in grid column order: Outlook folder, include-subfolders flag, document
' folder, document name and schedule. Initialize repairs that string, restores column widths and
' fills the grid, then reads the flag settings and the interval. Add, edit and remove handlers
' keep m_ArchiveRules in step with the grid. The Closing handler writes columns, rules, settings
' and interval back to the registry.
Imports AlriTo.InteropForms

Public Class clsAutoArchive
    ''' <summary>
    ''' Initialize resets this to False. It becomes True only in the start, run-selected and
    ''' save-and-close handlers, and it is read through OK.
    ''' </summary>
    Private m_OK As Boolean = False
    Private m_WordTemplatesPath As String = M2FLib.GoodPath(System.AppDomain.CurrentDomain.BaseDirectory, True, "\")
    ''' <summary>
    ''' Loaded when the form is constructed and rebuilt on every add, edit or remove, so it always
    ''' mirrors the grid rows that the Closing handler saves.
    ''' </summary>
    Private m_ArchiveRules As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", "")
    ''' <summary>
    ''' Holds two flag characters: the first is execute-at-startup and the second is run-again, each
    ''' "1" or "0".
    ''' </summary>
    Private m_Settings As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Settings", "")
    Private m_BrowseFolderCaption1 As String = "Select the folder where the Rule Doc Templates (*.dotx) are located..."
    Private m_BrowseFolderCaption2 As String = "Select the folder where the Rule Documents will be saved..."
    Private m_BrowseFolderCaption3 As String = "Select the Template from which to create a new Rule Document..."
    Private m_InvalidPathErrorMsg As String = ""
    Private m_NotFoundErrorMsg As String = ""
    Private m_DocList As New List(Of String)
    ''' <summary>
    ''' Stops a repeated Initialize call from adding the saved rows to the grid a second time.
    ''' </summary>
    Private m_Initialized As Boolean = False


    Public Sub Initialize()

        Try
            ' FixArchiveRules runs on every call, including repeat calls, and the repaired string
            ' is written back only when it reports a change.
            If FixArchiveRules() Then
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", m_ArchiveRules, Microsoft.Win32.RegistryValueKind.String)
            End If
            ' The Finally block sets the flag even when loading failed, so a failed first load is
            ' not retried.
            If m_Initialized Then Exit Sub
            'setting datagridview position and columns width
            Try
                ' AA_Columns is written by the Closing handler as the row-header width followed by
                ' the widths of the visible columns. Exactly four items are expected, for example
                ' "40;100;80;60".
                Dim RuleColumnSettings As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Columns", "")
                If RuleColumnSettings <> "" Then
                    Dim ColumnsList As String() = RuleColumnSettings.Split(";")
                    If ColumnsList.Length <> 4 Then
                        PublicValues.LogError("Unexpected AA_Columns registry value: " & RuleColumnSettings, CStr(-311))
                    Else
                        With dgvRules
                            .RowHeadersWidth = CInt(ColumnsList(0))
                            ' Cix advances only when a column is visible, so saved widths are
                            ' applied in order to the visible columns among 1 to 4, and hidden
                            ' ones are skipped.
                            Dim Cix As Integer = 1
                            For Ix As Integer = 1 To 4
                                If .Columns(Ix).Visible Then
                                    .Columns(Ix).Width = CInt(ColumnsList(Cix))
                                    Cix = Cix + 1
                                End If
                            Next
                        End With
                    End If
                End If
            Catch ex As Exception
                PublicValues.LogError(ex.Message, "Initialize [Columns]")
            End Try
            If m_WordTemplatesPath.Trim = "" Then
                m_WordTemplatesPath = M2FLib.GoodPath(System.AppDomain.CurrentDomain.BaseDirectory, True, "\")
            End If
            PublicValues.LogValue("m_WordTemplatesPath", m_WordTemplatesPath)
            'go thru the saved rules
            Try
                ' Reset so that OK reports False until a closing button sets it again.
                m_OK = False
                Dim Rules() As String = m_ArchiveRules.Split("|")
                For Each s As String In Rules
                    If s <> "" Then
                        ' Entries that do not have exactly five fields are skipped without
                        ' logging. The second field is converted to Boolean for the checkbox
                        ' column.
                        Dim Elements() As String = s.Split("*")
                        Try
                            Dim Row() As Object
                            If Elements.Count = 5 Then
                                Row = New Object() {Elements(0), BasicFunctions.StringToBoolean(Elements(1)), Elements(2), Elements(3), Elements(4)}
                            Else
                                Continue For
                            End If
                            dgvRules.Rows.Add(Row)

                        Catch ex As Exception
                            PublicValues.LogError("Error in Rule. Elements.Count = " & Elements.Count.ToString, CStr(-553))
                        End Try
                    End If
                Next
                ' Overrides the value read at construction. Both Substring calls need at least two
                ' characters; a shorter value throws, and the interval and buttons setup below is
                ' then skipped.
                m_Settings = AutoArchive.GetAASettings()
                chkExecAtStartup.Checked = m_Settings.Substring(0, 1) = "1"
                chkRunAgain.Checked = m_Settings.Substring(1, 1) = "1"
                ' A missing interval defaults to 30, and values below 1 become 60, so "0" gives
                ' 60. Non-numeric text makes CInt throw, which is logged by the Catch below.
                Dim sInterval As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Interval", "")
                If sInterval = "" Then
                    sInterval = "30"
                End If
                If CInt(sInterval) < 1 Then sInterval = "60"
                NumericUpDown.Value = CInt(sInterval)
                EnableRuleExecutionButtons()
                ' With execute-at-startup checked, the timer on the first active explorer object
                ' is started as soon as the dialog loads.
                If chkExecAtStartup.Checked Then PublicValues.AddIn.GetOLActiveIExplorers(False)(0).TimerStarted = True
            Catch ex As Exception
                PublicValues.LogError(ex.Message, "Initialize [Rows]")
            End Try
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "Initialize")
        Finally
            m_Initialized = True
        End Try
    End Sub


    Public WriteOnly Property SimpleFolderBrowser As Boolean
        Set(value As Boolean)
            M2FLib.SimpleFldBrowser = value
        End Set
    End Property

    ReadOnly Property OK As Boolean
        Get
            Return m_OK
        End Get
    End Property

    WriteOnly Property InvalidPathErrorMsg As String
        Set(value As String)
            m_InvalidPathErrorMsg = value
        End Set
    End Property

    WriteOnly Property NotFoundErrorMsg As String
        Set(value As String)
            m_NotFoundErrorMsg = value
        End Set
    End Property

    WriteOnly Property FormTitle As String
        Set(value As String)
            ' The title always gets one leading space.
            Me.Text = " " & value
        End Set
    End Property

    Private Sub chkExecAtStartup_CheckedChanged(sender As Object, e As EventArgs) Handles chkExecAtStartup.CheckedChanged
        Try
            ' Replaces only the first flag character and keeps the rest. The handler also fires
            ' when Initialize sets Checked. An empty m_Settings makes Substring(1) throw, which is
            ' logged.
            m_Settings = IIf(CBool(chkExecAtStartup.Checked), "1", "0") & m_Settings.Substring(1)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "chkExecAtStartup_CheckedChanged")
        End Try

    End Sub

    Private Sub chkRunAgain_CheckedChanged(sender As Object, e As EventArgs) Handles chkRunAgain.CheckedChanged
        Try
            ' Rebuilds the setting as the first flag plus the new second flag, dropping any
            ' characters after two. The value is also pushed to PublicValues so it takes effect at
            ' once.
            m_Settings = m_Settings.Substring(0, 1) & IIf(CBool(chkRunAgain.Checked), "1", "0")
            PublicValues.RunRulesAgain = CBool(chkRunAgain.Checked)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "chkRunAgain_CheckedChanged")
        End Try
    End Sub

    Private Sub btnArchiveStart_Click(sender As Object, e As EventArgs) Handles btnArchiveStart.Click
        Try
            ' An empty ExecSingleRule and an ExecRuleNr of -1 select running every rule rather
            ' than one, before the timer is started.
            With PublicValues.AddIn.GetOLActiveIExplorers(False)(0)
                .ExecSingleRule = ""
                .ExecRuleNr = -1
                .TimerStarted = True
                ' Button states mirror TimerStarted, so exactly one of Start and Stop is enabled.
                btnArchiveStop.Enabled = .TimerStarted
            End With
            btnArchiveStart.Enabled = Not btnArchiveStop.Enabled
            PublicValues.RunRulesAgain = CBool(chkRunAgain.Checked)
            PublicValues.StartAutoArchive = True
            m_OK = True
            Close()
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnArchiveStart_Click")
        End Try
    End Sub

    Private Sub btnArchiveStop_Click(sender As Object, e As EventArgs) Handles btnArchiveStop.Click
        Try
            ' Stops the explorer timer and clears StartAutoArchive before closing. The Closing
            ' handler still saves the settings.
            PublicValues.AddIn.GetOLActiveIExplorers(False)(0).TimerStarted = False
            btnArchiveStop.Enabled = False
            btnArchiveStart.Enabled = True
            PublicValues.StartAutoArchive = False
            Close()
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnArchiveStop_Click")
        End Try
    End Sub

    Private Sub btnArchiveSelected_Click(sender As Object, e As EventArgs) Handles btnArchiveSelected.Click
        Try
            ' Passes the selected row's rule text and grid index to the explorer. The dialog
            ' closes only if StartExecutionNow returns True. With no selected row, SelectedRows(0)
            ' throws and the error is logged.
            btnArchiveStop.Enabled = PublicValues.AddIn.GetOLActiveIExplorers(False)(0).TimerStarted
            m_OK = True
            With PublicValues.AddIn.GetOLActiveIExplorers(False)(0)
                .ExecSingleRule = AutoArchive.RowToRule(dgvRules.SelectedRows(0))
                .ExecRuleNr = CType(dgvRules.SelectedRows(0), DataGridViewRow).Index
                If .StartExecutionNow() Then
                    Close()
                End If
            End With
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnArchiveSelected_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Writes nothing itself; persisting is left to the Closing handler, which runs on any close.
    ''' </summary>
    Private Sub btnSaveClose_Click(sender As Object, e As EventArgs) Handles btnSaveClose.Click
        PublicValues.RunRulesAgain = CBool(chkRunAgain.Checked)
        m_OK = True
        Close()
    End Sub

    ''' <summary>
    ''' Opens the rule editor modally. It returns False only if the interop form is unavailable or
    ''' an error occurs, so a cancelled edit still returns True.
    ''' </summary>
    Private Function RunArchiveRule(frmAutoArchive As clsAutoArchive, ByVal AddRule As Boolean, ByVal FormHeader As String) As Boolean
        Try
            Dim R As M2FForm = M2FForm.ArchiveRule
            If Not InteropFormAvailable(R) Then
                Return False
            End If
            PublicValues.LogMethod("RunArchiveRule", True)
            With frmArchiveRule
                .Initialize(FormHeader, m_WordTemplatesPath, AddRule)
                Dim ArchiveRule As DataGridViewRow = Nothing
                Dim NewRule, CurrentRule As String
                NewRule = ""
                CurrentRule = ""
                If AddRule Then
                    .OutlookFolder = ""
                    .IncludeSubfolders = False
                    .RuleDocFolder = ""
                    .RuleDocName = ""
                    ' A new rule defaults to the current time as "@HH:mm"; at 9:05 this gives
                    ' "@09:05".
                    .ScheduledDayTime = "@" & Now.Hour.ToString("00") & ":" & Now.Minute.ToString("00")
                Else
                    ArchiveRule = CType(dgvRules.SelectedRows(0), DataGridViewRow)
                    .OutlookFolder = CStr(ArchiveRule.Cells.Item(0).FormattedValue)
                    .IncludeSubfolders = BasicFunctions.StringToBoolean(CStr(ArchiveRule.Cells.Item(1).FormattedValue))
                    .RuleDocFolder = CStr(ArchiveRule.Cells.Item(2).FormattedValue)
                    .RuleDocName = CStr(ArchiveRule.Cells.Item(3).FormattedValue)
                    .ScheduledDayTime = CStr(ArchiveRule.Cells.Item(4).FormattedValue)
                    ' The text is captured before editing so a change can be detected
                    ' afterwards.
                    CurrentRule = AutoArchive.RowToRule(ArchiveRule)
                End If
                .ShowDialog(frmAutoArchive)
                ' Only a confirmed editor changes anything. Adding appends the row and joins the
                ' new rule with "|". Editing updates the selected row and rebuilds the whole
                ' string from the grid only when the rule text actually changed.
                If .Save Then
                    Dim Row() As Object = New Object() {.OutlookFolder, .IncludeSubfolders, .RuleDocFolder, .RuleDocName, .ScheduledDayTime}
                    NewRule = AutoArchive.RowToRule(Row)
                    If AddRule Then
                        dgvRules.Rows.Add(Row)
                        If m_ArchiveRules <> "" Then m_ArchiveRules += "|"
                        m_ArchiveRules += NewRule
                    Else
                        CType(dgvRules.SelectedRows(0), DataGridViewRow).SetValues(Row)
                        If CurrentRule <> NewRule Then
                            m_ArchiveRules = RulesFromGrid()
                        End If
                    End If
                End If
            End With
            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            Return False
        Finally
            PublicValues.LogMethod("RunArchiveRule", False)
        End Try
    End Function

    ''' <summary>
    ''' Runs on every close, so the rules and settings are persisted however the dialog is closed.
    ''' </summary>
    Private Sub clsAutoArchive_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If dgvRules.ColumnCount = 0 Then
                PublicValues.LogError("No columns inside datagridview!", "")
            Else
                Dim s As String = dgvRules.RowHeadersWidth.ToString & ";"
                ' Starts at index 1, so column 0 is never saved, and only visible columns
                ' contribute. This matches the width restore in Initialize.
                For Ix As Integer = 1 To (dgvRules.ColumnCount - 1) 'skip 1st (OLFolder)
                    If dgvRules.Columns.Item(Ix).Visible Then
                        s = s & dgvRules.Columns.Item(Ix).Width.ToString & ";"
                    End If
                Next
                ' Drops the trailing ";". When no column is visible, "40;" becomes "40".
                s = s.Substring(0, s.Length - 1)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Columns", s, Microsoft.Win32.RegistryValueKind.String)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", m_ArchiveRules, Microsoft.Win32.RegistryValueKind.String)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Settings", m_Settings, Microsoft.Win32.RegistryValueKind.String)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Interval", NumericUpDown.Value.ToString, Microsoft.Win32.RegistryValueKind.String)
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "clsAutoArchive_Closing")
        End Try
    End Sub

    Private Sub dgvRules_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvRules.RowsAdded
        EnableRulesButtons()
    End Sub

    Private Sub dgvRules_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvRules.CellFormatting
        Try
            If e.ColumnIndex = dgvRules.Columns("RuleDocName").Index Then
                Dim CurrentCell As DataGridViewCell = dgvRules.Rows(e.RowIndex).Cells(e.ColumnIndex)
                Dim OtherCell As DataGridViewCell = dgvRules.Rows(e.RowIndex).Cells(e.ColumnIndex - 1)
                ' The tooltip shows the full document path, built from the folder in the preceding
                ' column plus the name. A null cell value throws, and the empty Catch lets
                ' formatting continue silently.
                CurrentCell.ToolTipText = M2FLib.GoodPath(OtherCell.Value.ToString, True, "\") & CurrentCell.Value.ToString
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgvRules_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvRules.RowsRemoved
        EnableRulesButtons()
    End Sub

    Private Sub btnRulesAdd_Click(sender As Object, e As EventArgs) Handles btnRulesAdd.Click
        ' The limit of 100 matches the 100 per-rule characters kept in AA_Executed.
        If dgvRules.RowCount = 100 Then
            MsgBox("Maximum Rules allowed is 100", MsgBoxStyle.Exclamation, "MailToFile - Auto Archive")
            Exit Sub
        End If
        RunArchiveRule(Me, True, "Add Auto Archive Rule")
    End Sub

    Private Sub btnRulesEdit_Click(sender As Object, e As EventArgs) Handles btnRulesEdit.Click
        RunArchiveRule(Me, False, "Edit Auto Archive Rule")
    End Sub

    Private Sub btnRulesRemove_Click(sender As Object, e As EventArgs) Handles btnRulesRemove.Click
        If MsgBox("Remove selected Archive Rule?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MailToFile - Auto Archive") = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            Dim DeletedRule As String = ""
            ' AA_Executed is a two-digit day followed by one character per rule index, 102
            ' characters in all. A missing value is rebuilt with today's day and all zeros; any
            ' other length is padded with "0" or cut to 102.
            Dim ArchiveExecuted As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", "")
            Dim RuleNumber As Integer = -1
            If ArchiveExecuted.Length = 0 Then
                ArchiveExecuted = Now.Day.ToString("00") & "".PadRight(100, "0")
            End If
            If ArchiveExecuted.Length <> 102 Then
                ArchiveExecuted = ArchiveExecuted.PadRight(102, "0").Substring(0, 102)
            End If
            For Each Rule As DataGridViewRow In dgvRules.SelectedRows
                DeletedRule = AutoArchive.RowToRule(Rule)
                ' The index must be read before Remove, because a removed row no longer has its
                ' grid index.
                RuleNumber = Rule.Index
                dgvRules.Rows.Remove(Rule)
                If m_ArchiveRules <> "" Then
                    ' The saved rules are rebuilt from the remaining grid rows, so no empty entry
                    ' is left behind.
                    m_ArchiveRules = RulesFromGrid()
                End If
                ' Drops the deleted rule's character at position RuleNumber+2 and appends "0", so
                ' the length stays 102 and later rules shift down to match their new grid indexes.
                ' For RuleNumber 0, the day digits are kept and character 2 is removed.
                ArchiveExecuted = ArchiveExecuted.Substring(0, RuleNumber + 2) + ArchiveExecuted.Substring(RuleNumber + 3) & "0"
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", ArchiveExecuted, Microsoft.Win32.RegistryValueKind.String)
            Next

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnRulesRemove_Click" & "btnRulesRemove_Click")
        End Try
    End Sub

    Private Sub btnRulesRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRulesRemoveAll.Click
        If MsgBox("Are you sure you want to remove all Archive Rules?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MailToFile - Auto Archive") = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            dgvRules.Rows.Clear()
            m_ArchiveRules = ""
            ' Clearing every rule also resets AA_Executed to today's day and 100 zeros.
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", Now.Day.ToString("00") & "".PadRight(100, "0"), Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnRulesRemove_Click" & "btnRulesRemove_Click")
        End Try
    End Sub

    Private Sub EnableRuleExecutionButtons()
        btnArchiveSelected.Enabled = dgvRules.Rows.Count > 0
        ' Start is enabled only while execute-at-startup is unchecked, and Stop is its opposite.
        btnArchiveStart.Enabled = Not chkExecAtStartup.Checked
        btnArchiveStop.Enabled = chkExecAtStartup.Checked
    End Sub

    ''' <summary>
    ''' Called whenever rows are added or removed, so the edit, remove and run-selected buttons need
    ''' at least one rule.
    ''' </summary>
    Private Sub EnableRulesButtons()
        Dim HasRules As Boolean = dgvRules.Rows.Count > 0
        btnRulesEdit.Enabled = HasRules
        btnRulesRemove.Enabled = HasRules
        btnRulesRemoveAll.Enabled = HasRules
        btnArchiveSelected.Enabled = HasRules
    End Sub

    Private Function RulesFromGrid() As String
        Dim Rules As New List(Of String)
        For Each GridRow As DataGridViewRow In dgvRules.Rows
            ' The new-row placeholder is skipped. An empty grid yields "".
            If Not GridRow.IsNewRow Then Rules.Add(AutoArchive.RowToRule(GridRow))
        Next
        Return String.Join("|", Rules.ToArray())
    End Function

    Private Sub dgvRules_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRules.CellDoubleClick
        ' A double-click opens the editor for the currently selected row.
        btnRulesEdit_Click(Nothing, Nothing)
    End Sub

#Region "Text functions"

    Private Function FixArchiveRules() As Boolean
        Try
            Dim CheckRules As String = m_ArchiveRules
            Dim Changed As Boolean = False
            If CheckRules.Contains(";") Then
                Changed = True
                CheckRules = CheckRules.Replace(";", "*")
            End If
            Dim Corrected As String = ""
            Dim CheckRuleList As String() = CheckRules.Split("|")
            For Each Rule As String In CheckRuleList
                If Not Rule.StartsWith("\\") And Rule.Contains("\\") Then
                    Changed = True
                    Rule = Rule.Substring(Rule.IndexOf("\\"))
                End If
                If Rule.Split("*").Count = 5 Then
                    Corrected &= Rule & "|"
                Else
                    Changed = True 'invalid rule
                End If
            Next
            If Corrected = "" Then
                If Changed Then Corrected = CheckRules
            Else
                Corrected = Corrected.Substring(0, Corrected.Length - 1)
            End If
            If Changed Then m_ArchiveRules = Corrected
            Return Changed
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "FixArchiveRules")
            Return False
        End Try
    End Function

#End Region


End Class
