' Saves a tree of Outlook folders to disk. SaveMAPIFolder starts from PickedFolder, which
' RecursiveFindPST can set by name. It prepares the status screen and module state, then calls
' RecursiveSavePSTM2F. That function saves each mail, report or meeting item of a folder through
' Phase2, optionally limited to a date period and a folder-path range. It then descends into
' subfolders in name order. Module fields carry state across the whole recursion: the interrupt
' flag, the once-determined sent-or-received choice and a lazily opened error log that
' SaveMAPIFolder closes and reports at the end.
Imports System.IO
Imports Microsoft.Office.Interop
Imports M2FRoutines.Lang

Module ManyToFile
    ''' <summary>
    ''' Set when Phase2 fails for an item. It is checked before each item and before descending, so
    ''' one failure ends the whole walk. It is reset at the start of each SaveMAPIFolder run.
    ''' </summary>
    Public VeelToFileInterrupted As Boolean
    ''' <summary>
    ''' Root folder for SaveMAPIFolder. If it is Nothing, the run exits before anything is shown.
    ''' RecursiveFindPST sets it to its first match.
    ''' </summary>
    Public PickedFolder As Outlook.MAPIFolder
    Private Aborted As Boolean
    Private ContinueSavePST As Boolean
    ''' <summary>
    ''' Opened only when the first non-empty message is logged. If it is still open after the walk,
    ''' SaveMAPIFolder closes it and tells the user where the log is.
    ''' </summary>
    Private m_ErrorLogManyToF As StreamWriter = Nothing
    ''' <summary>
    ''' Cleared per run, so each run builds a new timestamped log name on its first entry.
    ''' </summary>
    Private m_ErrorLogFile As String = ""
    Private m_LogFileName As String = ""
    ''' <summary>
    ''' Set after any logging failure, so the rest of the run skips logging instead of failing
    ''' again.
    ''' </summary>
    Private m_Overslaan As Boolean = False
    ''' <summary>
    ''' Decided once per run from the first eligible item. It chooses [SentOn] or [ReceivedTime] for
    ''' the period filter.
    ''' </summary>
    Private m_InSentItems As Boolean

    ''' <summary>
    ''' RangePath here is not forwarded. The range bounds are applied relative to
    ''' PickedFolder.FolderPath, which is passed as the range root.
    ''' </summary>
    Public Sub SaveMAPIFolder(ByVal TargetDirectory As String, ByVal Copy As PublicValues.CopyStyle, _
                    Optional ByVal RangePath As String = "",
                    Optional ByVal RangeFrom As String = "",
                    Optional ByVal RangeTill As String = "",
                    Optional InSameDir As Boolean = False, Optional ByVal x0586 As String = "", Optional ByVal x0587 As String = "", Optional ByVal x0588 As String = "", Optional ByVal x0589 As String = ""
                    )
        Dim sa As String
        Try
            LogMethod("SaveMAPIFolder", True)
            pManyToFileRunning = True
            sa = "\"
            ' Targets beginning with https are treated as web paths with forward slashes.
            If TargetDirectory.StartsWith("https") Then sa = "/"
            ' A trailing separator is removed only if a separator also occurs earlier. "C:\Mail\"
            ' has its first "\" at 3, which is below the length 8, so it becomes "C:\Mail". "C:\"
            ' has 3 = 3, so it stays as it is.
            If InStr(TargetDirectory, sa) < Len(TargetDirectory) Then
                If Right(TargetDirectory, 1) = sa Then
                    TargetDirectory = Left(TargetDirectory, Len(TargetDirectory) - 1)
                End If
            End If

            LogValue("PickedFolder Is Nothing", PickedFolder Is Nothing)
            LogValue("TargetDirectory", TargetDirectory)
            ' Leaving here still runs the Finally, so pManyToFileRunning is cleared.
            If PickedFolder Is Nothing Then Exit Sub
            LogValue("PickedFolder.FolderPath", PickedFolder.FolderPath)

            ResetDBErrors()

            StScr.CancelSavingVisible = True
            StScr.Initialize()
            StScr.Show()
            VeelToFileInterrupted = False
            Aborted = False
            ContinueSavePST = False
            ' Forces the first folder with an eligible item to decide again whether dates come
            ' from SentOn or ReceivedTime.
            m_InSentItemsDetermined = False
            m_ErrorLogFile = ""
            m_Overslaan = False

            ' start a recursive function that starts in the selected MapiFolder,
            ' then saves all the items, and proceeds to the other subfolders in the MapiFolder
            RecursiveSavePSTM2F(PickedFolder, TargetDirectory, Copy, False, PickedFolder.FolderPath, RangeFrom, RangeTill, InSameDir, x0586, x0587, x0588, x0589)
            StScr.Verberg()

            ' The writer exists only if at least one log entry was opened during the walk.
            If Not m_ErrorLogManyToF Is Nothing Then
                ' An empty message writes nothing and just returns the current log file name.
                m_LogFileName = AddToManyToFileLog("")
                If m_LogFileName = "" Then
                    m_LogFileName = "the ManyToFile-logfile"
                End If
                m_ErrorLogManyToF.Close()
                m_ErrorLogManyToF = Nothing
                ' Split yields three strings, vbCrLf, the trimmed log name and vbCrLf, used as
                ' inserts for message 54. Ampersands are removed from the caption text.
                MsgBox(LanReg.LAN.ResString(54, ILang.ResStringType.RSErrors, Split(vbCrLf & "%&^" & Trim(m_LogFileName) & "%&^" & vbCrLf, "%&^")), MsgBoxStyle.Exclamation, LanReg.LAN.ResString(78, ILang.ResStringType.RSCaptions).Replace("&", ""))
            End If
        Catch ex As System.Exception
            LogError(ex.Message)
        Finally
            ' Runs on normal completion, early exit and exceptions alike.
            pManyToFileRunning = False
            LogMethod("SaveMAPIFolder", False)
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first, pre-order search compared without regard to case. CurrentFolder itself is never
    ''' compared, only its descendants. On the first match it sets PickedFolder and unwinds with
    ''' True. On False, PickedFolder is left as it was.
    ''' </summary>
    Public Function RecursiveFindPST(ByRef CurrentFolder As Outlook.MAPIFolder, ByRef FindFolder As String) As Boolean
        Dim oLFldr As Outlook.MAPIFolder

        For Each oLFldr In CurrentFolder.Folders
            If StrComp(oLFldr.Name, FindFolder, CompareMethod.Text) = 0 Then
                PickedFolder = oLFldr
                Return True
            End If
            If RecursiveFindPST(oLFldr, FindFolder) Then
                Return True
            End If
        Next
        ' Jammer, helaas
        Return False

    End Function

    ''' <summary>
    ''' Returns True only when the folder and every subfolder finished without interruption and
    ''' subfolders were enabled. A False result makes the parent skip its remaining siblings and
    ''' return False too. It also returns False when the path is too long, when pIncludeSubdirs is
    ''' off, when the run was interrupted or on any exception.
    ''' </summary>
    Public Function RecursiveSavePSTM2F(ByVal CurrentFolder As Outlook.MAPIFolder, ByVal CurrentDirectory As String,
                ByVal Copy As PublicValues.CopyStyle,
                Optional ByVal AlleenPrullenbak As Boolean = False,
                Optional ByVal RangePath As String = "", Optional ByVal RangeFrom As String = "", Optional ByVal RangeTill As String = "",
                Optional ByVal InSameDir As Boolean = False, Optional ByVal x0586 As String = "", Optional ByVal x0587 As String = "", Optional ByVal x0588 As String = "", Optional ByVal x0589 As String = "") As Boolean
        Dim oEmail2F As M2F_Mail
        Dim oOLItem = Nothing

        Try
            LogMethod("RecursiveSavePSTM2F", True)

            Dim Phase2Succeeded As Boolean = False
            Dim MetaVeilig As mcInterface.FCMeta
            Dim MsgFile As String = ""
            Dim Fail As Boolean
            Dim sItem As String = ""

            Dim SubDir As String
            Dim SaveThisFolder As Boolean
            Dim FName As String = CurrentFolder.Name

            StScr.UpdateStatus(
                LanReg.LAN.ResString(9, ILang.ResStringType.RSCommon, FName) & vbCrLf &
                LanReg.LAN.ResString(10, ILang.ResStringType.RSCommon, CurrentDirectory))

            LogValue("CurrentFolder.Name", FName)
            LogValue("CurrentDirectory", CurrentDirectory)
            Dim CheckFailed As Boolean = False
            Dim OK As Boolean = True

            ' A path that is too long skips this folder's items and its whole subtree. It is
            ' recorded in both the general log and the ManyToFile log.
            If Not CheckPathLen(CurrentDirectory, OK, CheckFailed) Then
                LogMessage("x0223 too long: " & CurrentDirectory, CLogger.LogCommandType.StandardLog_Command)
                AddToManyToFileLog("x0223 too long: " & CurrentDirectory)
                Return False
            End If

            SaveThisFolder = True
            ' The range applies only to folders whose FolderPath starts with the range root.
            ' Others are always saved.
            If RangePath <> "" Then
                ' root of the given subfolder...
                If Left(GoodPath(CurrentFolder.FolderPath, True), Len(GoodPath(RangePath, True))) = GoodPath(RangePath, True) Then
                    If RangeFrom <> "" Then
                        ' Comparison is on lowercased full paths. Because a longer path with the
                        ' same prefix sorts higher, a RangeTill ending in "C" excludes a folder
                        ' ending in "Cars" and any subfolders of "C". RangeFrom excludes folders
                        ' whose path sorts lower than root plus RangeFrom.
                        If SmallerThan(CurrentFolder.FolderPath, GoodPath(RangePath, True) & RangeFrom) Then
                            SaveThisFolder = False
                        End If
                    End If
                    If RangeTill <> "" Then
                        If GreaterThan(CurrentFolder.FolderPath, GoodPath(RangePath, True) & RangeTill) Then
                            SaveThisFolder = False
                        End If
                    End If
                Else
                    ' Not in subfolder...
                End If
            End If
            LogValue("SaveThisFolder", SaveThisFolder.ToString())
            ' SaveThisFolder affects only this folder's own items. Subfolders are still visited
            ' below and judged on their own paths.
            If SaveThisFolder Then
                ' CurrentFolder: SaveAll
                Dim FolderItems = CurrentFolder.Items
                Dim FilteredItems = FolderItems

                Dim LoopItem As Integer

                ' Only the first item of the folder is inspected. If that item is not a mail,
                ' report or meeting item, or raises an error (for example in an empty folder), the
                ' decision is deferred to the next folder.
                If Not m_InSentItemsDetermined Then
                    Try
                        oOLItem = CurrentFolder.Items.Item(1)
                        If IsEmail(oOLItem) Or IsReport(oOLItem) Or IsMeetingItem(oOLItem) Then
                            m_InSentItems = ObjectInSentItems(oOLItem)
                            m_InSentItemsDetermined = True
                            LogValue("InSentItems", m_InSentItems.ToString)
                        End If
                        oOLItem = Nothing
                    Catch ex As Exception
                        LogError(ex.Message, "Determining InSentItems")
                    End Try
                End If

                ' pPeriodFrom and pPeriodTill are "yyyyMMdd" strings. "20240131" gives year 2024,
                ' month 01 and day 31 through implicit conversion. The range runs from 00:00:00 of
                ' the first day to 23:59:59 of the last.
                If pPeriod Then
                    FilteredItems.IncludeRecurrences = True
                    Dim what As String = IIf(m_InSentItems, "[SentOn]", "[ReceivedTime]")
                    Dim f = New DateTime(pPeriodFrom.Substring(0, 4), pPeriodFrom.Substring(4, 2), pPeriodFrom.Substring(6), 0, 0, 0)
                    Dim t = New DateTime(pPeriodTill.Substring(0, 4), pPeriodTill.Substring(4, 2), pPeriodTill.Substring(6), 23, 59, 59)
                    ' Format "g" produces the current culture's short date and time, without
                    ' seconds, in the Restrict filter text.
                    Dim restrictCriteria As String = what & "<=""" & t.ToString("g") & """ AND " _
                                                    & what & ">=""" & f.ToString("g") & """"
                    LogValue("restrictCriteria", restrictCriteria)
                    LogMessage("temp: before Restrict", CLogger.LogCommandType.StandardLog_Command)
                    ' Restrict returns a new filtered collection. The loop below walks that
                    ' collection, or the unfiltered Items when no period is set.
                    FilteredItems = FolderItems.Restrict(restrictCriteria)
                    LogMessage("temp: after Restrict", CLogger.LogCommandType.StandardLog_Command)
                End If

                ' Iteration uses the collection's GetFirst and GetNext cursor. LoopItem is only a
                ' counter used in log text.
                LoopItem = 1
                oOLItem = FilteredItems.GetFirst
                Do Until oOLItem Is Nothing
                    Try
                        If VeelToFileInterrupted Then Exit Do

                        LogMessage("Item(" & LoopItem.ToString & ")", CLogger.LogCommandType.StandardLog_Command)
                        sItem = oOLItem.Subject

                        If oOLItem Is Nothing Then
                            AddToManyToFileLog("Error in item (" & LoopItem & "('" & sItem & "') of folder " & CurrentFolder.Name)
                        ElseIf IsEmail(oOLItem) Or IsReport(oOLItem) Or IsMeetingItem(oOLItem) Then
                            MsgFile = ""
                            ' Saving the item in Outlook is used as the permission test. An item
                            ' that cannot be saved is logged and not exported.
                            If Not CanBeSaved(oOLItem, FName) Then
                                LogMessage("No permission to save EMail in Outlook!! Added to logfile.", CLogger.LogCommandType.StandardLog_Command)
                                AddToManyToFileLog("No permission to save EMail in Outlook!! '" & sItem & "'")
                                Fail = True
                            Else
                                oEmail2F = New M2F_Mail
                                If oEmail2F.Make(oOLItem, False, False) Then

                                    ' Items rejected by MatchesFilters are skipped without a log entry.
                                    If Not AutoArchive.MatchesFilters(oEmail2F, x0586, x0587, x0588, x0589) Then
                                        Fail = True
                                    Else
                                        ' Builds the per-item metadata: attachment choice, whether
                                        ' to keep the item in Outlook derived from the copy style,
                                        ' and the output directory for this folder.
                                        MetaVeilig = InitMeta(pSaveAtts, Copy, CurrentDirectory)
                                        MetaVeilig.FCCommon.OndwMail = oEmail2F.MySubject
                                        MetaVeilig.FCCommon.SaveMail = True
                                        LogPSTVanMail(oEmail2F)


                                        ' Phase2 performs the actual export. A failure marks the
                                        ' archive as failed and, through the check below,
                                        ' interrupts the run.
                                        Phase2Succeeded = Phase2(MetaVeilig, Nothing, oEmail2F, Nothing, False, True)
                                        ' Fail stays True for items that failed Make or were
                                        ' rejected by the filters, so the removal and verification
                                        ' steps below skip them.
                                        Fail = False
                                        If Not Phase2Succeeded Then
                                            pArchiveFailed = True
                                        End If
                                    End If
                                    LogValue("Phase2Result", Phase2Succeeded.ToString)
                                Else
                                    LogError("EMail.Make mislukt!!")
                                    Fail = True
                                End If
                            End If
                            If Not Fail Then
                                ' The Outlook item is deleted only when the saved file can be
                                ' found. An item is never removed without a file on disk, and a
                                ' failed delete leaves it in Outlook.
                                MsgFile = oEmail2F.FilePath & SaveProcedures.GetFileName(oEmail2F)
                                MsgFile = ApplyAllowedChars(MsgFile)
                                If oEmail2F.RemoveFromOL Then
                                    If FileFound(MsgFile) Then
                                        If Not oEmail2F.OLMail Is Nothing Then
                                            Try
                                                oEmail2F.OLMail.Delete()
                                            Catch ex As Exception
                                                ' niets
                                            End Try
                                        End If
                                    End If
                                End If
                                ' A single failed Phase2 stops this loop, skips subfolders and
                                ' makes every caller up the chain return False.
                                VeelToFileInterrupted = Not Phase2Succeeded
                            End If

                            KillM2F_Mail(oEmail2F)
                            ' The missing-file check is skipped for https targets, after an
                            ' interruption and for items that were never exported.
                            If VeelToFileInterrupted = False And MsgFile <> "" And Not MsgFile.StartsWith("https") AndAlso Not Fail Then
                                If Not FileFound(MsgFile) Then
                                    AddToManyToFileLog("Mail could not be saved and is not removed from Outlook: " & MsgFile)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' An exception in one item is logged and the loop continues with the next
                        ' item.
                        LogError(ex.Message, "(Item " & LoopItem.ToString)
                    Finally
                        ' Clearing the reference does not affect GetNext, which advances the
                        ' collection's own cursor.
                        oOLItem = Nothing
                    End Try
                    If VeelToFileInterrupted Then Exit Do
                    oOLItem = FilteredItems.GetNext
                    LoopItem += 1
                Loop
            End If

            ' With subfolders disabled, the function returns False after this folder's items. No
            ' recursion takes place.
            If Not pIncludeSubdirs Then Return False

            LogValue("VeelToFileInterrupted", VeelToFileInterrupted)
            ' Folders are copied out of the 1-based Outlook collection into a list so they can be
            ' sorted by name before processing.
            Dim lOLFldrs As New List(Of Outlook.MAPIFolder)
            If VeelToFileInterrupted = False Then
                ' now, next level...
                If CurrentFolder.Folders.Count > 0 Then
                    ' Collect all the items into a temporary List(Of..) before processing them.
                    For x = 1 To CurrentFolder.Folders.Count
                        lOLFldrs.Add(CurrentFolder.Folders.Item(x))
                    Next
                    ' Sort the objects you want based on the column value you want.
                    lOLFldrs.Sort(_OLFldrComparer)
                    ' The list is 0-based, hence x - 1.
                    For x = 1 To lOLFldrs.Count
                        Dim SubFolder As Outlook.MAPIFolder = lOLFldrs.Item(x - 1)

                        SubDir = CurrentDirectory
                        ' In InSameDir mode, every subfolder writes into the current directory and
                        ' no new path is checked.
                        If Not InSameDir Then
                            ' The subfolder name is passed through FilterFileASCII and trimmed
                            ' before being appended as a path segment.
                            SubDir = GoodPath(SubDir, True) & FilterFileASCII(SubFolder.Name).Trim

                            '  ... kill illegal characters...
                            LogValue("NextDirectory", SubDir)
                            Try
                                Dim CheckLen As Boolean = True
                                CheckFailed = False
                                ' A subfolder whose path fails the length check is skipped with
                                ' its whole subtree. Processing moves on to the next sibling.
                                If Not CheckPathLen(SubDir, CheckLen, CheckFailed) Then
                                    LogMessage("(Not CheckPathLen), continuing to next dir...", CLogger.LogCommandType.StandardLog_Command)
                                    Continue For
                                End If

                            Catch ex As Exception
                                LogError(ex.Message, "CheckPathLen error. Continuing to next dir...")
                                Continue For
                            End Try
                        End If

                        ' The first subfolder that returns False stops this loop and propagates
                        ' False upward.
                        If Not RecursiveSavePSTM2F(SubFolder, SubDir, Copy, AlleenPrullenbak, RangePath, RangeFrom, RangeTill, InSameDir, x0586, x0587, x0588, x0589) Then
                            Return False
                        End If
                    Next
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex.Message)
            Return False
        Finally
            ' Releases the last item reference on every exit path, including the early returns
            ' above.
            If Not oOLItem Is Nothing Then
                oOLItem = Nothing
            End If
            oEmail2F = Nothing

            LogMethod("RecursiveSavePSTM2F", False)
        End Try
    End Function

    ''' <summary>
    ''' Fetches the item at a 1-based index and its subject text. Any error, such as an index out of
    ''' range, yields Nothing.
    ''' </summary>
    Private Function NextOutlookItem(ByRef CurrentFolder As Outlook.MAPIFolder, ByRef ItemIndex As Integer, ByRef Subj As String) As Object
        On Error GoTo L0

        Dim OLItem = CurrentFolder.Items.Item(ItemIndex)
        Subj = ObjectGetSubject(OLItem)
        Return OLItem
L0:
        Return Nothing
    End Function

    ''' <summary>
    ''' The item is returned as a String through implicit late-bound conversion. If that raises an
    ''' error, the placeholder "&lt;unknown item&gt;" is returned instead.
    ''' </summary>
    Private Function ObjectGetSubject(ByRef OLItemObject) As String
        On Error GoTo L0
        Return OLItemObject
L0:
        Return "<unknown item>"

    End Function

    ''' <summary>
    ''' An empty operand always yields False, so an empty bound never excludes a folder. Both sides
    ''' are lowercased before the string comparison.
    ''' </summary>
    Private Function GreaterThan(ByVal s1 As String, ByVal s2 As String) As Boolean
        If s1 = "" Or s2 = "" Then Return False
        Return s1.ToLower > s2.ToLower
    End Function

    Private Function SmallerThan(ByVal s1 As String, ByVal s2 As String) As Boolean
        If s1 = "" Or s2 = "" Then Return False
        Return s1.ToLower < s2.ToLower
    End Function

    Public pSavedOutlookFolder As String = ""

    ''' <summary>
    ''' Tries SentOn first, but only for sent items dated no later than tomorrow. It then tries
    ''' ReceivedTime, then CreatedTime, and finally the current time. That last fallback is
    ''' "yyyyHHmm", so 14:05 in 2024 gives "20241405".
    ''' </summary>
    Private Function GetFormattedDate(ByVal OLItemObject As Object, Optional ByVal InSentItems As Boolean = False) As String
        Try
            Try
                If InSentItems Then
                    ' false possitives due to timezones. Code appears to be healthy, situation at the time of writing not.
                    If OLItemObject.SentOn <= Now.AddDays(1) Then
                        Return Format(OLItemObject.SentOn, "yyyyMMdd")
                    Else
                        InSentItems = False
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If Not InSentItems Then
                    Return Format(OLItemObject.ReceivedTime, "yyyyMMdd")
                End If
            Catch ex As Exception
            End Try
            Try
                Return Format(OLItemObject.CreatedTime, "yyyyMMdd")
            Catch ex As Exception
            End Try
            Return Format(Now, "yyyyHHmm")

        Catch ex As Exception
            LogError(ex.Message, "GetFormattedDate")
            Return Format(Now, "yyyyHHmm")
        End Try
    End Function

    ''' <summary>
    ''' Order tried: the Outlook item's SentOn, the wrapper's SentOn, the item's ReceivedTime, the
    ''' wrapper's ReceivedOn, then CreatedTime, then the "yyyyHHmm" fallback. Each step is skipped
    ''' if it raises an error.
    ''' </summary>
    Private Function GetFormattedDate(ByVal OLM2FItem As M2F_Mail) As String
        Try
            Try
                ' false possitives due to timezones. Code appears to be healthy, situation at the time of writing not.
                If OLM2FItem.OLMail.SentOn <= Now.AddDays(1) Then
                    Return Format(OLM2FItem.OLMail.SentOn, "yyyyMMdd")
                End If
            Catch ex As Exception
            End Try
            Try
                ' false possitives due to timezones. Code appears to be healthy, situation at the time of writing not.
                If OLM2FItem.SentOn <= Now.AddDays(1) Then
                    Return Format(OLM2FItem.SentOn, "yyyyMMdd")
                End If
            Catch ex As Exception
            End Try
            Try
                Return Format(OLM2FItem.OLMail.ReceivedTime, "yyyyMMdd")
            Catch ex As Exception
            End Try
            Try
                Return Format(OLM2FItem.ReceivedOn, "yyyyMMdd")
            Catch ex As Exception
            End Try
            Try
                Return Format(CObj(OLM2FItem.OLMail).CreatedTime, "yyyyMMdd")
            Catch ex As Exception
            End Try
            Return Format(Now, "yyyyHHmm")
        Catch ex As Exception
            LogError(ex.Message, "GetFormattedDate")
            Return Format(Now, "yyyyHHmm")
        End Try

    End Function

    ''' <summary>
    ''' Only logs the folder path recorded on the wrapper. Any error is logged and swallowed.
    ''' </summary>
    Private Sub LogPSTVanMail(ByRef EMail As M2F_Mail)
        Try
            Dim PSTVanMail As String = EMail.R_FolderPath
            LogValue("EMail.OutlookItemObject.parent.FolderPath", PSTVanMail)
        Catch ex As Exception
            LogError(ex.Message, "LogPSTVanMail")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the log file path, or "" once logging has failed in this run. The name has the form
    ''' "&lt;LogName&gt; d-M HH-mm-ss.log": day 5, month 3 at 09:07:02 gives "5-3 09-07-02.log". Day
    ''' and month are not zero-padded.
    ''' </summary>
    Friend Function AddToManyToFileLog(Optional ByRef Melding As String = "") As String
        Try
            If m_Overslaan Then Return ""
            Dim LogName As String = "MailToFile_ManyToFile"
            If PublicValues.AARunning Then
                LogName = "MailToFile_AutoArchive"
            End If
            ' The file is created, or appended to, only when a real message arrives. An empty call
            ' before that returns the still-empty name.
            If m_ErrorLogManyToF Is Nothing And Melding <> "" Then
                If m_ErrorLogFile = "" Then
                    m_ErrorLogFile = MailToFilePad.GetLogDir() & LogName & " " & DateAndTime.Day(Now).ToString & "-" & Month(Now).ToString & " " & Hour(Now).ToString(New String("0"c, 2)) & "-" & Minute(Now).ToString(New String("0"c, 2)) & "-" & Second(Now).ToString(New String("0"c, 2)) & ".log"
                End If
                m_ErrorLogManyToF = My.Computer.FileSystem.OpenTextFileWriter(m_ErrorLogFile, True)
            End If
            If Melding <> "" Then m_ErrorLogManyToF.WriteLine(Now.ToString & " " & Melding)
            Return m_ErrorLogFile

        Catch ex As Exception
            If Not m_ErrorLogManyToF Is Nothing Then
                Try
                    m_ErrorLogManyToF.Close()
                Catch
                End Try
                m_ErrorLogManyToF = Nothing
            End If
            ' After any failure, the writer is discarded and further calls return "" for the rest
            ' of the run.
            m_Overslaan = True
            LogError(ex.Message, "AddToManyToFileLog")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Saving the item both tests and commits it. Any error returns False.
    ''' </summary>
    Private Function CanBeSaved(ByRef MItem As Object, ByRef MFolder As String) As Boolean
        On Error GoTo L99

        MItem.Save()
        Return True
L99:
        Return False
    End Function

    ''' <summary>
    ''' SaveInOL comes from the copy style through LongToBool. The output path is the current
    ''' folder's target directory.
    ''' </summary>
    Friend Function InitMeta(ByVal SaveAtts As Boolean, ByVal CStyle As PublicValues.CopyStyle, Optional ByVal CurrDir As String = "") As mcInterface.FCMeta
        Dim Meta As mcInterface.FCMeta = Nothing

        Meta.ItemSending = False
        Meta.FCCommon.SaveAtt = SaveAtts
        Meta.FCCommon.SaveInOL = LongToBool(CStyle)
        Meta.FCOutput.Path = CurrDir

        Return Meta
    End Function

    Public pIncludeSubdirs As Boolean = True
    ''' <summary>
    ''' pPeriodFrom and pPeriodTill must be "yyyyMMdd" when pPeriod is set. Both the Restrict filter
    ''' and CheckDate read them in that form.
    ''' </summary>
    Public pPeriod As Boolean
    Public pPeriodFrom As String
    Public pPeriodTill As String
    Public pSaveAtts As Boolean
    ''' <summary>
    ''' "yyyyMMdd" strings sort in date order, so string comparison works: "20240215" lies before
    ''' "20240301". This two-argument call binds to the Object overload of GetFormattedDate. Errors
    ''' return False and exclude the mail.
    ''' </summary>
    Public Function CheckDate(ByRef EMail As M2F_Mail) As Boolean
        Try
            If Not pPeriod Then Return True
            If pPeriodFrom <> "" Or pPeriodTill <> "" Then
                Dim Test As String = GetFormattedDate(EMail, m_InSentItems)
                If pPeriodFrom <> "" Then
                    If Test < pPeriodFrom Then
                        Return False
                    End If
                End If
                If pPeriodTill <> "" Then
                    If Test > pPeriodTill Then
                        Return False
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            LogError(ex.Message, "CheckDate")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Tries several ways to match the item's folder, or one of its ancestors, against the default
    ''' Sent Mail folder: by reference, then by EntryID. The flow string records each branch taken
    ''' and is logged in Finally, whatever the outcome.
    ''' </summary>
    Private Function ObjectInSentItems(ByVal OLItem) As Boolean
        Dim flow As String = ""

        Try
            Dim Result As Boolean = False

            LogValue("ObjectInSentItems > Item.parent.EntryID", OLItem.parent.EntryID)
            flow = "a"

            If OLItem.parent Is GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail) Then
                flow = flow & "b"
                Result = True
            ElseIf OLItem.parent.EntryID = GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).EntryID Then
                flow = flow & "d"
                Result = True
            ElseIf OLItem.parent.parent Is GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail) Then
                flow = flow & "e"
                Result = True
            ElseIf OLItem.parent.EntryID = GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail, OLItem.parent.EntryID).EntryID Then
                ' Sent Items: exchange/Outlook 2013 heeft dit nodig...
                ' This is a double check, May give faulty results using IMAP-accounts
                flow = flow & "1"
                Result = True
            Else
                Try
                    ' An item may have no third-level parent. The resulting error is caught and
                    ' recorded as "H".
                    If OLItem.parent.parent.parent Is GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail) Then
                        flow = flow & "f"
                        Result = True
                    End If
                Catch ex As Exception
                    flow = flow & "H" ' Too many levels
                    Result = False
                End Try

                If Not Result Then
                    flow = flow & "g"
                    Result = False
                End If
                flow = flow & "i"
            End If

            LogValue("ObjectInSentItems", BooleanToString(Result))
            Return Result
        Catch ex As Exception
            LogError(ex.Message, "ObjectInSentItems")
            Return False
        Finally
            LogValue("ObjectInSentItems > Flow", flow)
        End Try
    End Function

    ''' <summary>
    ''' Shared across recursion levels and reset by SaveMAPIFolder. Once it is True, the sent-items
    ''' check is not repeated.
    ''' </summary>
    Private m_InSentItemsDetermined As Boolean = False
    Dim _OLFldrComparer As OLFldrColumnComparer = New OLFldrColumnComparer()

    ''' <summary>
    ''' Orders subfolders by Name using String.CompareTo, which compares according to the current
    ''' culture.
    ''' </summary>
    Private Class OLFldrColumnComparer
        Implements IComparer(Of Outlook.MAPIFolder)

        Public Function Compare(ByVal x As Outlook.MAPIFolder, ByVal y As Outlook.MAPIFolder) _
                                               As Integer Implements IComparer(Of Outlook.MAPIFolder).Compare
            Return x.Name.CompareTo(y.Name)
        End Function

    End Class

End Module
