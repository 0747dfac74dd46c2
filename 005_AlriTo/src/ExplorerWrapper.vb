' Wraps one Outlook explorer window for the add-in, handling its command-bar buttons, its Activate
' and Close events and, optionally, inbox item events. Each button's Click handler opens one of
' the add-in's screens or actions, and the Start* methods call the same handlers with Nothing
' arguments so that other code, such as ribbon callbacks, can trigger them. A lazily created
' Windows Forms timer drives ProcessTick, which parses m_ExecSingleRule and runs either one
' numbered rule or every due rule, unless a global busy flag is set. When pIxtetro and SaveUnread
' are set at construction, the all-items ItemChange handler records the last changed mail and its
' tick count. The unread-items handlers then build ChangeItem from that mail and pass it to
' ChangeItem_PropertyChange, which asks whether to save a newly read mail and stores the answer in
' a user property. Explorer Close sets RemoveThis so the owner can drop the wrapper.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports System.Windows.Forms
Imports System.Threading
Imports System.Globalization
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports system.text
Imports Microsoft.Office.Core

Friend Class ExplorerWrapper

#Region "Properties"
    ''' <summary>
    ''' The wrapped explorer, which the owner assigns after construction. Its Activate event
    ''' captures the window handle, and its Close event marks this wrapper for removal.
    ''' </summary>
    Friend WithEvents ThisExplorer As Microsoft.Office.Interop.Outlook.Explorer
    ''' <summary>
    ''' The command-bar buttons are assigned from outside this class. Each one that is set raises
    ''' Click into the matching handler below, and several buttons share handlers.
    ''' </summary>
    Friend WithEvents OLMainScreenSaveAsFile As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuSaveAsFile As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuFileOpen As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLFileMenuInfoMailToFile As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLInfoMenuInfoMailToFile As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLOptionsMenuInfoMailToFile As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMaintenanceMenuInfoM2F As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLBackupMenuInfoM2F As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuLegacy As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuVeelToFile As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMainScreenFileOpen As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuViewColumn As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuRemoveEx As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLOptionsMenuDragDrop As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuAutoArchive As Microsoft.Office.Core.CommandBarButton
    Friend WithEvents OLMenuRegister As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Created on the first file-open click. Only index 0 is ever used, so all file-open clicks in
    ''' this explorer share one IFileOpen.
    ''' </summary>
    Friend FOInstances As List(Of IFileOpen)
    ''' <summary>
    ''' Created by the TimerStarted setter, whose interval comes from m_Timer at that moment. Each
    ''' Tick runs ProcessTick.
    ''' </summary>
    Friend WithEvents ArchiveTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Reused M2F_Mail built by the unread-inbox handlers from LastInboxMail. It is created once
    ''' and remade on each qualifying event.
    ''' </summary>
    Friend ChangeItem As M2F_Mail
    ''' <summary>
    ''' The email last reported by OLAllInboxItems_ItemChange. The unread handlers build ChangeItem
    ''' from this mail, not from the item their own event delivers.
    ''' </summary>
    Friend LastInboxMail As Outlook.MailItem

    ''' <summary>
    ''' Subscribed only in the constructor, and only when pIxtetro and SaveUnread were both set
    ''' then. Holding the collection in a WithEvents field keeps it referenced so it keeps raising
    ''' events.
    ''' </summary>
    Friend WithEvents OLAllInboxItems As Microsoft.Office.Interop.Outlook.Items
    ''' <summary>
    ''' Restricted to unread mails, so a mail leaving the unread set by being read raises ItemRemove
    ''' here while the same change raises ItemChange on OLAllInboxItems.
    ''' </summary>
    Friend WithEvents OLUnreadInboxItems As Microsoft.Office.Interop.Outlook.Items

    ''' <summary>
    ''' Entry ID of the mail last prompted in ChangeItem_PropertyChange, which sets m_EntryID to the
    ''' same value. While the two are equal and non-empty, every later call exits as a duplicate,
    ''' whatever mail it concerns. Only OLUnreadInboxItems_ItemRemove clears m_EntryID before
    ''' calling.
    ''' </summary>
    Private m_CI_EntryID As String = ""
    Private m_ExplorerID As Integer
    ''' <summary>
    ''' Becomes True only in the Finally of the Close handler.
    ''' </summary>
    Private m_RemoveThis As Boolean = False
    Private m_Closing As Boolean
    Private m_EntryID As String
    ''' <summary>
    ''' Re-entry guard for ChangeItem_PropertyChange. That method shows modal boxes and calls
    ''' DoEvents, so inbox events can call it again while it is running.
    ''' </summary>
    Private m_BusyPropertyChange As Boolean
    ''' <summary>
    ''' Cleared at the start of each ChangeItem_PropertyChange pass and set when that pass throws.
    ''' </summary>
    Private m_PropertyChangeError As Boolean
    ''' <summary>
    ''' Environment.TickCount taken when OLAllInboxItems_ItemChange recorded an email.
    ''' OLUnreadInboxItems_ItemRemove measures the gap from this value.
    ''' </summary>
    Private m_TimeInMs As Integer

    ''' <summary>
    ''' Explorer window handle. The hWnd property sets it, or the first successful lookup in
    ''' ThisExplorer_Activate does.
    ''' </summary>
    Private m_Hwnd As Integer
    ''' <summary>
    ''' Rule text parsed by ProcessTick. Its Finally resets this to "", so each assigned value
    ''' drives at most one tick.
    ''' </summary>
    Private m_ExecSingleRule As String = ""
    ''' <summary>
    ''' A value of -1 means no single rule is selected. ProcessTick does not reset it, so a number
    ''' set once stays in effect for later single-rule runs.
    ''' </summary>
    Private m_ExecRuleNr As Integer = -1

    ''' <summary>
    ''' Setting a positive value before activation stops ThisExplorer_Activate from looking the
    ''' handle up.
    ''' </summary>
    Friend Property hWnd() As Integer
        Get
            hWnd = m_Hwnd
        End Get
        Set(value As Integer)
            m_Hwnd = value
        End Set
    End Property

    Friend Property ExplorerID() As Integer
        Get
            ExplorerID = m_ExplorerID
        End Get
        Set(ByVal Value As Integer)
            m_ExplorerID = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only to callers. It turns True once the explorer has closed, so the owner can discard
    ''' this wrapper.
    ''' </summary>
    Friend ReadOnly Property RemoveThis() As Boolean
        Get
            RemoveThis = m_RemoveThis
        End Get
    End Property

    ''' <summary>
    ''' Input for the next ProcessTick. Together with a non-negative ExecRuleNr it selects
    ''' single-rule mode.
    ''' </summary>
    Friend Property ExecSingleRule() As String
        Get
            ExecSingleRule = m_ExecSingleRule
        End Get
        Set(ByVal Value As String)
            m_ExecSingleRule = Value
        End Set
    End Property

    Friend Property ExecRuleNr() As Integer
        Get
            ExecRuleNr = m_ExecRuleNr
        End Get
        Set(ByVal Value As Integer)
            m_ExecRuleNr = Value
        End Set
    End Property

#End Region 'Properties

    ''' <summary>
    ''' Runs a tick synchronously on the caller's thread, outside the timer, and returns
    ''' ProcessTick's result. Set ExecSingleRule and ExecRuleNr first, because ProcessTick clears
    ''' ExecSingleRule when it finishes.
    ''' </summary>
    Friend Function StartExecutionNow() As Boolean
        StartExecutionNow = ProcessTick()
    End Function

    ''' <summary>
    ''' Timer interval in milliseconds. The default of 60000 is one minute, and the constructor may
    ''' replace it from AA_Interval.
    ''' </summary>
    Private m_Timer As Integer = 60000
    Friend Sub New()
        Dim SettingName As String = "AutoArchive"
        ' The interval is read only while x0762 is False, and a valid interval sets x0762 True.
        ' Wrappers constructed afterwards therefore keep 60000 until Class_Terminate_Renamed
        ' clears x0762.
        If M2FRegSetting(SettingName, False) AndAlso Not x0762 Then
            Try
                Dim m_entries As String = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "AA_Interval", "-1")
                ' A missing AA_Interval comes back as the "-1" default. It is replaced by one
                ' minute, and "1" is written back to the registry.
                If m_entries = "-1" Then
                    m_entries = "1"
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "AA_Interval", "1", Microsoft.Win32.RegistryValueKind.String)
                End If
                ' AA_Interval is in minutes and may be fractional, and CSng parses it with the
                ' current culture. For example "1.5" gives 1.5 * 60000 = 90000 ms. Text that is
                ' not numeric throws and is logged by the Catch.
                m_Timer = CInt(CSng(m_entries) * 60000)
                ' A zero result leaves m_Timer at 0 and x0762 unset. TimerStarted later replaces 0
                ' with 1000 ms.
                If m_Timer = 0 Then
                    LogError("Invalid value for AutoArchive timer ('AA_Interval'): " + m_entries)
                Else
                    x0762 = True
                End If
            Catch ex As Exception
                LogError(ex.Message, "Set Timer in ExplorerWrapper.New")
            End Try
        End If

        ' This wiring happens only when pIxtetro and SaveUnread are both set at construction. The
        ' handlers check both again on each event.
        If pIxtetro Then
            SettingName = "SaveUnread"
            If M2FRegSetting(SettingName, False) Then
                ' The default Inbox folder supplies both collections, the unread-filtered one and
                ' the full one.
                Dim Folder As Microsoft.Office.Interop.Outlook.MAPIFolder = GetMAPIDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox, "", True)
                OLUnreadInboxItems = Folder.Items.Restrict("[Unread]=true")
                OLAllInboxItems = Folder.Items
            End If
        End If

    End Sub

    ''' <summary>
    ''' Releases the file-open instances and stops the archive timer. It is wrapped in Try so that a
    ''' cleanup failure is only logged.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        Try
            If Not FOInstances Is Nothing Then
                ' Iterating from the end keeps RemoveAt from shifting entries that have not yet
                ' been visited.
                For intTeller As Integer = FOInstances.Count - 1 To 0 Step -1
                    FOInstances.Item(intTeller) = Nothing
                    FOInstances.RemoveAt(intTeller)
                Next
                FOInstances = Nothing
            End If

            If Not ArchiveTimer Is Nothing Then
                ' Clearing x0762 lets the next wrapper's constructor read AA_Interval again.
                If x0762 OrElse ArchiveTimer.Enabled Then
                    ArchiveTimer.Enabled = False
                    x0762 = False
                End If
                ArchiveTimer = Nothing
            End If
        Catch ex As Exception
            LogError(ex.Message, "ExplorerWrapper.Class.Terminate")
        End Try
    End Sub 'Class_Terminate_Renamed

    ''' <summary>
    ''' The getter reports False when no timer exists yet. The setter creates the timer on first
    ''' use, so the interval is fixed then and later changes to m_Timer do not reach an existing
    ''' timer.
    ''' </summary>
    Friend Property TimerStarted() As Boolean
        Get
            If ArchiveTimer Is Nothing Then Return False
            TimerStarted = ArchiveTimer.Enabled
        End Get
        Set(ByVal Value As Boolean)
            If ArchiveTimer Is Nothing Then
                ArchiveTimer = New System.Windows.Forms.Timer()
                If m_Timer = 0 Then m_Timer = 1000
                ArchiveTimer.Interval = m_Timer
            End If
            ArchiveTimer.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Both Info buttons share InfoClick.
    ''' </summary>
    Private Sub OLFileMenuInfoMailToFile_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLFileMenuInfoMailToFile.Click
        InfoClick()
    End Sub

    Private Sub OLInfoMenuInfoMailToFile_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLInfoMenuInfoMailToFile.Click
        InfoClick()
    End Sub

    Private Sub OLMenuRegister_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuRegister.Click
        Try
            ' Uses And rather than AndAlso, so GetOLVersionShort is always called. With a major
            ' version below 5 on Outlook 16 or later, only an information message appears and
            ' registration does not run.
            If My.Application.Info.Version.Major < 5 And GetOLVersionShort() >= 16 Then
                MsgBox(LAN().ResString(140, ILang.ResStringType.RSCaptions), MsgBoxStyle.Information, "MailToFile")
            Else
                ' The ConfigKey setting is deleted only after the registration screen reports
                ' success.
                If RunRegistrationScreenNET() Then
                    DeleteM2FRegValue(M2FRegType.MailToFile_SETTINGS, "ConfigKey")
                End If
            End If
        Catch ex As Exception
            LogError(ex.Message, "OLMenuRegister_Click")
        End Try
    End Sub

    ''' <summary>
    ''' The Static locals live per wrapper instance across clicks. After debug mode has been
    ''' switched once, TooManyTimes makes every later click show only the warning.
    ''' </summary>
    Private Sub OLMaintenanceMenuInfoM2F_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMaintenanceMenuInfoM2F.Click
        Static TooManyTimes As Boolean
        If TooManyTimes Then
            MsgBox(LAN().ResString(20, ILang.ResStringType.RSCommon), MsgBoxStyle.Exclamation, "MailToFile") : Exit Sub
        End If
        Static Teller As Short
        Dim Pw As String = REG().RegINIValue(IReg.RegKey.User_Settings, "LogPw")
        ' Each pass increments the static Teller. An empty entry, which InputBox returns on
        ' Cancel, leaves the method. Because Teller persists until a correct entry, attempts add
        ' up across clicks: three wrong entries, Cancel, then any entry on the next click makes
        ' Teller 4 and is rejected.
        Do
            Teller = Teller + 1
            Pw = InputBox(LAN().ResString(2, ILang.ResStringType.RSInputBoxes), LAN().ResString(3, ILang.ResStringType.RSInputBoxes), Pw)
            ' Like with an empty pattern matches only the empty string.
            If Pw Like "" Then Exit Sub
            If Teller > 3 Then
                MsgBox(LAN().ResString(21, ILang.ResStringType.RSCommon), MsgBoxStyle.Critical, "MailToFile") : x0795 = ">3 TimesPw: " & Pw
            ElseIf CorrectPw(Pw) Then
                Teller = 0
                SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "LogPw", Pw, Microsoft.Win32.RegistryValueKind.String)
                x0795 = "CorrectPw: " & Pw
                GetUpdateInfo(CurrentAppVersion(), DefaultAccountInfo)
                Exit Do
            Else
                x0795 = "FalsePw: " & Pw
                MsgBox(LAN().ResString(21, ILang.ResStringType.RSCommon), MsgBoxStyle.Critical, "MailToFile")
            End If
            ' The failed and over-limit branches reach this call. The correct branch calls
            ' GetUpdateInfo itself before leaving the loop.
            GetUpdateInfo(CurrentAppVersion(), DefaultAccountInfo)
        Loop
        ' Offers the opposite of the current debug state. Switching on also writes LogReader, and
        ' both paths save DebugMode to the registry before TooManyTimes is set.
        If REG().DebugMode Then
            If MsgBox(LAN().ResString(23, ILang.ResStringType.RSCommon), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MailToFile") = MsgBoxResult.Yes Then
                REG().DebugMode = False
                SetM2FRegValue(M2FRegType.FileOpen_USER_SETTINGS, "DebugMode", "False", Microsoft.Win32.RegistryValueKind.String)
                MsgBox(LAN().ResString(25, ILang.ResStringType.RSCommon), MsgBoxStyle.Information, "MailToFile")
                x0787 = "Uit;" & Pw : TooManyTimes = True
            End If
        Else
            If MsgBox(LAN().ResString(22, ILang.ResStringType.RSCommon), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MailToFile") = MsgBoxResult.Yes Then
                REG().DebugMode = True
                SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "LogReader", "31", Microsoft.Win32.RegistryValueKind.String)
                SetM2FRegValue(M2FRegType.FileOpen_USER_SETTINGS, "DebugMode", "True", Microsoft.Win32.RegistryValueKind.String)
                MsgBox(LAN().ResString(24, ILang.ResStringType.RSCommon), MsgBoxStyle.Information, "MailToFile")
                x0787 = "Aan;" & Pw : TooManyTimes = True
            End If
        End If
    End Sub

    Private Sub OLBackupMenuInfoM2F_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLBackupMenuInfoM2F.Click
        If Not RunBackupNET() Then MsgBox(LAN().ResString(52, ILang.ResStringType.RSErrors), MsgBoxStyle.Critical, "MailToFile")
    End Sub

    ''' <summary>
    ''' The handler's position argument is the explorer's Left edge. OLMenuFileOpen and
    ''' StartFileOpen also route here.
    ''' </summary>
    Private Sub OLMainScreenFileOpen_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMainScreenFileOpen.Click
        Try
            If FOInstances Is Nothing Then FOInstances = New List(Of IFileOpen)
            If FOInstances.Count = 0 Then FOInstances.Add(New IFileOpen)
            FOInstances(0).RunFileOpen(ThisExplorer.Left)
        Catch ex As Exception
            LogError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the current folder to a new, late-bound Excel workbook, one row per item. The thread
    ''' culture is set to en-US first and is not restored, so it stays on this thread afterwards.
    ''' </summary>
    Private Sub exporttoexcel()
        If MsgBox("Export current folder to Excel?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "exporttoexcel") = MsgBoxResult.No Then Exit Sub
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            ' The style AbortRetryIgnore (2) + OkCancel (1) sums to 3, which equals YesNoCancel.
            ' The box therefore offers Yes, No and Cancel, matching the question.
            Dim ChooseDate As MsgBoxResult = MsgBox("'Inbox' (Yes) or 'Sent Items' (No)?", MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, "exporttoexcel")
            Dim fld As Outlook.MAPIFolder = AddIn.Application.ActiveExplorer().CurrentFolder
            Dim Items As Outlook.Items = fld.Items
            ' Yes sorts ascending by ReceivedTime and No by SentOn. Cancel exits before Excel
            ' starts, but the Finally still shows "Ready".
            If ChooseDate = MsgBoxResult.Yes Then
                Items.Sort("[ReceivedTime]", False)
            ElseIf ChooseDate = MsgBoxResult.No Then
                Items.Sort("[SentOn]", False)
            Else
                Exit Sub
            End If
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim xlApp As Object = CreateObject("Excel.Application")
            Dim xlBook As Object = xlApp.Workbooks.Add
            Dim xlSheet As Object = xlBook.Worksheets(1)
            Dim xlRange As Object = xlSheet.Range("A1")
            Dim xlRow As Integer = 1
            Dim xlCol As Integer = 1
            ' Excel stays hidden while the cells are filled and is shown at the end. UserControl
            ' True keeps it open for the user after this code's references go away.
            xlApp.Visible = False
            xlApp.UserControl = True

            ' Header row: A1 holds the folder name as ">name<:", and B1 to E1 hold column labels.
            ' Data rows put the sender name in column A.
            Dim CellValue As String = ">" & fld.Name & "<:"
            SetXlValue(xlRange, xlRow, xlCol, CellValue)
            xlCol += 1
            SetXlValue(xlRange, xlRow, xlCol, "Subject")
            xlCol += 1
            SetXlValue(xlRange, xlRow, xlCol, "ReceivedTime")
            xlCol += 1
            SetXlValue(xlRange, xlRow, xlCol, "SentOn")
            xlCol += 1
            SetXlValue(xlRange, xlRow, xlCol, "CreationTime")

            Dim TotalItems As Integer = Items.Count
            Dim iTeller As Integer = 1
            xlRow = 2
            LogMessage("exporttoexcel")
            ' Outlook Items is 1-based, so indexes run from 1 to Count, and item n is written to
            ' row n + 1.
            Do While iTeller <= TotalItems
                Dim OneItem As Object = Items(iTeller)
                Try
                    LogMessage("Subject of " & iTeller.ToString() & " is " & OneItem.subject)
                Catch ex As Exception
                End Try
                xlCol = 1
                ' Each property is read in its own Try, so an item lacking one, such as a non-mail
                ' item without a sender, gets "<err>" in that cell only.
                Try
                    CellValue = OneItem.sender.name
                Catch err As Exception
                    CellValue = "<err>"
                End Try
                SetXlValue(xlRange, xlRow, xlCol, CellValue)
                xlCol += 1
                Try
                    CellValue = OneItem.subject
                Catch err As Exception
                    CellValue = "<err>"
                End Try
                SetXlValue(xlRange, xlRow, xlCol, CellValue)
                xlCol += 1
                Try
                    ' Times are written as an 8-digit date, a space and a 6-digit time. The
                    ' leading apostrophe makes Excel store the value as text rather than convert
                    ' it.
                    CellValue = "'" & Format(OneItem.receivedtime, "yyyyMMdd HHmmss").ToString
                Catch err As Exception
                    CellValue = "<err>"
                End Try
                SetXlValue(xlRange, xlRow, xlCol, CellValue)
                xlCol += 1
                Try
                    CellValue = "'" & Format(OneItem.senton, "yyyyMMdd HHmmss").ToString
                Catch err As Exception
                    CellValue = "<err>"
                End Try
                SetXlValue(xlRange, xlRow, xlCol, CellValue)
                xlCol += 1
                Try
                    CellValue = "'" & Format(OneItem.creationtime, "yyyyMMdd HHmmss").ToString
                Catch err As Exception
                    CellValue = "<err>"
                End Try
                SetXlValue(xlRange, xlRow, xlCol, CellValue)
                xlRow += 1
                iTeller += 1
            Loop

            xlApp.Visible = True
            LogMessage("exporttoexcel>" & "End")
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, "exporttoexcel")
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("Ready", MsgBoxStyle.Information, "exporttoexcel")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one cell at (row, column) relative to A1 and pumps messages so Outlook stays
    ''' responsive during long exports. It returns 1 on success, or 0 after logging the value that
    ''' failed. The callers in this class ignore the result.
    ''' </summary>
    Private Function SetXlValue(ByVal xlRange As Object, ByVal xlRow As Integer, ByVal xlCol As Integer, ByVal CellValue As String) As Integer
        Try
            Dim Cells As Object = xlRange.Cells(xlRow, xlCol)
            Cells.Value = CellValue
            System.Windows.Forms.Application.DoEvents()
            SetXlValue = 1
        Catch xlReadErr As Exception
            PublicValues.Logger.Value("CellValue", CellValue)
            SetXlValue = 0
        End Try
    End Function

    Private Sub OLMainScreenSaveAsFile_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMainScreenSaveAsFile.Click
        Try
            LogMethod("OLMainScreenSaveAsFile_Click", True)
            LogMessage("OLMainScreenSaveAsFile_Click vanuit Explorer " & GetExplorerInfo(m_ExplorerID))
            LogValue("AddIn.GetActiveExplorer", AddIn.GetActiveExplorer.ToString)
            ' x0271 is called only when EindDatumBereikt returns False. In either case the
            ' foreground window is logged afterwards.
            If Not EindDatumBereikt() Then AddInCode.x0271()
            LogMessage("Foregroundwindow after x0271 = " & GetForegroundWindowHandle().ToString())
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("OLMainScreenSaveAsFile_Click", False)
        End Try

    End Sub

    Private Sub OLMenuFileOpen_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuFileOpen.Click
        OLMainScreenFileOpen_Click(Ctrl, CancelDefault)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: the AATimerOff answer, then the license, then an
    ''' already-running save, then the offline state. Each failing check ends the click.
    ''' </summary>
    Private Sub OLMenuLegacy_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuLegacy.Click
        Try
            '=============
            '= Outlook_Legacy
            '=============
            LogMethod("Outlook_Legacy", True)

            If Not AATimerOff() Then Exit Sub 'AutoArchive cancelling answer given ?
            Logger.TimerReset()
            ' Or evaluates all four comparisons, calling MailToFileLicense four times. Any of the
            ' four states shows Reclame instead of running.
            If MailToFileLicense() = LicenseType.NotRegistered Or MailToFileLicense() = LicenseType.Reminder3x Or MailToFileLicense() = LicenseType.ReminderTrial Or MailToFileLicense() = LicenseType.UnRegistered Then
                Reclame(False, False, True)
                Exit Sub
            End If

            ' While pLegacyRunning or pManyToFileRunning is set, a click cancels the running save and hides StScr
            ' instead of starting another.
            If pLegacyRunning Or pManyToFileRunning Then
                StScr().CancelSaving = True
                StScr().Verberg()
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If

            ' Legacy runs only when IsOffline returns True. Otherwise message 94 is shown with
            ' "Legacy" inserted.
            If Not IsOffline() Then
                LogMessage("Not offline - aborting")
                MsgBox(LAN().ResString(94, ILang.ResStringType.RSMsgBoxes, "Legacy"), MsgBoxStyle.Exclamation, "MailToFile - Legacy")
            Else
                RunLegacyNET()
            End If
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("Outlook_Legacy", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same check sequence as Legacy, plus a refusal while the AddIn.x0388 folder holds items.
    ''' </summary>
    Private Sub OLMenuVeelToFile_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuVeelToFile.Click
        Try
            '======================
            '= Outlook_ManyToFile
            '======================
            LogMethod("Outlook_ManyToFile", True)

            If Not AATimerOff() Then Exit Sub
            Logger.TimerReset()

            If MailToFileLicense() = LicenseType.NotRegistered Or MailToFileLicense() = LicenseType.Reminder3x Or MailToFileLicense() = LicenseType.ReminderTrial Or MailToFileLicense() = LicenseType.UnRegistered Then
                Reclame(False, False, True)
                Exit Sub
            End If

            If pLegacyRunning Or pManyToFileRunning Then
                StScr().CancelSaving = True
                StScr().Verberg()
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If

            Dim Folder As Microsoft.Office.Interop.Outlook.MAPIFolder
            ' ManyToFile refuses to start while the folder AddIn.x0388 still holds items.
            If Not AddIn.x0388 Is Nothing Then
                Folder = AddIn.x0388
                If Folder.Items.Count > 0 Then
                    MsgBox(LAN().ResString(59, ILang.ResStringType.RSMsgBoxes, Folder.Name), MsgBoxStyle.Exclamation, "MailToFile")
                    LogMessage("ManyToFile not started because there are mails in m2f Temp!")
                    Exit Sub
                End If
                Folder = Nothing
            End If

            ' As with Legacy, ManyToFile starts only when IsOffline returns True.
            If Not IsOffline() Then
                LogMessage("Not offline - aborting")
                MsgBox(LAN().ResString(94, ILang.ResStringType.RSMsgBoxes, "ManyToFile"), MsgBoxStyle.Exclamation, "MailToFile - ManyToFile")
            Else
                RunManyToFileNET()
            End If
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("Outlook_ManyToFile", False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the column. When it is visible, the user confirms removal and a failed removal shows
    ''' LatestErrorMsg. When it is not visible, the user confirms before AddColumn runs.
    ''' </summary>
    Private Sub OLMenuViewColumn_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuViewColumn.Click
        Try
            LogMethod("OLMenuViewColumn_Click", True)
            Logger.TimerReset()
            Dim ActExpl As Microsoft.Office.Interop.Outlook.Explorer = ThisExplorer
            If ColumnVisible(ActExpl) Then
                ' The AutoColumnLabel setting, defaulting to ">]", is inserted into the
                ' confirmation text.
                If MsgBox(LAN().ResString(170, ILang.ResStringType.RSCaptions, GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "AutoColumnLabel", ">]")), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MailToFile") = MsgBoxResult.No Then Exit Sub
                If Not RemoveColumn(ActExpl) Then
                    MsgBox(LAN().ResString(171, ILang.ResStringType.RSCaptions) & vbNewLine & vbNewLine & LatestErrorMsg(), MsgBoxStyle.Exclamation, "MailToFile")
                End If
            Else
                If MsgBox(LAN().ResString(207, ILang.ResStringType.RSCaptions), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "MailToFile") = MsgBoxResult.No Then Exit Sub
                AddColumn(ActExpl)
            End If
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("OLMenuViewColumn_Click", False)
        End Try
    End Sub

    Private Sub OLOptionsMenuInfoMailToFile_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLOptionsMenuInfoMailToFile.Click
        Try
            '===================
            '= Outlook_Options
            '===================
            LogMethod("Outlook_Options", True)

            'NOODZAKELIJK voor foutloze verwerking
            Call FixSpecificRegValues()
            'Start scherm voor instelling opties
            RunOptionsScreenNET()

        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("Outlook_Options", False)
        End Try
    End Sub

    Private Sub OLOptionsMenuDragDrop_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLOptionsMenuDragDrop.Click
        Try
            ' Opens the drag-drop window offset into the explorer by 10% of its width and 20% of
            ' its height. For example, Left 100, Width 1000, Top 50 and Height 800 give position
            ' (200, 210).
            RunDragDropNET(ThisExplorer.Left + CInt(ThisExplorer.Width * 0.1), ThisExplorer.Top + CInt(ThisExplorer.Height * 0.2))
        Catch ex As Exception
            LogError(ex.Message, "DragDrop")
        End Try
    End Sub

    ''' <summary>
    ''' State for the handle lookup in ThisExplorer_Activate, which gives up after m_TryMax failed
    ''' attempts.
    ''' </summary>
    Private m_GetHandle As Boolean = True
    Private m_Try As Integer = 1
    Private Const m_TryMax As Integer = 5
    ''' <summary>
    ''' While no handle is known, each activation tries GetSafeExplorerHandle once. Attempts 1 to 5
    ''' are logged, and after the fifth failure m_Try is 6, which exceeds 5, so lookups stop and the
    ''' handle stays 0 unless set through hWnd.
    ''' </summary>
    Private Sub ThisExplorer_Activate() Handles ThisExplorer.Activate
        Try
            If m_Hwnd > 0 Then m_GetHandle = False
            If m_GetHandle Then
                m_Hwnd = GetSafeExplorerHandle(ThisExplorer)
                If m_Hwnd > 0 Then
                    m_GetHandle = False
                Else
                    LogValue("Try to get handle attempt nr.", m_Try.ToString)
                    m_Try += 1
                    If m_Try > m_TryMax Then
                        LogError("Trying to get handle failed")
                        m_GetHandle = False
                    End If
                End If
            End If

            ' Runs on every activation for as long as x0801 stays False.
            If Not x0801 Then
                LogMessage("Trying to enable ribbon controls")
                AddInCode.FixRibbonCaption()
            End If
        Catch ex As Exception
            LogError(ex.Message, "ThisExplorer_Activate")
        End Try
    End Sub

    ''' <summary>
    ''' Returns "n (handle)" when the lookup works. If it throws, the Catch returns only the number
    ''' already in retStr.
    ''' </summary>
    Private Function GetExplorerInfo(ExplNr As Integer) As String
        Dim retStr As String = ""
        Try
            retStr = ExplNr.ToString()
            retStr &= " (" & AddIn.GetOLActiveIExplorers(False)(ExplNr).hWnd.ToString & ")"
            Return retStr
        Catch ex As Exception
            LogError(ex.Message, "GetExplorerInfo")
            Return retStr
        End Try
    End Function

    ''' <summary>
    ''' The Start* methods pass Nothing for the button and a literal False for CancelDefault. None
    ''' of the handlers reads Ctrl or assigns CancelDefault, so these values are enough.
    ''' </summary>
    Friend Sub StartMailToFile()
        LogMessage("Starting MailToFile...")
        OLMainScreenSaveAsFile_Click(Nothing, False)
    End Sub
    Friend Sub StartFileOpen()
        OLMainScreenFileOpen_Click(Nothing, False)
    End Sub
    Friend Sub StartManyToFile()
        OLMenuVeelToFile_Click(Nothing, False)
    End Sub
    Friend Sub StartLegacy()
        OLMenuLegacy_Click(Nothing, False)
    End Sub
    Friend Sub StartInfoMailToFile()
        OLInfoMenuInfoMailToFile_Click(Nothing, False)
    End Sub
    Friend Sub StartRegister()
        OLMenuRegister_Click(Nothing, False)
    End Sub
    Friend Sub StartViewColumnAdd()
        OLMenuViewColumn_Click(Nothing, False)
    End Sub
    Friend Sub StartRemoveEx()
        OLMenuRemoveEx_Click(Nothing, False)
    End Sub
    Friend Sub StartOptions()
        OLOptionsMenuInfoMailToFile_Click(Nothing, False)
    End Sub
    Friend Sub StartAutoArchive()
        OLMenuAutoArchive_Click(Nothing, False)
    End Sub
    Friend Sub StartMaintenance()
        OLMaintenanceMenuInfoM2F_Click(Nothing, False)
    End Sub
    Friend Sub StartBackup()
        OLBackupMenuInfoM2F_Click(Nothing, False)
    End Sub
    Friend Sub StartDragDrop()
        OLOptionsMenuDragDrop_Click(Nothing, False)
    End Sub

    Private Sub ThisExplorer_Close() Handles ThisExplorer.Close
        Try
            ' Set in its own Try so that a logging failure cannot prevent the second block from
            ' running.
            m_Closing = True
            LogMessage("ThisExplorer.Close event triggered")
        Catch ex As Exception

        End Try
        Try
            ' CloseOutlook and StopLogging run only when AddIn.OLExplorers counts at most one explorer. RemoveThis is
            ' set in Finally, so it becomes True even if that cleanup throws.
            If AddIn.OLExplorers.Count <= 1 Then
                AddInCode.CloseOutlook()
                StopLogging("ThisExplorer_Close")
            End If
        Catch ex As Exception

        Finally
            m_RemoveThis = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the help screen. The Finally resets the cursor even when Display throws.
    ''' </summary>
    Private Sub InfoClick()
        Try
            LogMethod("Outlook_Info_MailToFile", True)
            Logger.TimerReset()
            SScr().Display(clsInfoScreen.InfoDisplayType.HelpScreen)
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            LogMethod("Outlook_Info_MailToFile", False)
        End Try
    End Sub

    ''' <summary>
    ''' Calls RunAutoArchive directly. This does not go through ProcessTick or its busy checks.
    ''' </summary>
    Private Sub OLMenuAutoArchive_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuAutoArchive.Click
        RunAutoArchive()
    End Sub

    Private Sub ArchiveTimer_Tick(sender As Object, e As EventArgs) Handles ArchiveTimer.Tick
        ' The result is ignored here and matters only to StartExecutionNow callers.
        ProcessTick()
    End Sub

    ''' <summary>
    ''' Returns True only from the single-rule path; running all rules always returns False. Nothing
    ''' runs while AARunning, pLegacyRunning, pManyToFileRunning or pMailToFileBusy is set.
    ''' </summary>
    Private Function ProcessTick() As Boolean
        Try
            LogMethod("AutoArchive", True)

            If AARunning Then
                LogMessage("AutoArchive already executing") : Return False
            ElseIf pLegacyRunning Or pManyToFileRunning Or pMailToFileBusy Then
                LogMessage("Legacy or MailToFile or ManyToFile executing") : Return False
            End If

            ' pArchiveFailed is cleared before the rules run. Once it becomes True, the loop stops after
            ' the current rule.
            pArchiveFailed = False

            ' The rule list comes from m_ExecSingleRule in both modes, so the text must be set
            ' before a tick. With no rules parsed, the method returns False, and the Finally still
            ' clears the text.
            Dim Rules = ParseRules(m_ExecSingleRule)
            If Rules.Count = 0 Then LogMessage("No x0558 found in " & m_ExecSingleRule) : Return False

            ' Single-rule mode needs both a non-empty ExecSingleRule and ExecRuleNr >= 0. It runs
            ' only Rules(0), under the given number, with True as third argument. Otherwise each
            ' rule runs only if RuleIsDue returns True for it.
            If m_ExecSingleRule <> "" And m_ExecRuleNr >= 0 Then
                LogMessage("Running single rule..")
                Return RunRule(Rules(0), m_ExecRuleNr, True)
            Else
                LogMessage("Running " & Rules.Count.ToString & " x0558..")
                For i = 0 To Rules.Count - 1
                    Dim Rule = Rules(i)
                    If RuleIsDue(Rule, i) Then
                        RunRule(Rule, i, False)
                    End If
                    If pArchiveFailed Then Exit For
                Next
            End If
            Return False
        Catch ex As Exception
            LogError(ex.Message)
            Return False
        Finally
            m_ExecSingleRule = ""
            LogMethod("AutoArchive", False)
        End Try
    End Function

    ''' <summary>
    ''' ItemAdd and ItemRemove on the full collection only log, and only when pIxtetro is set.
    ''' </summary>
    Private Sub OLAllInboxItems_ItemAdd(ByVal Item As Object) Handles OLAllInboxItems.ItemAdd
        If pIxtetro Then
            LogMessage("OLAllInboxItems_ItemAdd")
        End If
    End Sub

    Private Sub OLAllInboxItems_ItemChange(ByVal Item As Object) Handles OLAllInboxItems.ItemChange
        If pIxtetro Then
            Try
                LogMethod("OLAllInboxItems_ItemChange", True)

                ' SaveUnread is read again on every event and compared case-insensitively. Any
                ' value other than "true" ignores the change.
                If GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SaveUnread", "").ToLower <> "true" Then Exit Sub
                Dim Cyfer As Integer = GetTimeDifference()

                ' When VeryQuickly reports the inspector stopwatch within the GetTimeDifference
                ' window, the change is not recorded, and LastInboxMail and m_TimeInMs keep their
                ' earlier values.
                If VeryQuickly(M2FLib.InspectorStopwatch(), Cyfer) Then
                    LogMessage("Leaving OLAllInboxItems_ItemChange: (Inspector opened)") : Exit Sub
                End If
                ' Only emails are recorded. Other item types leave LastInboxMail unchanged.
                If ControleModule.IsEmail(Item) Then
                    LastInboxMail = DirectCast(Item, Microsoft.Office.Interop.Outlook.MailItem)
                    m_TimeInMs = Environment.TickCount
                End If
            Catch ex As Exception
                LogError(ex.Message)
            Finally
                LogMethod("OLAllInboxItems_ItemChange", False)
            End Try
        End If
    End Sub

    Private Sub OLAllInboxItems_ItemRemove() Handles OLAllInboxItems.ItemRemove
        If pIxtetro Then LogMessage("OLAllInboxItems_ItemRemove")
    End Sub

    Private Sub OLUnreadInboxItems_ItemAdd(ByVal Item As Object) Handles OLUnreadInboxItems.ItemAdd
        If pIxtetro Then
            LogMessage("OLUnreadInboxItems_ItemAdd")
        End If
    End Sub

    Private Sub OLUnreadInboxItems_ItemRemove() Handles OLUnreadInboxItems.ItemRemove
        If pIxtetro Then
            If GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SaveUnread", "").ToLower <> "true" Then Exit Sub
            Try
                LogMethod("OLUnreadInboxItems_ItemRemove", True)
                ' The gap since the last recorded email change. For example, m_TimeInMs 5000 and a
                ' current tick of 5120 give 120. If EventTime exceeds 120, the removal is treated
                ' as that mail having just been read. With no prior change, m_TimeInMs is 0 and
                ' the gap is the whole tick count.
                Dim Cyfer As Integer = Environment.TickCount - m_TimeInMs
                LogValue("Time difference between InboxItems events", Cyfer.ToString)
                If Cyfer < EventTime Then
                    LogMessage("Identified removed item !!")
                    If ChangeItem Is Nothing Then ChangeItem = New M2F_Mail
                    ' ItemRemove delivers no item, so ChangeItem is built from LastInboxMail.
                    If ChangeItem.Make(LastInboxMail, False) Then
                        LogMessage("M2F_Item created!!")
                        ' Clearing m_EntryID lets ChangeItem_PropertyChange pass its duplicate
                        ' check even right after a prompt.
                        m_EntryID = String.Empty
                        ChangeItem_PropertyChange("Unread")
                    Else
                        LogError("Make error on creating ChangeItem (M2F_Mail)")
                    End If
                End If
            Catch ex As Exception
                LogError(ex.Message)
            Finally
                LogMethod("OLUnreadInboxItems_ItemRemove", False)
            End Try
        End If
    End Sub

    Private Sub OLUnreadInboxItems_ItemChange(ByVal Item As Object) Handles OLUnreadInboxItems.ItemChange

        If pIxtetro Then
            If GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SaveUnread", "").ToLower <> "true" Then Exit Sub
            Dim oMailItem As Outlook.MailItem = Nothing

            Try
                LogMethod("OLUnreadInboxItems_ItemChange", True)
                Dim Cyfer As Integer = GetTimeDifference()

                ' Exits in order for an inspector opening, an ItemSend, or Phase2 running within
                ' the time window, then for non-email items. Each exit closes the method log under
                ' its own label.
                If VeryQuickly(M2FLib.InspectorStopwatch(), Cyfer) Then LogMethod("OLUnreadInboxItems_ItemChange (Inspector opened)", False) : Exit Sub
                If VeryQuickly(M2FLib.ItemSendStopwatch(), Cyfer) Then LogMethod("OLUnreadInboxItems_ItemChange (ItemSend executed)", False) : Exit Sub
                If VeryQuickly(M2FLib.Phase2TimeStopwatch(), Cyfer) Then LogMethod("OLUnreadInboxItems_ItemChange (Phase2 executing)", False) : Exit Sub
                If Not ControleModule.IsEmail(Item) Then LogMethod("OLUnreadInboxItems_ItemChange (Item not an email)", False) : Exit Sub
                oMailItem = DirectCast(Item, Microsoft.Office.Interop.Outlook.MailItem)

                LogValue("Subject", oMailItem.Subject)
                ' A change that leaves the mail unread is only logged. A mail that is now read
                ' makes ChangeItem from LastInboxMail, not from oMailItem, before the prompt logic
                ' runs.
                If oMailItem.UnRead Then
                    LogMessage("Unread=True: " & oMailItem.Subject)
                Else
                    LogMessage("Unread=False > Assign Item to ChangeItem (M2F_Item)")
                    If ChangeItem Is Nothing Then ChangeItem = New M2F_Mail
                    If ChangeItem.Make(LastInboxMail, False) Then
                        LogMessage("M2F_Mail created!!")
                        ChangeItem_PropertyChange("Unread")
                    Else
                        LogError("Make error on creating ChangeItem (M2F_Mail)")
                    End If
                End If
            Catch ex As Exception
                LogError(ex.Message)
            Finally
                oMailItem = Nothing
                LogMethod("OLUnreadInboxItems_ItemChange", False)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Called directly with "Unread" rather than raised as an event. It exits unless pIxtetro and
    ''' SaveUnread are set. The string t collects one letter per branch and is logged in the Finally
    ''' as f=..., so a duplicate exit logs "acd", and a Yes answer with a stopwatch present, a
    ''' handle and a folder path logs "aefklnov".
    ''' </summary>
    Private Sub ChangeItem_PropertyChange(ByVal Name As String)
        If pIxtetro Then
            If GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SaveUnread", "").ToLower <> "true" Then Exit Sub
            If Name.ToLower <> "unread" Then Exit Sub
        Else
            Exit Sub
        End If
        Dim t As String = "a"
        Dim OwnsBusy As Boolean = False
        Try
            LogMethod("ChangeItem_PropertyChange [" & Name & "]", True)

            Dim UserPrp_ArchOK As String = UserProp_ArchOK()

            m_PropertyChangeError = False
            LogValue("ChangeItem.SenderName", ChangeItem.MySenderName)
            LogValue("ChangeItem.subject", ChangeItem.MySubject)
            ' The busy check comes before OwnsBusy is set, so a rejected nested call's Finally
            ' does not clear the flag owned by the outer call.
            If m_BusyPropertyChange Then t &= "b" : LogMessage("ALREADY BUSY!") : Exit Sub
            m_BusyPropertyChange = True : OwnsBusy = True
            ' On the first call m_CI_EntryID is "", so the duplicate comparison is skipped.
            If m_CI_EntryID <> "" Then
                t &= "c"
                If m_CI_EntryID = m_EntryID Then t &= "d" : LogMessage("(CI_EntryID = m_EntryID = " & m_EntryID & ")") : Exit Sub
            End If

            Dim Cyfer As Long = GetTimeDifference()
            ' Unless PublicValues.pSavingUnread is set, a change arriving while InspectorStopwatch shows
            ' less elapsed time than GetTimeDifference is handled as an opened inspector. The
            ' entry ID goes to UnreadMailsAdd and no prompt is shown.
            If Not PublicValues.pSavingUnread Then
                t &= "e"
                If Not M2FLib.InspectorStopwatch() Is Nothing Then
                    t &= "f"
                    If M2FLib.InspectorStopwatch().Elapsed() < Cyfer Then
                        t &= "g"
                        UnreadMailsAdd(ChangeItem.OLMail.EntryID)
                        LogMessage("(Inspector opened)")
                        Exit Sub
                    End If
                End If
            End If

            ' pReadPromptSaving is raised around the Mail2File call below. A change that arrives while it is
            ' set is dropped, and the flag is cleared so only one such change is dropped.
            If pReadPromptSaving Then t &= "h" : pReadPromptSaving = False : LogMessage("(pReadPromptSaving)") : Exit Sub
            If pManyToFileRunning Then t &= "i" : LogMessage("(pManyToFileRunning)") : Exit Sub

            Try
                t = t & ""
                ' The m_Hwnd declared in this Try is local to the block and hides the field. The
                ' handle goes only to AddOLHandle, and Owner below reads the field.
                Dim SelEx As Redemption.SafeExplorer = RdmSafeExplorer()
                SelEx.Item = AddIn.Application.ActiveExplorer()
                Dim m_Hwnd As Integer = SelEx.HWnd
                t &= "k"
                If Not SelEx Is Nothing Then
                    If m_Hwnd > 0 Then t &= "l" : AddInCode.AddOLHandle(m_Hwnd)
                End If
            Catch ex As Exception
                t &= "M"
                LogError(ex.Message, "Get ActiveExplorer handle and add to handles")
            End Try
            t &= "n"

            ' Mails whose folder matches the Drafts folder of the same store, compared
            ' case-insensitively, are skipped. An empty path skips the comparison.
            Dim m_Location As String = ChangeItem.OLMail.Parent.FolderPath
            Dim m_DraftsLocation As String = GetMAPIDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDrafts, ChangeItem.StoreIDOriginal, True).FolderPath
            LogValue("Mail folderpath", m_Location)
            LogValue("Drafts folderpath", m_DraftsLocation)

            If Not m_Location = "" Then
                t &= "o"
                If StrComp(m_Location, m_DraftsLocation, CompareMethod.Text) = 0 Then t &= "p" : LogMessage("(ChangeItem mail object not in Inbox folder)") : Exit Sub
            End If

            Dim Owner As M2FLib.OwnerScreen
            Owner.OwnrHandle = m_Hwnd
            Owner.OwnrType = M2FLib.OwnerType.OTExplorer
            Owner.WordEdit = False

            ' A mail that is still unread, or one already carrying the ArchOK user property, ends
            ' the method without a prompt.
            If ChangeItem.OLMail.UnRead Then
                t &= "q"
                LogMessage("Unread dus wegwezen")
                System.Windows.Forms.Application.DoEvents()
                LogMessage("(unread=true)") : Exit Sub
            ElseIf HasUserProperty(ChangeItem, UserPrp_ArchOK, ">]") Then
                t &= "r"
                LogMessage("(" & UserPrp_ArchOK & " already set)") : Exit Sub
            End If
            LogMessage("=> USER MSGBOX <=")
            ' The prompt uses the mail subject as its title. Both entry-ID fields are recorded for
            ' every answer, so the duplicate check applies afterwards.
            Dim iReply As MsgBoxResult = MsgBox(LAN().ResString(96, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.YesNoCancel, ChangeItem.OLMail.Subject)
            m_CI_EntryID = ChangeItem.OLMail.EntryID
            m_EntryID = m_CI_EntryID : '2 (to prevent from Twice!!!)
            ' Cancel stores an empty ArchOK property and saves the mail. The loop before it only
            ' appends "t" to the trace string when the property already exists.
            If iReply = MsgBoxResult.Cancel Then
                t &= "s"
                LogMessage("Cancel so clear possibly present property")
                Dim readmore As Integer
                If Not ChangeItem.UserProperties Is Nothing Then
                    For readmore = 1 To ChangeItem.UserProperties.Count
                        If StrComp(ChangeItem.UserProperties(readmore).Name, UserPrp_ArchOK, CompareMethod.Text) = 0 Then t &= "t" : Exit For
                    Next
                End If
                If ChangeItem.AddUserProperty(UserPrp_ArchOK, Outlook.OlUserPropertyType.olText, "") Then t &= "u" : ChangeItem.Save(False) : System.Windows.Forms.Application.DoEvents() Else LogMessage("Userprop not Changed!")
                LogMessage("[Cancel]")
            ElseIf iReply = MsgBoxResult.Yes Then
                t &= "v"
                pReadPromptSaving = True
                Dim IExpCounter As Integer = 0
                Dim xExplorer As Object = Nothing
                Dim xReturn As mcInterface.FCMeta = Mail2File(IExpCounter, xExplorer, ChangeItem, String.Empty, String.Empty)
                ' pReadPromptSaving is also lowered in the Catch block if Mail2File throws.
                pReadPromptSaving = False
                Dim Ret As Boolean = xReturn.FCOutput.Cancel
                LogMessage("([Yes]: x0495 = " & Ret.ToString() & ")")
            ElseIf iReply = MsgBoxResult.No Then
                t &= "w"
                If ChangeItem.AddUserProperty(UserPrp_ArchOK, Outlook.OlUserPropertyType.olText, "!") Then t &= "x" : ChangeItem.Save(False) : System.Windows.Forms.Application.DoEvents() Else LogMessage("Userprop not Changed!")
                LogMessage("([No]: save later)")
            End If
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            t &= "Y"
            m_PropertyChangeError = True
            pReadPromptSaving = False
            System.Windows.Forms.Application.DoEvents()
            Dim ErNr As Integer = ex.HResult()
            MsgBox(ErNr.ToString & ": " & ex.Message, MsgBoxStyle.Critical, "MailToFile")
            LogError(ex.Message)
        Finally
            ' Only the call that set the busy flag clears it.
            If OwnsBusy Then m_BusyPropertyChange = False
            LogMethod("ChangeItem_PropertyChange [" & Name & "] (f=" & t & ")", False)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the "!" value written by a No answer. An empty selection shows a message and stops.
    ''' After OK, each selected item whose ArchOK value is "!" gets "" and is saved.
    ''' </summary>
    Private Sub OLMenuRemoveEx_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OLMenuRemoveEx.Click
        Try
            LogMethod("OLMenuRemoveEx_Click", True)
            If AddIn.Application.ActiveExplorer.Selection.Count = 0 Then MsgBox(LAN().ResString(207, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Exclamation, "MailToFile") : Exit Sub
            Dim Modified As Boolean = False
            If MsgBox(LAN().ResString(247, ILang.ResStringType.RSCaptions) & "?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "MailToFile") = MsgBoxResult.Ok Then
                For Each oItem In AddIn.Application.ActiveExplorer.Selection
                    ' Errors are caught per item and logged with the subject, so one failing item
                    ' does not stop the rest.
                    Try
                        If Not oItem.UserProperties Is Nothing AndAlso oItem.UserProperties.Count > 0 Then
                            With oItem.UserProperties.Item(UserProp_ArchOK)
                                If .Value = "!" Then
                                    .Value = "" : oItem.Save() : Modified = True
                                End If
                            End With
                        End If
                    Catch ex As Exception
                        LogError(ex.Message, "Item '" & oItem.Subject & "'")
                    End Try
                Next
                ' Modified is True only if at least one item was changed. Message 46 reports
                ' changes, and 208 reports that nothing matched.
                If Modified Then
                    System.Windows.Forms.Application.DoEvents()
                    MsgBox(LAN().ResString(46, ILang.ResStringType.RSCommon), MsgBoxStyle.Information, "MailToFile")
                Else
                    MsgBox(LAN().ResString(208, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Exclamation, "MailToFile")
                End If
            End If
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("OLMenuRemoveEx_Click", False)
        End Try
    End Sub

End Class
