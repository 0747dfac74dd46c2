' Reads Auto Archive rules from a settings string in which "|" separates rules and "*" separates
' fields. It decides from the AA_Executed record and each rule's day and time whether a rule is
' due, and runs a rule by opening its Word rule document and passing each table row to
' ManyToFile.SaveMAPIFolder for the rule's Outlook folder. AA_Executed is shared state. It holds
' two day-of-month digits followed by 100 flag characters, and rule index i uses the flag at
' offset i + 2. RuleIsDue resets this record when the day changes, and RunRule sets the rule's
' flag after a successful run. The other helpers turn grid rows back into rule text, validate a
' rule's folder and document, open the rule document for editing and resolve store names from
' "\\Store\Folder" paths.
Imports System.IO
Imports Redemption
Imports M2FRoutines
Imports M2FRoutines.BasicFunctions
Imports M2FRoutines.M2FLib
Imports M2FRoutines.CLogger
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Dialogs

Module AutoArchive

    ''' <summary>
    ''' Positions of the fields in a "*"-split rule. ParseRules reads OutlookFolder through Day, and
    ''' the Day field carries both day and time as "day@time".
    ''' </summary>
    Private Enum RuleField
        OutlookFolder
        SubFolders
        DocPath
        DocName
        Day
        Time
        SaveFolder
        MarkAsRead
    End Enum

    Friend Const AutoArchiveTitle As String = "MailToFile - Auto Archive"

    ''' <summary>
    ''' Valid is True only when every field parsed. ScheduleDay and ScheduleTime hold the parts before and after
    ''' "@".
    ''' </summary>
    Structure RuleType
        Dim Valid As Boolean            'Valid rule
        Dim OutlookFolder As String
        Dim SubFolders As Boolean
        Dim DocumentFolder As String
        Dim DocumentName As String
        ''' <summary>
        ''' Must be one of the names RuleIsDue matches ("Always", "Daily", "Weekdays", "Weekend
        ''' Days" or an English weekday name). Any other value makes the rule never due.
        ''' </summary>
        Dim ScheduleDay As String
        ''' <summary>
        ''' Compared as text with the current "HH:mm", so it sorts in time order only when it is
        ''' also zero-padded "HH:mm".
        ''' </summary>
        Dim ScheduleTime As String
    End Structure

    ''' <summary>
    ''' Rules are separated by "|" and fields by "*". When rulesText is empty, the saved AA_Rules
    ''' value is used. Example: "\\Mailbox\Inbox*True*C:\Rules*archive.docx*Monday@08:30" gives
    ''' DocumentFolder "C:\Rules", DocumentName "archive.docx", ScheduleDay "Monday" and ScheduleTime "08:30".
    ''' </summary>
    Friend Function ParseRules(rulesText As String) As List(Of RuleType)
        Dim result As New List(Of RuleType)

        Try
            'Retrieve Rules from registry
            Dim rules As String = rulesText
            ' Explicit text takes precedence. Only an empty argument falls back to the stored
            ' AA_Rules setting, and if that is empty too an empty list is returned.
            If rules = "" Then rules = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", "")
            If rules = "" Then Return result
            Dim ruleList = rules.Split("|"c)

            Dim RuleFields() As String
            Dim CheckDayOfTime() As String
            ' One structure is reused for every rule. Because RuleType is a value type, result.Add
            ' stores a copy, so later iterations do not alter rules already added.
            Dim rule As New RuleType
            'Fill rule list
            For Each ruleText As String In ruleList
                PublicValues.LogValue("x0560", ruleText)
                ' A rule with fewer than five fields, or with a fifth field lacking "@", throws an
                ' index error inside the inner Try. That rule is logged and skipped, and parsing
                ' continues with the next rule. Extra fields and extra "@" parts are ignored.
                RuleFields = ruleText.Split("*"c)
                Try
                    rule.Valid = False
                    rule.OutlookFolder = RuleFields(RuleField.OutlookFolder)
                    rule.SubFolders = BasicFunctions.StringToBoolean(RuleFields(RuleField.SubFolders))
                    rule.DocumentFolder = RuleFields(RuleField.DocPath)
                    rule.DocumentName = RuleFields(RuleField.DocName)
                    CheckDayOfTime = RuleFields(RuleField.Day).Split("@"c)
                    rule.ScheduleDay = CheckDayOfTime(0)
                    rule.ScheduleTime = CheckDayOfTime(1)
                    rule.Valid = True
                Catch ex As Exception
                    PublicValues.LogError(ex.Message, $"Rule is not valid: {ruleText}")
                    rule.Valid = False
                End Try

                ' Because only valid rules are added, a rule's index in the result is lower than
                ' its position in the stored text whenever an earlier rule was rejected.
                If rule.Valid Then result.Add(rule)
            Next

            Return result
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ParseRules")
            Return New List(Of RuleType)
        End Try
    End Function

    ''' <summary>
    ''' Checks the AA_Executed flag first, then the day name, then the time. Example: a "Weekdays"
    ''' rule at "08:30" checked on a Tuesday at 09:05 builds "09:05", which is &gt;= "08:30" as
    ''' text, so it is due. At 08:15 it is not due.
    ''' </summary>
    Friend Function RuleIsDue(ByVal rule As RuleType, ByVal ruleIndex As Integer) As Boolean
        Try
            Dim executed As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", "")
            ' The record starts with today's day of month as two digits. If those digits differ,
            ' or the record is shorter than two characters, it is rewritten as today's digits plus
            ' 100 zeros, which clears every rule flag. Example: on the 7th it becomes "07"
            ' followed by 100 "0" characters.
            If executed.Length >= 2 Then
                'Check active day. If active day is listed. If it is not, a nulled line is added.
                If Now.Day.ToString("00") <> executed.Substring(0, 2) Then
                    'Reset every day
                    executed = Now.Day.ToString("00") & "".PadRight(100, "0"c)
                    INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", executed, RegistryValueKind.String)
                End If
            Else
                'Reset every day
                executed = Now.Day.ToString("00") & "".PadRight(100, "0"c)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", executed, RegistryValueKind.String)
            End If

            'Check record of rule execution.
            If executed.Length >= (ruleIndex + 2) Then
                ' A rule already flagged today is skipped unless PublicValues.AARunAgain is set.
                If executed.Substring(ruleIndex + 2, 1) = "1" Then
                    If PublicValues.AARunAgain = False Then
                        Return False
                    End If
                End If
            End If

            Dim RuleValid As Boolean = False
            ' An unlisted day name falls to Case Else, and the rule is never due.
            Select Case rule.ScheduleDay
                Case "Always"
                    RuleValid = True
                Case "Daily"
                    RuleValid = True
                Case "Weekdays"
                    ' DayOfWeek numbers Sunday as 0 and Saturday as 6, so the range 1 to 5 covers
                    ' Monday through Friday.
                    RuleValid = Now.DayOfWeek >= 1 And Now.DayOfWeek <= 5
                Case "Weekend Days"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Sunday Or Now.DayOfWeek = DayOfWeek.Saturday
                Case "Monday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Monday
                Case "Tuesday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Tuesday
                Case "Wednesday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Wednesday
                Case "Thursday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Thursday
                Case "Friday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Friday
                Case "Saturday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Saturday
                Case "Sunday"
                    RuleValid = Now.DayOfWeek = DayOfWeek.Sunday
                Case Else
                    RuleValid = False
            End Select

            If RuleValid = False Then Return False
            ' "Always" skips the time check, so it is due on every call unless its flag for today
            ' is set and AARunAgain is False.
            If rule.ScheduleDay = "Always" Then Return True

            ' With "00:00" as the time, every schedule except "Always" is never due.
            If rule.ScheduleTime = "00:00" Then Return False
            ' Zero-padded hours and minutes make text comparison follow clock order, as in "09:05"
            ' >= "08:30".
            Dim StartTime As String = Now.TimeOfDay.Hours.ToString("00") & ":" & Now.TimeOfDay.Minutes.ToString("00")

            If rule.ScheduleTime = "00:00" Then
                Return False
            Else
                'Start rule if start time has passed
                If StartTime >= rule.ScheduleTime Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RuleIsDue")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one rule through ExecuteRule and, on success, sets its flag in AA_Executed. A failed or
    ''' cancelled run leaves the flag unset, so RuleIsDue still reports the rule as due.
    ''' </summary>
    Friend Function RunRule(ByRef rule As RuleType, ByVal ruleIndex As Integer, Optional showMessages As Boolean = True) As Boolean
        Try
            ' AARunning stays True for the whole run and is cleared in Finally on every exit path.
            PublicValues.AARunning = True

            'Check record of rule execution.
            Dim executed As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", "")
            ' Only a complete 102-character record is consulted. With showMessages the user may
            ' decline a rerun of a flagged rule. Without messages, a flagged rule simply runs
            ' again.
            If executed.Length = (2 + 100) Then    '2 for day record + 100 for 1 for each possible rule
                If executed.Substring(ruleIndex + 2, 1) = "1" Then
                    If showMessages = True Then
                        If MsgBox("This rule has already been executed. Execute again?", vbQuestion + vbYesNo, AutoArchiveTitle) = vbNo Then
                            Return False
                        End If
                    End If
                End If
            End If

            'Execute Rule
            If Not ExecuteRule(rule, showMessages) Then Return False

            ' If pArchiveFailed is set after the run, the rule is left unflagged, so it stays due.
            If PublicValues.pArchiveFailed Then Return False

            'Record rule execution
            If executed.Length <> (2 + 100) Then
                executed = Now.Day.ToString("00") & "".PadRight(100, "0"c)
            End If
            ' Replaces only the character at ruleIndex + 2. Example: ruleIndex 2 on the 15th turns
            ' "15" followed by zeros into "15001" followed by zeros.
            executed = executed.Substring(0, ruleIndex + 2) & "1" & executed.Substring(ruleIndex + 3)
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", executed, RegistryValueKind.String)


            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RunRule")
            Return False
        Finally
            PublicValues.AARunning = False
        End Try
    End Function

    ''' <summary>
    ''' Finds the store, then the Outlook folder, then the rule document. It opens the document
    ''' read-only in a new Word instance and treats each row after the header of the document's
    ''' first table as one archive job.
    ''' </summary>
    Private Function ExecuteRule(ByVal rule As RuleType, Optional showMessages As Boolean = True) As Boolean
        Dim Document As Word.Document = Nothing
        Dim WordApp As Word.Application = Nothing

        Try
            PublicValues.LogMethod("ExecuteRule", True)

            PublicValues.LogValue("x0561.OutlookFolder", rule.OutlookFolder)

            'Initialization
            Dim TargetOutlookStore As Outlook.Store = Nothing
            Dim TargetOutlookFolder As Outlook.MAPIFolder = Nothing
            ' The store name is the first segment after "\\". It is matched case-insensitively
            ' against the loaded stores, and the Outlook store is fetched by the matching StoreID.
            Dim StoreName As String = GetStoreName(rule.OutlookFolder)
            For Each activeStore As M2FMain.ActiveStore In M2FMain.MyStores
                If StrComp(activeStore.StoreName, StoreName, CompareMethod.Text) = 0 Then
                    TargetOutlookStore = FolderManipulation.getMAPI().GetStoreFromID(activeStore.StoreID)
                    Exit For
                End If
            Next
            If TargetOutlookStore Is Nothing Then
                PublicValues.LogError("Outlook Store not found (" & StoreName & ")", "")
                If showMessages Then MsgBox("Outlook Store not found" & vbCrLf & vbCrLf & StoreName, vbExclamation + vbOKOnly, AutoArchiveTitle)
                Return False
            End If

            PublicValues.LogValue("Rule Document", M2FLib.GoodPath(rule.DocumentFolder, True, "\") & rule.DocumentName)

            'Outlook Folder section parameters
            TargetOutlookFolder = GetOutlookFolder(TargetOutlookStore, rule.OutlookFolder)
            If TargetOutlookFolder Is Nothing Then
                PublicValues.LogError("Outlook Folder not found (" & rule.OutlookFolder & ")", "")
                If showMessages Then MsgBox("Outlook folder not found" & vbCrLf & vbCrLf & rule.OutlookFolder, vbExclamation + vbOKOnly, AutoArchiveTitle)
                Return False
            End If
            Dim RuleDoc As String = M2FLib.GoodPath(rule.DocumentFolder, True, "\") & rule.DocumentName
            ' The checks before this point return False without starting Word. From here on,
            ' Finally closes the document without saving and quits Word on every exit.
            If Not File.Exists(RuleDoc) Then
                PublicValues.LogError("Rule document not found (" & RuleDoc & ")", "")
                If showMessages Then MsgBox("Rule document not found" & vbCrLf & vbCrLf & RuleDoc, vbExclamation + vbOKOnly, AutoArchiveTitle)
                Return False
            End If

            WordApp = New Word.Application()
            Document = WordApp.Documents.Open(RuleDoc, [ReadOnly]:=True) 'Document from path/file
            Dim table As Word.Table = Document.Tables(1)
            Dim cellTexts As New List(Of String)

            Dim IsNo As Boolean = True
            Dim HeaderRow As Boolean = True
            Dim Work As Integer = 0
            For Each row As Word.Row In table.Rows
                cellTexts.Clear()
                ' The first row is treated as a header and is never processed.
                If HeaderRow Then
                    HeaderRow = False
                Else
                    For Each cell As Word.Cell In row.Cells
                        ' Word ends each cell's text with a carriage return and Chr(7). Both are
                        ' stripped so that an empty cell compares equal to "".
                        cellTexts.Add(cell.Range.Text.Replace(vbCr & Chr(7), "").Replace(Chr(7), ""))
                    Next
                    ' Rows need at least eight cells because columns 6 and 7 are read. A shorter
                    ' row throws, and the outer Catch ends the whole run with False. A row with an
                    ' empty column 6 is skipped and is not counted in Work.
                    If cellTexts(6) = "" Then Continue For
                    Work += 1
                    ' Work numbers only the rows that are processed. Column 1, when filled, is
                    ' appended in parentheses to the log line.
                    PublicValues.LogMessage("Executing x0571 Rule nr " & Work.ToString & IIf(cellTexts(1) = "", "", " (" & cellTexts(1) & ")"), CLogger.LogCommandType.StandardLog_Command)

                    ' The rule's folder and subfolder choice are set on ManyToFile before every
                    ' SaveMAPIFolder call.
                    ManyToFile.PickedFolder = TargetOutlookFolder
                    ManyToFile.pIncludeSubdirs = rule.SubFolders
                    ' Column 7 counts as "no" in any letter case. The result is converted through
                    ' BoolToLong into a CopyStyle value. Columns 2 to 5 are passed as the last
                    ' four arguments.
                    IsNo = cellTexts(7).ToLower = "no"
                    ManyToFile.SaveMAPIFolder(cellTexts(6), CType(Conversions.BoolToLong(IsNo), PublicValues.CopyStyle), "", "", "", True, cellTexts(2), cellTexts(3), cellTexts(4), cellTexts(5))
                End If

                ' pArchiveFailed is checked after each row, so a row already started is finished before the
                ' loop ends.
                If PublicValues.pArchiveFailed Then Exit For
            Next

            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            If showMessages Then MsgBox(ex.Message, vbCritical + vbOKOnly, AutoArchiveTitle)
            Return False
        Finally
            If Document IsNot Nothing Then Document.Close(False)
            Document = Nothing
            If WordApp IsNot Nothing Then WordApp.Quit(False)
            WordApp = Nothing

            PublicValues.LogMethod("ExecuteRule", False)
        End Try
    End Function

    ''' <summary>
    ''' Does case-insensitive substring tests on the subject, recipients, sender and attachment file
    ''' names. Every applied filter must match, while for recipients and attachments one matching
    ''' entry is enough. Invalid collects letters tracing which branches ran, and Finally logs it
    ''' with the result.
    ''' </summary>
    Friend Function MatchesFilters(EMail As M2F_Mail, subjectFilter As String, recipientFilter As String, senderFilter As String, attachmentFilter As String) As Boolean
        Dim Invalid As String = "a"
        Dim result As Boolean = True

        Try
            PublicValues.LogMethod("MatchesFilters", True)

            'Only perform the subrutine if any criteria is filled in.
            If subjectFilter = "" And recipientFilter = "" And senderFilter = "" And attachmentFilter = "" Then
                Return True
            End If

            'Initialize
            Dim returnfalse As Boolean = True
            Dim FilterApplied As Boolean = False
            Dim loopcheck As Boolean = False

            Dim Subject As String = EMail.MySubject(False)
            Dim Recipients As List(Of String) = EMail.MyRecipients(False)
            Dim Sender As String = EMail.MySender(False)
            Dim SenderName As String = EMail.MySenderName
            Dim Attachments As List(Of M2F_Attachment) = EMail.MyAttachments

            Invalid = Invalid & "b"
            'Check for contents in subject.
            If subjectFilter <> "" AndAlso Subject <> "" Then
                Invalid = Invalid & "c"
                returnfalse = returnfalse And Subject.ToLower.Contains(subjectFilter.ToLower)
                FilterApplied = True
            End If
            'Check for contents in recipients.
            If recipientFilter <> "" AndAlso Recipients.Count > 0 Then
                Invalid = Invalid & "d"
                loopcheck = False
                For bar As Integer = 0 To Recipients.Count - 1
                    If Recipients(bar) <> "" Then
                        Invalid = Invalid & "e"
                        ' Empty recipient strings are ignored. If every recipient is empty,
                        ' loopcheck stays False and the method returns False whatever the other
                        ' filters give.
                        loopcheck = loopcheck Or Recipients(bar).ToLower.Contains(recipientFilter.ToLower)
                        FilterApplied = True
                    End If
                Next
                returnfalse = returnfalse And loopcheck
            End If
            'Check for contents in sender.
            If senderFilter <> "" AndAlso Sender <> "" Then
                Invalid = Invalid & "f"
                Dim SenderMatch As Boolean = False
                ' The sender name is tried first, and the MySender value only if the name did not
                ' match, so a match in either one passes.
                If SenderName IsNot Nothing Then
                    Invalid = Invalid & "g"
                    SenderMatch = SenderName.ToLower.Contains(senderFilter.ToLower)
                End If
                If SenderMatch = False Then
                    Invalid = Invalid & "h"
                    If Sender IsNot Nothing Then
                        Invalid = Invalid & "i"
                        SenderMatch = Sender.ToLower.Contains(senderFilter.ToLower)
                    End If
                End If
                returnfalse = returnfalse And SenderMatch
                FilterApplied = True
            End If
            'Check for contents in attachments.
            If attachmentFilter <> "" AndAlso Attachments.Count > 0 Then
                Invalid = Invalid & "j"
                loopcheck = False
                For bar As Integer = 0 To Attachments.Count - 1
                    Invalid = Invalid & "k"
                    If Attachments(bar).Filename <> "" Then
                        Invalid = Invalid & "l"
                        ' As with recipients, if every attachment file name is empty the method
                        ' returns False.
                        loopcheck = loopcheck Or Attachments(bar).Filename.ToLower.Contains(attachmentFilter.ToLower)
                        FilterApplied = True
                    End If
                Next
                returnfalse = returnfalse And loopcheck
            End If

            ' result mirrors the return value so that Finally can log it.
            If FilterApplied Then
                Invalid = Invalid & "m"
                result = returnfalse
                Return returnfalse
            Else
                Invalid = Invalid & "n"
                result = False
                Return False
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            result = False
            Return False
        Finally
            PublicValues.LogMethod("MatchesFilters (" & Invalid & "), ReturnValue=" & result, False)
        End Try
    End Function

    ''' <summary>
    ''' Example: "\\Mailbox\Inbox\Projects" splits into {"Mailbox", "Inbox", "Projects"}. The root's
    ''' FolderPath must equal "\\Mailbox", and then Inbox and Projects are looked up one level at a
    ''' time.
    ''' </summary>
    Private Function GetOutlookFolder(ByVal store As Outlook.Store, ByVal folderPath As String) As Outlook.Folder
        Try
            'This Subroutine should find a store + folder.
            'This is achieved by taking the root folder of the store, and then
            'loop through its folders (via .Folders + FolderName.
            'I can only do this if I know if my store actually exists, so first
            'check that the storename exists (via store)

            If Not folderPath.StartsWith("\\") Then Return Nothing

            Dim consider() As String = folderPath.Replace("\\", "").Split("\"c)

            Dim output As Outlook.Folder
            output = store.GetRootFolder
            If output Is Nothing Then
                Return Nothing
            End If
            If output.FolderPath <> "\\" & consider(0) Then
                output = Nothing
                Return Nothing
            End If

            For i As Integer = 1 To consider.Count - 1
                ' Whether a missing level shows up as Nothing or as an exception caught below, the
                ' caller receives Nothing.
                output = output.Folders(consider(i))
                If output Is Nothing Then Exit For
            Next

            Return output
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "x0532")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the five "*"-separated fields that ParseRules reads back. The fifth must hold "day@time",
    ''' or the rule is rejected on load.
    ''' </summary>
    Friend Function RowToRule(ByVal row As DataGridViewRow) As String
        Try
            ' Columns 0 to 4 map in order to folder, subfolder flag, document folder, document
            ' name and "day@time", the order ParseRules expects.
            Return row.Cells(0).FormattedValue & "*" & row.Cells(1).FormattedValue & "*" & row.Cells(2).FormattedValue & "*" & row.Cells(3).FormattedValue & "*" & row.Cells(4).FormattedValue
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RowToRule1")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same layout built from raw values. Values(1) goes through BooleanToString before joining,
    ''' and a Nothing in any other position throws, so "" is returned. ParseRules would reject an
    ''' empty entry as too short.
    ''' </summary>
    Friend Function RowToRule(ByVal Values() As Object) As String
        Try
            Return Values(0).ToString & "*" & BasicFunctions.BooleanToString(Values(1)) & "*" & Values(2).ToString & "*" & Values(3).ToString & "*" & Values(4).ToString
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RowToRule2")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Guarantees at least two characters. A blank value is replaced by "00" and stored. A single
    ''' character such as "1" becomes "10" but is not written back.
    ''' </summary>
    Friend Function GetAASettings() As String
        Dim result As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Settings", "")
        If result.Trim = "" Then
            result = "00"
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Settings", result, RegistryValueKind.String)
        ElseIf result.Length = 1 Then
            result = result & "0"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True on the first loaded store whose StoreIDHashcode equals storeIdHash, and False
    ''' when none does or when an error occurs.
    ''' </summary>
    Friend Function StoreExists(ByVal storeIdHash As String) As Boolean
        Try
            'Check if StoreidHash Exists
            For i As Integer = 0 To M2FMain.MyStores.Count - 1
                If M2FMain.MyStores(i).StoreIDHashcode = storeIdHash Then Return True
            Next
            Return False
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "StoreExists")
            Return False
        End Try
    End Function

    Friend Function OpenRuleDocument(ByVal folderPath As String, ByVal FileName As String) As Boolean
        Try
            ' The parts are joined without a separator, so folderPath must already end with one.
            Dim FullFile As String = folderPath & FileName
            'File does not exist
            If Not File.Exists(FullFile) Then
                MsgBox("File not found." & vbCrLf & vbCrLf & FullFile, vbExclamation + vbOKOnly, "MailToFile")
                Return False
            End If

            'File is opened
            If M2FLib.FileInUse(FullFile) Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    'Try to activate
                    AppActivate(FileName & " - Word")
                    Return True
                Catch ex2 As Exception
                Finally
                    Cursor.Current = Cursors.Default
                End Try
                MsgBox("File is opened by other user." & vbCrLf & vbCrLf & FullFile, vbExclamation + vbOKOnly, "MailToFile")

                Return False
            End If

            ' Otherwise starts a new, visible Word instance with the document open for editing.
            ' The instance is left open for the user. A Word failure is only logged, and True is
            ' still returned.
            Try
                Dim App1 As New Word.Application
                Dim Docs1 As Word.Documents
                Dim Doc1 As Word.Document
                Docs1 = App1.Documents
                Doc1 = Docs1.Open(FullFile, [ReadOnly]:=False)

                App1.Visible = True
            Catch ex2 As Exception
                PublicValues.LogError(ex2.Message, "WordApp object")
            End Try

            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "OpenRuleDocument")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Example: "\\Mailbox\Inbox" and "\\Mailbox" both give "Mailbox". Paths shorter than three
    ''' characters or not starting with "\\" give "".
    ''' </summary>
    Friend Function GetStoreName(ByVal folderPath As String) As String
        Try
            Dim result As String
            If folderPath.Length < 3 Then Return ""
            If Not folderPath.StartsWith("\\") Then Return ""
            result = folderPath.Substring(2)
            If result.Contains("\") Then result = result.Substring(0, result.IndexOf("\"))

            Return result
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetStoreName")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' failedControl names the control to focus when a check fails ("btnOutlookFolder" or
    ''' "btnSelectRuleDoc") and is "" otherwise, including after an unexpected error. Unlike
    ''' ExecuteRule, this uses Redemption's RDO objects.
    ''' </summary>
    Friend Function CheckRule(ByVal OutlookFolder As String, ByVal ruleDocument As String, ByRef failedControl As String, Optional showMessages As Boolean = True) As Boolean
        Try
            failedControl = ""

            If OutlookFolder = "" Then
                If showMessages = True Then MsgBox("Unable to check Outlook folder.", vbExclamation + vbOKOnly, "MailToFile")
                failedControl = "btnOutlookFolder" : Return False
            End If

            Dim _store As RDOStore = Nothing
            Dim _foldername As String = GetStoreName(OutlookFolder)

            For i As Integer = 0 To M2FMain.MyStores.Count - 1
                If StrComp(M2FMain.MyStores(i).StoreName, _foldername, CompareMethod.Text) = 0 Then
                    ' The RDO store is fetched by name only after that name matched a loaded store
                    ' case-insensitively.
                    _store = FolderManipulation.RDO_S().Stores.Item(_foldername)
                    Exit For
                End If
            Next
            If _store Is Nothing Then
                If showMessages = True Then MsgBox("Store not found" & vbCrLf & vbCrLf & _foldername, vbExclamation + vbOKOnly, "MailToFile")
                failedControl = "btnOutlookFolder" : Return False
            End If

            Dim r_Folder As RDOFolder
            Try
                ' Part 0 is the store name, so the walk starts at index 1. The store root is taken
                ' as the parent of its default Inbox. Example: "\\Mailbox\Inbox\Projects" goes
                ' from the root to Inbox to Projects.
                Dim folderParts() As String = OutlookFolder.Substring(2).Split("\"c)
                r_Folder = CType(_store.GetDefaultFolder(rdoDefaultFolders.olFolderInbox).Parent, RDOFolder)
                For i As Integer = 1 To folderParts.Length - 1
                    r_Folder = r_Folder.Folders(folderParts(i))
                Next
            Catch
                PublicValues.LogMessage("Could not find default folder " & rdoDefaultFolders.olFolderInbox.ToString, CLogger.LogCommandType.StandardLog_Command)
                If showMessages = True Then MsgBox("Outlook folder not found in Store " & _foldername, vbExclamation + vbOKOnly, "MailToFile")
                failedControl = "btnOutlookFolder" : Return False
            End Try

            'Final document check
            Dim RuleDoc As String = ruleDocument
            If Not File.Exists(RuleDoc) Then
                If showMessages = True Then MsgBox("Rule Document not found" & vbCrLf & vbCrLf & RuleDoc, vbExclamation + vbOKOnly, "MailToFile")
                failedControl = "btnSelectRuleDoc" : Return False
            End If

            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CheckRule")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when AATimerOn is off. Otherwise the user is told to switch it off first.
    ''' </summary>
    Friend Function AATimerOff() As Boolean
        If PublicValues.AATimerOn = True Then MsgBox("Switch off automatic execution of Auto Archive first", vbExclamation, "MailToFile")
        PublicValues.LogValue("AATimerOn", PublicValues.AATimerOn.ToString)
        Return PublicValues.AATimerOn = False
    End Function
End Module
