' Walks a folder tree of saved .msg mail files and processes each file again. For each file it
' derives a new name from the file's properties, updates its custom properties, index entries and
' optional database record, and then puts each folder's timestamp back. RunLegacy drives the run
' and OpenOLMailsFromRoot wraps it in the status screen. AllItemsRecurse walks folders depth first
' in sorted order and filters them by the From/Till range and the exclude list, LegacyPerFolder
' prepares each folder's index, and UpdateFile handles one file. InitReadRegistry and DoLegacy
' must run first, because they fill m_From, m_Till, ExcludeDirs and m_Root, which the range tests
' read. Module fields carry run state between these calls: the error log, the per-folder name and
' MailID lists, and folder dates still to be restored.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports M2FRoutines.FileSystemManipulation
Imports AlriTo.EmailBewerkingen
Imports AlriTo.FCBewaar
Imports AlriTo.SaveProcedures
Imports AlriTo.PublicValues
Imports AlriTo.StringManipulations
Imports M2FRoutines.M2FLib
Imports AlriTo.DSO21Properties
Imports AlriTo.mcInterface
Imports AlriTo.DatabaseController

Module Legacy
    ''' <summary>
    ''' Counters reset by AllItemsRoot before each walk and logged as totals after it.
    ''' </summary>
    Private cFolders As Integer = 0, cFilteredFiles As Integer = 0
    ''' <summary>
    ''' Both are reset to zero at the start of each RunLegacy.
    ''' </summary>
    Private Mislukt As Integer, AccessErr As Integer
    ''' <summary>
    ''' Set by RunLegacy when the database option is on. UpdateFile clears it after its first
    ''' database status check, so at most one database error line reaches the legacy log per run.
    ''' </summary>
    Private LogDBError As Boolean
    ''' <summary>
    ''' m_From and m_Till are paths relative to m_Root, stored without a trailing backslash. They
    ''' are appended to m_Root for the range tests, and an empty value means no bound on that side.
    ''' </summary>
    Private m_From As String, m_Till As String, m_Root As String
    ''' <summary>
    ''' Opened on the first non-empty AddToLog message and closed by RunLegacy after the walk. While
    ''' it stays Nothing, no legacy log file has been written in this run.
    ''' </summary>
    Private m_ErrorLogFile As System.IO.StreamWriter = Nothing
    Private m_LogFileName As String = ""
    ''' <summary>
    ''' Set once AddToLog fails; from then on every AddToLog call returns an empty string without
    ''' writing.
    ''' </summary>
    Private m_Overslaan As Boolean = False
    ''' <summary>
    ''' m_FileList and m_IDList hold the per-folder name and MailID lists read from the index.
    ''' LegacyPerFolder fills them and UpdateFile reads them for its fast skip. m_Sep is the list
    ''' separator taken from EF.Separator.
    ''' </summary>
    Private m_FileList As String = "", m_IDList As String = "", m_Sep As String = EF.Separator
    ''' <summary>
    ''' Existing directories from the LegacyExclude setting. AllItemsRecurse leaves these out of
    ''' each subfolder list it builds.
    ''' </summary>
    Private ExcludeDirs As New List(Of String)
    ''' <summary>
    ''' A folder path and the date it should get back. It is kept when both ways of setting the date
    ''' fail, so that SetDirDateTime can try again later.
    ''' </summary>
    Friend Class DirInfo
        Friend DirName As String
        Friend DirDateTime As Date
        Public Sub New()
        End Sub
        Public Sub New(sDirName As String, dtDirDateTime As Date)
            DirName = sDirName
            DirDateTime = dtDirDateTime
        End Sub
    End Class
    ''' <summary>
    ''' Folders whose original date is still to be restored. DateTimeCode adds to it, and
    ''' SetDirDateTime removes each entry it manages to set.
    ''' </summary>
    Friend pDirDateTime As New List(Of DirInfo)
    Public Sub InitReadRegistry()
        Try
            ' Cleared first so that repeated calls do not pile up entries from earlier reads.
            ExcludeDirs.Clear()
            ' The setting is a '|'-separated list. Empty pieces and directories that do not exist
            ' are dropped, so 'C:\A||C:\Gone' keeps only C:\A when that folder exists and C:\Gone
            ' does not.
            For Each sTempDir As String In Split(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LegacyExclude", ""), "|")
                If sTempDir <> "" Then
                    If IO.Directory.Exists(sTempDir) Then
                        ExcludeDirs.Add(sTempDir)
                    End If
                End If
            Next
            LogValue("ExcludeDirs.Count", ExcludeDirs.Count.ToString)
            m_From = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LegacyDirFrom", "")
            m_Till = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LegacyDirTill", "")
            ' One trailing backslash is removed, so 'Sub\' becomes 'Sub' before it is appended to
            ' m_Root in DoLegacy and in the range tests.
            If Right(m_From, 1) Like "\" Then m_From = Left(m_From, Len(m_From) - 1)
            If Right(m_Till, 1) Like "\" Then m_Till = Left(m_Till, Len(m_Till) - 1)
            LogValue("m_From", m_From)
            LogValue("m_Till", m_Till)
        Catch ex As Exception
            LogError(ex.Message, "InitReadRegistry")
        End Try
    End Sub
    ''' <summary>
    ''' Sets m_Root from the chosen folder and asks the user to confirm a run that is limited by
    ''' From, Till or excluded folders. Returns True when the run may go ahead: at once when nothing
    ''' limits it, otherwise only when the user answers Yes. An exception gives False.
    ''' </summary>
    Public Function DoLegacy(ByRef Subdir As String) As Boolean
        Try
            m_Root = GoodPath(Subdir, True, "\")
            Dim LegacyDirs As Integer
            ' When neither bound is set and ExcludeDirs is Nothing, the run starts at once.
            ' Otherwise the steps below still return True without a question if both bounds are
            ' empty and no folder is excluded.
            If m_From = "" And m_Till = "" And IsNothing(ExcludeDirs) Then Return True

            ' The question is built from resource strings. Resource 28 opens it, and 29 and 30
            ' introduce the From and Till paths, each shown in full as m_Root plus the relative
            ' value.
            Dim sMsg As String = LanReg.LAN.ResString(28, ILang.ResStringType.RSCommon, Nothing)
            If m_From <> "" Then
                sMsg &= " " & LanReg.LAN.ResString(29, ILang.ResStringType.RSCommon, Nothing) & vbNewLine & m_Root & m_From & vbNewLine
            End If
            If m_Till <> "" Then
                sMsg &= " " & LanReg.LAN.ResString(30, ILang.ResStringType.RSCommon, Nothing) & vbNewLine & m_Root & m_Till & vbNewLine
            End If
            LegacyDirs = ExcludeDirs.Count
            If LegacyDirs > 0 Then
                ' Resource 32 is used for exactly one excluded folder and 33 for more, so a count
                ' of 1 and a count of 3 get different wording. The whole text is trimmed before it
                ' is shown.
                sMsg = Trim(sMsg & " " & LanReg.LAN.ResString(31, ILang.ResStringType.RSCommon, Nothing) & " " & LegacyDirs.ToString & " " & LanReg.LAN.ResString(IIf(LegacyDirs = 1, 32, 33), ILang.ResStringType.RSCommon, Nothing) & " " & LanReg.LAN.ResString(31, ILang.ResStringType.RSCommon, Nothing))
                ' Each backslash gets a following space, and a line break just before the final
                ' '?' is removed so that the question mark ends the last path line.
                Return MsgBox((sMsg.Replace("\", "\ ") & "?").Replace(vbNewLine & "?", "?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MailToFile") = vbYes
            Else
                If m_From <> "" Or m_Till <> "" Then Return MsgBox((sMsg.Replace("\", "\ ") & "?").Replace(vbNewLine & "?", "?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MailToFile") = vbYes
            End If
            ' Reached only when no bound is set and no folder is excluded.
            Return True
        Catch ex As Exception
            LogError(ex.Message, "DoLegacy")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs a whole legacy pass over Root. The order matters: log state and counters are reset, the
    ''' tree is processed with pLegacyRunning on, folder dates that could not be restored during the
    ''' walk are retried, and only then is the log file closed and its name shown.
    ''' </summary>
    Public Sub RunLegacy(Root As String, ByRef Recurse As Boolean)
        Try
            ' The user folder is fetched only outside debug mode.
            If LanReg.REG.DebugMode = False Then MailToFilePad.GetUserFolder(True, False, True)

            LogValue("pSaveAsXml", pSaveAsXml.ToString)
            LogValue("pLegacyFast", pLegacyFast.ToString)
            ' Arms the one-time database error check in UpdateFile.
            If LanReg.REG.UseDB = True Then LogDBError = True
            Mislukt = 0 : AccessErr = 0
            ' pLegacyRunning stays True only while the tree is processed. Many AddToLog calls in this
            ' module are gated on it.
            x0756 = True ' Tijdens een Legacy of 'gewone' Verwerking worden geen meldingen getoond die de gebruiker direct moet weten
            ' maar alles wordt in logfile bijgehouden.
            pLegacyRunning = True
            ' A new run gets a new log file name and re-enables logging after a failure in an
            ' earlier run.
            m_LogFileName = "" : m_Overslaan = False
            OpenOLMailsFromRoot(Root, Recurse)
            ' Switched off as soon as the walk ends, so the AddToLog calls gated on it stop
            ' writing.
            pLegacyRunning = False
            ' Hier worden eventueel nog de mappen bij behorende gebruikerstijd opnieuw van een Date&Time voorzien.
            SetDirDateTime("1")
            Dim RTFName As String
            ' The log file exists only if some message was written during the run.
            If m_ErrorLogFile IsNot Nothing Then
                ' Called without a message, AddToLog writes nothing and only returns the current
                ' file name.
                RTFName = AddToLog()
                If RTFName = "" Then RTFName = "the Legacy-logfile"
                m_ErrorLogFile.Close() : m_ErrorLogFile = Nothing
                ' The file name is passed to error resource 40 with a line break on each side. The
                ' argument array is built by splitting a '%&^'-joined string.
                MsgBox(LanReg.LAN.ResString(40, ILang.ResStringType.RSErrors, Split(vbNewLine & "%&^" & Trim(RTFName) & "%&^" & vbNewLine, "%&^")), MsgBoxStyle.Exclamation, LanReg.LAN.ResString(67, ILang.ResStringType.RSCaptions, Nothing))
            End If
        Catch ex As Exception
            LogError(ex.Message, "RunLegacy")
        End Try
    End Sub
    ''' <summary>
    ''' Resets the error and abort state, shows the status screen and walks the tree. It then
    ''' processes the recovery list and checks saved messages before hiding the screen. The status
    ''' screen steps sit in their own Try blocks, so a failing screen is logged without stopping the
    ''' walk or the final checks.
    ''' </summary>
    Private Sub OpenOLMailsFromRoot(Root As String, ByRef Recurse As Boolean)
        Try
            ' PublicVariablen resetten
            ResetDBErrors()

            ' Resetten van 'Abort'
            ResetAbortSaving()
            Try
                StScr.CancelSaving = False : StScr.CancelSavingVisible = True : StScr.Show() : StScr.CancelSavingVisible = True : StScr.Initialize() : StScr.Refresh() : StScr.Refresh()

                ' Resource 232 is shown only when a Till bound is set.
                If m_Till <> "" Then StScr.UpdateStatus(LanReg.LAN.ResString(232, ILang.ResStringType.RSCaptions, Nothing))
            Catch ex As Exception
                LogError(ex.Message, "OpenOLMailsFromRoot[1]")
            End Try

            ' AllItemsRoot receives Recurse by value, so a stop inside the walk does not change
            ' this method's Recurse.
            AllItemsRoot(Root, Recurse)
            Try
                StScr.UpdateStatus(LanReg.LAN.ResString(76, ILang.ResStringType.RSMsgBoxes, Nothing))
                ProcessRecoveryList()
                CheckSavedMsgs()
                StScr.Verberg()
            Catch ex As Exception
                LogError(ex.Message, "OpenOLMailsFromRoot[2]")
            End Try
        Catch ex As Exception
            LogError(ex.Message, "OpenOLMailsFromRoot")
        End Try
    End Sub
    ''' <summary>
    ''' Handles one folder. True lets the walk go on to the next folder and False makes
    ''' AllItemsRecurse stop the whole walk. Every Return still passes through the Finally block,
    ''' which restores pLegacyFast and the folder timestamp.
    ''' </summary>
    Private Function LegacyPerFolder(ByVal FolderPath As String, ByVal SubdirList As List(Of String)) As Boolean
        ' FolderDate starts at a sentinel date. If the method returns before GetFolderDate runs,
        ' DateTimeCode in the Finally block sees the sentinel and leaves the folder date alone.
        Dim FolderDate As Date = #1/1/0100 12:00:01 AM#, DTString1 As String = "", MailInLijst As String
        ' X0793Temp keeps the caller's pLegacyFast, so the Finally block can put it back after
        ' this folder turns it off.
        Dim X0793Temp As Boolean = pLegacyFast, M As M2F_Mail, Afzender As String = Nothing

        Dim LegacyRootXmlName As String
        Try
            ' DirGzLijst collects the folder's .msg files, and RegenerateGz marks that the index
            ' no longer matches them. LC counts files for the status text across both the check
            ' loop and the main loop.
            Dim LC As Long = 0, MsgFile As String, Aborted As Boolean = False, RegenerateGz As Boolean = False, DirGzLijst As New List(Of String)

            LogMethod("LegacyPerFolder", True)
            LogValue("x0404", FolderPath)
            LogValue("pLegacyFast", BooleanToString(pLegacyFast))
            If IO.Directory.Exists(FolderPath) = False Then
                ' De gekozen Folder bestaat niet meer
                LogError("Serious failure: Folder does not (or no longer) exist")
                MailInLijst = "Serious failure: Folder does not (or no longer) exist: " & FolderPath
                AddToLog(MailInLijst)
                ' The ContinueLegacy setting decides whether a missing folder ends the whole walk
                ' or only skips this folder.
                Return LanReg.REG.ContinueLegacy
            End If
            ' CheckPathLen may set Aborted. A path that is too long skips this folder, and the
            ' walk goes on unless an abort was reported.
            If CheckPathLen(FolderPath, False, Aborted) = False Then
                MailInLijst = "x0404 too long or contains illegal characters: '" & FolderPath & "'"
                AddToLog(MailInLijst)
                Return Not Aborted
            End If

            ' Ophalen bestandslijst
            For Each MailInLijst In Split(EF.GetFileList(FolderPath, "*.msg"), "|")
                If MailInLijst <> "" Then
                    If MailInLijst.Length > 240 Then MailInLijst = FixMsgFileLength(MailInLijst)
                    DirGzLijst.Add(MailInLijst)
                End If
            Next
            ' Both forms of the folder date are read before any file changes, since deleting and
            ' renaming files inside the folder changes its timestamp. DateTimeCode compares them
            ' afterward.
            FolderDate = GetFolderDate(FolderPath)
            DTString1 = GetFolderDateGeneral(FolderPath)
            LogValue("x0338", DTString1)
            ' The index checks below run only when pSaveAsXml is set.
            If pSaveAsXml Then
                ' A cancel pressed on the status screen is answered here. No ends this folder and
                ' the walk, and Yes carries on.
                If StScr.OnderbreekViaStatusScherm Then
                    StScr.ResetCancelSaving()
                    If MsgBox(LanReg.LAN.ResString(16, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = vbNo Then
                        Aborted = True
                        StopLgcy(Aborted, FolderPath, DirGzLijst.Count)
                        Return Not Aborted
                    End If
                End If
                ' Without the vital fields the index cannot be trusted, so this folder is handled
                ' as if pLegacyFast were off.
                If VitalFieldsMissing(FolderPath) Then
                    LogMessage("Vital fields missing in '" & FolderPath & "' gz file")
                    pLegacyFast = False
                End If
                ' With no .msg files left, both index files are removed and the folder counts as
                ' done.
                If DirGzLijst.Count = 0 Then
                    ' Geen Gz bestand?
                    LogMessage("No files found! Deleting GZ files if found.")
                    LegacyRootXmlName = MailToFileXmlDirFullname(FolderPath)
                    If IO.File.Exists(LegacyRootXmlName) Then
                        IO.File.Delete(LegacyRootXmlName)
                    End If
                    LegacyRootXmlName = MailToFileXmlMailFullname(FolderPath)
                    If IO.File.Exists(LegacyRootXmlName) Then
                        IO.File.Delete(LegacyRootXmlName)
                    End If
                    Return Not Aborted
                Else
                    ' In fast mode, the stored mi_MsgFile list is compared with the files on disk.
                    ' Any difference deletes both index files and forces a rebuild.
                    If pLegacyFast Then
                        Dim ThisList As String
                        ThisList = EF.GetFieldValueList(FolderPath, "mi_MsgFile", m_Sep, False)
                        Dim ss() As String = Split(ThisList, m_Sep)
                        ' The count compared is UBound minus LBound of the split list. If each
                        ' stored name is followed by m_Sep, two names give three pieces, so the
                        ' value is 2 and matches two files. Any other count means the index is out
                        ' of date.
                        If UBound(ss) - LBound(ss) <> DirGzLijst.Count Then
                            LegacyRootXmlName = MailToFileXmlDirFullname(FolderPath)
                            If IO.File.Exists(LegacyRootXmlName) Then
                                IO.File.Delete(LegacyRootXmlName)
                            End If
                            LegacyRootXmlName = MailToFileXmlMailFullname(FolderPath)
                            If IO.File.Exists(LegacyRootXmlName) Then
                                IO.File.Delete(LegacyRootXmlName)
                            End If
                            RegenerateGz = True
                        Else
                            ' With equal counts, each file's name without its path must appear in
                            ' the stored list followed by m_Sep, compared without case. The first
                            ' missing name sets RegenerateGz and ends the loop.
                            For Each MsgFile In DirGzLijst
                                MailInLijst = Mid(MsgFile, InStrRev(MsgFile, "\") + 1)
                                If InStr(1, ThisList, MailInLijst & m_Sep, vbTextCompare) = 0 Then RegenerateGz = True : Exit For
                            Next
                        End If
                        LogValue("Difference", BooleanToString(RegenerateGz))
                    End If
                End If
            End If
            If pSaveAsXml Then
                LogMessage("Try to delete legacy.m2ftmp and legacy.m2fxml")
                ' A leftover legacy.m2ftmp must be gone before a new pass. If it cannot be
                ' deleted, the folder is skipped with a log line and the walk continues.
                LegacyRootXmlName = GoodPath(FolderPath, True, "\") & "legacy.m2ftmp"
                If IO.File.Exists(LegacyRootXmlName) Then
                    If TryDeleteFile(LegacyRootXmlName, True) = False Then
                        LogError("Delete file: " & LegacyRootXmlName, -46)
                        MailInLijst = "Could not delete file: '" & LegacyRootXmlName & "'"
                        AddToLog(MailInLijst)
                        Return Not Aborted
                    End If
                End If
                ' A legacy.m2fxml that cannot be deleted is only logged.
                LegacyRootXmlName = GoodPath(FolderPath, True, "\") & "legacy.m2fxml"
                If IO.File.Exists(LegacyRootXmlName) Then
                    If TryDeleteFile(LegacyRootXmlName, True) = False Then
                        LogError("Delete file: " & LegacyRootXmlName, -47)
                    End If
                End If
                ' The other index files are removed only when the folder has files. A folder
                ' without files has already returned above.
                If DirGzLijst.Count > 0 Then DeleteXmlFiles(FolderPath)
            End If
            If pSaveAsXml Then
                ' Cleared for each folder so that UpdateFile never matches against the previous
                ' folder's lists.
                m_FileList = "" : m_IDList = ""
                ' When a directory index exists, its subfolder entries are updated; otherwise one
                ' is written from SubdirList. Either way a failure is only logged, with
                ' EF.LastError preferred over EF.LastMessage.
                If GZDirFound(FolderPath) Then
                    If (EF.UpdateSubdirs(FolderPath)) Then
                        LogValue("EF.UpdateSubdirs", "True")
                    ElseIf EF.LastError Like "" = False Then
                        LogError(EF.LastError, -747)
                    ElseIf EF.LastMessage Like "" = False Then
                        LogMessage(EF.LastMessage)
                    Else
                        LogValue("EF.UpdateSubdirs", "False !")
                    End If
                Else
                    If MakeSubdirXml(FolderPath, SubdirList) Then
                        LogValue("EF.MakeSubdirXml", "True")
                    ElseIf EF.LastError Like "" = False Then
                        LogError(EF.LastError, -748)
                    ElseIf EF.LastMessage Like "" = False Then
                        LogMessage(EF.LastMessage)
                    Else : LogValue("EF.MakeSubdirXml", "False !")
                    End If
                End If
                ' The index matches the files, so the folder is not reprocessed. With pLegacyFiles set,
                ' each file is only opened to check that it can be read.
                If RegenerateGz = False And pLegacyFast Then
                    ' Each file is only opened with M.Make and its MyTo value read. Failures go to
                    ' the legacy log but do not stop the loop.
                    If pLegacyFiles Then
                        For Each MsgFile In DirGzLijst
                            LC = LC + 1
                            StScr.UpdateStatus(LanReg.LAN.ResString(13, ILang.ResStringType.RSCommon, Split(LC & "%&^" & DirGzLijst.Count & "%&^" & vbNewLine & "%&^" & MsgFile.ToString, "%&^")))

                            LogMessage("Checking File '" & MsgFile.ToString & "'...")
                            If StScr.OnderbreekViaStatusScherm Then
                                StScr.ResetCancelSaving()
                                If MsgBox(LanReg.LAN.ResString(16, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = vbNo Then
                                    Aborted = True
                                    StopLgcy(Aborted, FolderPath, DirGzLijst.Count)
                                    Return Not Aborted
                                End If
                            End If
                            M = New M2F_Mail
                            If M.Make(MsgFile) Then
                                Try
                                    Afzender = M.MyTo(False)
                                Catch
                                    MailInLijst = "(Check msg) Could not read '" & MsgFile & "'"
                                    AddToLog(MailInLijst)
                                End Try
                                If Afzender Is Nothing Then
                                    MailInLijst = "(Check msg) Could not open '" & MsgFile & "'"
                                    AddToLog(MailInLijst)
                                End If
                            Else
                                If M.ErrorMsg <> "" And pLegacyRunning Then
                                    MailInLijst = "(Check msg) Could not make '" & MsgFile & "'. Error: " & M.ErrorMsg
                                    AddToLog(MailInLijst)
                                End If
                                M = Nothing
                            End If
                            ' Afzender is reset so that this file's value cannot hide a failure on
                            ' the next file, and the mail object is released on each pass.
                            Afzender = Nothing : KillM2F_Mail(M)
                        Next
                    End If
                    ' Fast mode with an up-to-date index ends here, so the per-file update loop
                    ' below does not run for this folder.
                    Return Not Aborted
                Else
                    ' Otherwise the name and MailID lists are loaded for UpdateFile's fast skip. A
                    ' leading m_Sep is added only to a non-empty list that was read without an
                    ' error or message.
                    If GZFound(FolderPath) Then
                        m_FileList = EF.GetFieldValueList(FolderPath, "mi_MsgFile", "", False)
                        If EF.LastError <> "" Then
                            LogError(EF.LastError, -834)
                        ElseIf EF.LastMessage <> "" Then
                            LogMessage(EF.LastMessage)
                        ElseIf m_FileList = "" Then
                            LogMessage("FileList Is empty! No data in gz.")
                        Else
                            m_FileList = m_Sep & m_FileList
                        End If
                        m_IDList = EF.GetFieldValueList(FolderPath, "mi_MailID", "", False)
                        If EF.LastError <> "" Then
                            LogError(EF.LastError, -835)
                        ElseIf EF.LastMessage <> "" Then
                            LogMessage(EF.LastMessage)
                        ElseIf m_IDList = "" Then
                            LogMessage("IDList Is empty! No data in gz.")
                        Else
                            m_IDList = m_Sep & m_IDList
                        End If
                    Else
                        LogMessage("Index file Not found!")
                    End If
                End If
            End If
            ' Array voor opgeslagen files reinitieren
            InitSavedList()

            ' A legacy pass is started when xml saving is on and the index cannot be used for fast
            ' skipping, that is, when fast mode is off or no index file exists. StopLgcy uses the
            ' same condition to end the pass.
            If pSaveAsXml And (pLegacyFast = False Or (pLegacyFast = True And GZFound(FolderPath) = False)) Then
                LogMessage("Vlak voor 'StartLegacy()'")
                ' If the pass cannot start, no file in this folder is updated, but the walk goes
                ' on because Aborted is still False.
                If EF.StartLegacy(FolderPath) = False Then
                    LogError(EF.LastError, -232)
                    Return Not Aborted
                End If
            End If
            ' Aborted is cleared so that only an abort in the loop below ends the walk.
            Aborted = False
            Dim MetaData As FCMeta
            ' Each file goes through UpdateFile with the shared MetaData, which UpdateFile passes
            ' to MCI.EmptyFCMeta before filling it.
            For Each MsgFile In DirGzLijst
                LC = LC + 1
                StScr.UpdateStatus(LanReg.LAN.ResString(13, ILang.ResStringType.RSCommon, Split(LC & "%&^" & DirGzLijst.Count & "%&^" & vbNewLine & "%&^" & MsgFile.ToString, "%&^")))

                ' A cancel on the status screen asks the user. Otherwise the screen is brought
                ' back to the front for each file.
                If StScr.OnderbreekViaStatusScherm Then
                    StScr.ResetCancelSaving()
                    If MsgBox(LanReg.LAN.ResString(16, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = vbNo Then
                        Aborted = True
                        StopLgcy(Aborted, FolderPath, DirGzLijst.Count)
                        Return Not Aborted
                    End If
                Else
                    StScr.StatusToForeground()
                End If
                ' CheckLength is applied to the full file name. A name that fails is logged and
                ' skipped.
                If CheckLength(MsgFile, False) Then
                    ' An abort reported by UpdateFile ends the folder and the walk. Other failures
                    ' are logged, or the user is asked whether to continue.
                    If UpdateFile(MetaData, MsgFile.ToString, Aborted) = False Then
                            LogValue("Aborted", Aborted)
                            If Aborted = False Then
                                If LanReg.REG.ContinueLegacy Then
                                    MailInLijst = "The file " & MsgFile.ToString & " could not be opened or processed."
                                    AddToLog(MailInLijst)
                                    Aborted = False
                                Else
                                    ' Without ContinueLegacy the user decides: No aborts the walk,
                                    ' and Yes skips this file.
                                    Aborted = MsgBox(LanReg.LAN.ResString(22, ILang.ResStringType.RSErrors, MsgFile.ToString) & vbNewLine & LanReg.LAN.ResString(16, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MailToFile") = vbNo
                                End If
                            End If
                            If Aborted Then
                                StopLgcy(Aborted, FolderPath, DirGzLijst.Count)
                                Return Not Aborted
                            Else
                                StScr.StatusToForeground()
                            End If
                    End If
                Else
                    MailInLijst = "File Name too long: '" & MsgFile.ToString & "'"
                    AddToLog(MailInLijst)
                End If
            Next

            ' Reached after the last file, or at once for an empty list when xml saving is off.
            ' StopLgcy then ends or discards the pass.
            StopLgcy(Aborted, FolderPath, DirGzLijst.Count)
            Return Not Aborted
        Catch ex As Exception
            LogError(ex.Message, "LegacyPerFolder")
            ' An unexpected error stops the whole walk.
            Return False
        Finally
            ' pLegacyFast may be cleared for this folder only (see VitalFieldsMissing). It is put back
            ' here so the next folder starts from the caller's value.
            If pLegacyFast <> X0793Temp Then pLegacyFast = X0793Temp
            ' DateTimeCode is placed in the Finally section in order to assure that the folder DateTime is reset, even though 'return' is issued in the Try
            DateTimeCode(FolderDate, DTString1, FolderPath)
            LogMethod("LegacyPerFolder", False)
        End Try
    End Function
    ''' <summary>
    ''' Asks EF.GetFieldValueList about the fields mi_MsgFile, mi_MailID and mi_From for the folder,
    ''' and returns its result as a Boolean under Option Strict Off. An exception returns False, so
    ''' the folder keeps fast mode.
    ''' </summary>
    Private Function VitalFieldsMissing(FolderPath As String) As Boolean
        Try
            Dim FL As New List(Of String)
            FL.Add("mi_MsgFile") : FL.Add("mi_MailID") : FL.Add("mi_From")
            Return EF.GetFieldValueList(FolderPath, FL, m_Sep)
        Catch ex As Exception
            LogError(ex.Message, "VitalFieldsMissing")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Ends the legacy pass of one folder and acts only when pSaveAsXml is on. Under the same
    ''' condition LegacyPerFolder uses to start a pass, it ends or discards that pass; otherwise it
    ''' only removes a leftover legacy.m2ftmp.
    ''' </summary>
    Private Sub StopLgcy(Aborted As Boolean, FolderPath As String, FileCount As Integer)
        Try
            Dim LegacyRootXmlName As String = GoodPath(FolderPath, True, "\") & "legacy.m2ftmp"
            If pSaveAsXml And (pLegacyFast = False Or (pLegacyFast = True And GZFound(FolderPath) = False)) Then
                LogValue("Aborted", Aborted)
                ' An aborted pass is thrown away with EF.KillLegacyData first, and a direct delete
                ' of legacy.m2ftmp second. When neither applies, only a minor error is logged.
                If Aborted Then
                    If EF.KillLegacyData Then
                        LogMessage("Legacy tempfile removed by EF")
                    ElseIf IO.File.Exists(LegacyRootXmlName) Then
                        TryDeleteFile(LegacyRootXmlName, 5)
                        If IO.File.Exists(LegacyRootXmlName) Then
                            LogError("Legacy file not removed (" & LegacyRootXmlName & ")")
                        End If
                    Else
                        LogError("(not a serious error) KillLegacy=False AND legacy.m2ftmp does not exist: " & EF.LastError, -14)
                    End If
                Else
                    ' With no files there is nothing to keep, so the pass data is killed.
                    If FileCount = 0 Then
                        LogMessage("Vlak voor 'Call EF.KillLegacyData'")
                        EF.KillLegacyData()
                    Else
                        ' With files, the pass is stopped first and its temporary data removed
                        ' afterward. Deleting the file is the fallback when KillLegacyData returns
                        ' False, and a file that survives both is logged.
                        LogMessage("Vlak voor 'StopLegacy()'")
                        If EF.StopLegacy() = False Then LogError(EF.LastError, -4)
                        ' Sometimes the KillLegacy doesn't work. That's why we have implemented this backup solution:
                        LogMessage("Now try to remove legacy file (if exists) '" & LegacyRootXmlName & "'")
                        If EF.KillLegacyData() Then
                            If pLegacyFast Then LogMessage("Legacy tempfile removed by EF")
                        ElseIf IO.File.Exists(LegacyRootXmlName) Then
                            LogMessage("proberen '" & LegacyRootXmlName & "' te verwijderen...")
                            TryDeleteFile(LegacyRootXmlName, 5)
                        End If
                        If IO.File.Exists(LegacyRootXmlName) Then LogError("Niet gelukt")
                    End If
                End If
            ElseIf pSaveAsXml Then
                TryDeleteFile(LegacyRootXmlName, 5)
            End If
        Catch ex As Exception
            LogError(ex.Message, "StopLgcy")
        End Try
    End Sub
    ''' <summary>
    ''' Puts the folder's date back after its files were processed. The sentinel date means the date
    ''' was never read, which is expected only for m_Root. Otherwise, when the date string now
    ''' differs from the one read before processing, EF.WriteFolderDateTime is tried, then
    ''' SetFolderDate. If both fail, the folder is queued in pDirDateTime for SetDirDateTime.
    ''' </summary>
    Private Sub DateTimeCode(fDateTime As Date, FolderDateString As String, FolderPath As String)
        Try
            Dim DTStringBestegen As String
            If fDateTime Like Nothing Or fDateTime = #1/1/0100 12:00:01 AM# Then
                If m_Root <> "" And StrComp(FolderPath, m_Root, vbTextCompare) = 0 Then
                    LogMessage("DateTime1 not adjusted for this folder")
                Else
                    LogError("DateTime1 incorrect; not adjusted for this folder")
                End If
            Else
                DTStringBestegen = GetFolderDateGeneral(FolderPath)
                LogValue("DTString2", DTStringBestegen)
                ' Both strings must be non-empty. Equal strings, compared without case, mean the
                ' date did not change and nothing is written.
                If FolderDateString Like "" = False And DTStringBestegen Like "" = False Then
                    If StrComp(FolderDateString, DTStringBestegen, vbTextCompare) <> 0 Then
                        If EF.WriteFolderDateTime(FolderPath, fDateTime) Then
                            LogMessage("DateTime set to " & FolderDateString)
                        ElseIf SetFolderDate(FolderPath, fDateTime) Then
                            LogMessage("Folderdate of folder '" & FolderPath & "' set to '" & fDateTime & "'")
                        Else
                            If EF.LastError <> "" Then LogError(EF.LastError, -3)
                            pDirDateTime.Add(New DirInfo(FolderPath, fDateTime))
                        End If
                    End If
                Else
                    LogError("At least one of the dirdates (x0338 or DTString2) is empty!")
                End If
            End If
        Catch ex As Exception
            LogError(ex.Message, "DateTimeCode")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the folder's direct subfolder names, joined by '|', through EF.WriteSubdirs. Only
    ''' SubdirList entries that start with ThisFolderName, compared without case, are used. Of
    ''' those, only a non-empty remainder with no backslash is kept, so an entry two levels down is
    ''' left out; remainders B and C give 'B|C'.
    ''' </summary>
    Private Function MakeSubdirXml(ThisFolderName As String, SubdirList As List(Of String)) As Boolean
        ' SendIt is Static and is never reset. After one call sees pSaveAsXml False, every later call
        ' in the process returns False at once.
        Static SendIt As Boolean
        If SendIt Then Return False
        Try
            LogMethod("MakeSubdirXml", True)
            If pSaveAsXml = False Then
                SendIt = True
                LogMessage("(pSaveAsXml=False)")
                Return False
            End If
            Dim FolderName As String = ThisFolderName
            Dim ThisDirs As String = ""
            For Each SubDir As String In SubdirList
                If StrComp(Left(SubDir, Len(FolderName)), FolderName, vbTextCompare) = 0 Then
                    SubDir = Mid(SubDir, Len(FolderName) + 1)
                    If SubDir <> "" Then
                        If InStr(SubDir, "\") = 0 Then
                            ThisDirs &= SubDir & "|"
                        End If
                    End If
                End If
            Next
            ' The trailing '|' left by the loop is cut off; an empty list stays empty.
            If ThisDirs Like "" = False Then If ThisDirs.EndsWith("|") Then ThisDirs = Left(ThisDirs, Len(ThisDirs) - 1)
            LogValue("Separated xml list", ThisDirs)
            If EF.WriteSubdirs(FolderName, ThisDirs) Then
                LogMessage("Subdirs saved")
                Return True
            Else
                LogError(EF.LastError, -6)
                Return False
            End If
        Catch ex As Exception
            LogError(ex.Message)
            Return False
        Finally
            LogMethod("MakeSubdirXml", False)
        End Try
    End Function
    ''' <summary>
    ''' Removes the folder's .m2fxml and .m2ftmp files through EF.DeleteFiles. When the .m2ftmp call
    ''' returns False, .m2fxml files are searched with Dir, once for normal and once for hidden
    ''' files, and deleted one by one.
    ''' </summary>
    Private Sub DeleteXmlFiles(ByRef FolderPath As String)
        Try
            If EF.DeleteFiles(FolderPath, "*.m2fxml*") Then
                If EF.LastError <> "" Then LogError("DeleteXmlFiles: " & EF.LastError, -642)
            End If

            ' Always delete from disk (if any are left)
            Dim m2fxmlFile As String
            If EF.DeleteFiles(FolderPath, "*.m2ftmp*") Then
                If EF.LastError <> "" Then LogError("DeleteXmlFiles: " & EF.LastError, -643)
            Else
                Dim m2fxmlPad As String = GoodPath(FolderPath, True, "\")
                m2fxmlFile = Dir(m2fxmlPad & "*.m2fxml*", vbNormal)
                ' Dir() without arguments continues the last search and returns an empty string
                ' when no match is left.
                Do While m2fxmlFile Like "" = False
                    IO.File.Delete(m2fxmlPad & m2fxmlFile)
                    m2fxmlFile = Dir()
                Loop
                m2fxmlFile = Dir(m2fxmlPad & "*.m2fxml*", vbHidden)
                Do While m2fxmlFile Like "" = False
                    IO.File.Delete(m2fxmlPad & m2fxmlFile)
                    m2fxmlFile = Dir()
                Loop
            End If
        Catch ex As Exception
            LogError(ex.Message, "DeleteXmlFiles")
        End Try
    End Sub
    ''' <summary>
    ''' Calls IO.File.Exists for mailtofiledir.xml.gz in the part of the folder path up to and
    ''' including its last backslash. A name without any backslash is logged as unexpected and left.
    ''' </summary>
    Private Sub RecreateDirGz(FolderName As String)
        Try
            Dim FolderPath As String = GoodPath(FolderName, False, "\")
            If Not FolderPath.Contains("\") Then
                LogError("Unexpected folder: " & FolderName, -3938)
                Return
            End If
            IO.File.Exists(FolderPath.Substring(0, FolderPath.LastIndexOf("\") + 1) & "mailtofiledir.xml.gz")
        Catch ex As Exception
            LogError(ex.Message, "RecreateDirGz")
        End Try
    End Sub
    ''' <summary>
    ''' Processes one file again and returns True when it is done or may be skipped. In fast mode, a
    ''' file already in the index by name or MailID, or one whose properties allow only the
    ''' MailToFile level, can finish early. Otherwise the method checks size, path and archive flag,
    ''' derives a subject and saves through Phase2PerItem. It then renames the file and writes its
    ''' properties, file time, flags, database record and xml entry. Abort is set only when the user
    ''' or Phase2PerItem stops; NewFullName receives the final name.
    ''' </summary>
    Public Function UpdateFile(ByRef Meta As FCMeta, FullName As String, Optional ByRef Abort As Boolean = False, Optional IsBijlage As Boolean = False, Optional ByRef NewFullName As String = "") As Boolean
        Dim M As M2F_Mail = Nothing, BestandsOnderwerp As String = "", NewFolderPath As String, DBRef As String = "", Found As Boolean, PathTooLong As Boolean, Aborted As Boolean
        Try
            LogMethod("UpdateFile", True)
            LogValue("FullName", FullName)
            Dim ProjectDir As String = "", FoundRef As String = ""
            Dim zFout As String = "", MSA As PropertiesToUpdate = Nothing
            Dim NieuwNaam As String, FileDateTime As String

            If IO.File.Exists(FullName) = False Then
                zFout = "File has disappeared! '" & FullName & "'"
                If pLegacyRunning Then AddToLog(zFout)
                LogMessage(zFout)
                Return False
            End If

            ' All properties are read once and reused for the fast checks, the subject and the
            ' database reference.
            Dim GZProps As PropertiesToUpdate = GetAllProps(FullName)
            If pLegacyFast Then
                If pSaveAsXml And m_FileList <> "" Then
                    ' Only the name after the last backslash is searched, so for C:\X\a.msg the
                    ' text 'a.msg' followed by m_Sep is looked up without case.
                    Dim CheckIfExists As String = Mid(FullName, InStrRev(FullName, "\") + 1)
                    If InStr(1, m_FileList, CheckIfExists & m_Sep, vbTextCompare) > 0 Then
                        LogMessage("Fast -> filename inindexfile")
                        Return True
                    End If
                End If
                Dim ThisMailID As String = ""
                ' DSOPropLevel returns the property level and fills ThisMailID.
                Dim mlv As DSO21Properties.PropLevel = DSOPropLevel(GZProps, ThisMailID)
                If pSaveAsXml And m_IDList <> "" Then
                    ' With an ID list present, a file without a MailID cannot be matched and
                    ' fails.
                    If ThisMailID = "" Then
                        zFout = "No mailID found in '" & FullName & "'"
                        If pLegacyRunning Then AddToLog(zFout)
                        LogError(zFout, -31515)
                        Return False
                    ElseIf InStr(1, m_IDList, ThisMailID & m_Sep, vbTextCompare) > 0 Then
                        LogMessage("Fast -> MailID inindexfile")
                        Return True
                    End If
                End If
                ' The level decides the fast path. No properties fails, and the MailToFile level
                ' is saved to xml or accepted as it is. Any other level falls through to the full
                ' update below.
                If mlv = PropLevel.NoProps Then
                    zFout = "No custom properties possible in '" & FullName & "'"
                    If pLegacyRunning Then AddToLog(zFout)
                    LogError(zFout, -31516)
                    Return False
                ElseIf mlv = PropLevel.MailToFileProps Then
                    If pSaveAsXml Then
                        EF.pMsgFile = FullName
                        EF.LoadProps(GZProps, "")
                        ' While an EF legacy pass is running, the file is added to it through
                        ' SaveXml; otherwise it is saved as xml on its own. If that fails, the
                        ' full update below still runs.
                        If EF.LegacyRunning Then
                            SaveXml(FullName, MSA, True)
                            LogMessage("UpdateFile (Added to LegacyXml)")
                            Return True
                        ElseIf EF.SaveFileAsXml(ThisMailID) Then
                            LogMessage("UpdateFile (SaveAsXml)")
                            Return True
                        Else
                            If EF.LastMessage <> "" Then LogMessage(EF.LastMessage)
                            If EF.LastError <> "" Then LogError("Update file (Xml/Fast): " & EF.LastError, -45)
                        End If
                    Else
                        LogMessage("Fast/non-Xml")
                        Return True
                    End If
                End If
            End If
            ' Empty files are reported and not processed.
            If BestandsGrootte(FullName) = 0 Then
                BestandsGrootte(FullName)
                If pLegacyRunning Then AddToLog(FullName & vbNewLine & Space(4) & "-File size = 0")
                LogMessage("Bestandsgrootte van '" & FullName & "' = 0")
                Return False
            End If

            Dim pos As Integer
            pos = InStrRev(FullName, "\")
            ' Only the folder part, up to and including the last backslash, is length-checked.
            ' CheckPathLen may set Abort.
            If pos > 0 Then
                NewFolderPath = Left(FullName, pos)
                If Not CheckPathLen(NewFolderPath, False, Abort) Then
                    If pLegacyRunning Then AddToLog(FullName & vbNewLine & Space(4) & "-Path name too long (" & NewFolderPath & ")")
                    LogMessage("UpdateFile (Te lange padnaam '" & NewFolderPath & "')")
                    Return False
                End If
            End If

            ' Ensure the original file has the 'Archive' flag set.
            If ZetBestandsAttributen(FullName, System.IO.FileAttributes.Archive) = False Then
                LogError("Archive Attribuut zetten x0524 niet gelukt")
                If pLegacyRunning Then AddToLog(FullName & "Archive Attribuut zetten x0524 niet gelukt")
                Return False
            End If

            ' FixSubjectTitle may fill ProjectDir, FoundRef and zFout besides returning the
            ' subject. The ' >]' marker and its no-break-space form are then removed, and a
            ' subject of exactly two Chr(1) characters counts as empty.
            BestandsOnderwerp = FixSubjectTitle(GZProps, ProjectDir, FoundRef, zFout)
            BestandsOnderwerp = RemoveFromNew(BestandsOnderwerp, " >]")
            BestandsOnderwerp = RemoveFromNew(BestandsOnderwerp, Chr(160) & ">]")
            If BestandsOnderwerp = "" & Chr(1) & Chr(1) Then BestandsOnderwerp = ""
            If zFout <> "" And pLegacyRunning Then AddToLog("Error for '" & FullName & "': " & zFout)

            LogValue("BestandsOnderwerp", BestandsOnderwerp)
            DBRef = GZProps.CP_DBRef
            ' A missing reference and the text 'false' in any case both mean no reference.
            If DBRef Is Nothing Then DBRef = ""
            If DBRef.ToLower = "false" Then DBRef = ""
            If pFlexCentralDB Then
                If LanReg.REG.Voorloop <> "" Then
                    If DBRef <> "" Then
                        If DBRef.Length > LanReg.REG.Voorloop.Length Then
                            ' With pFlexCentralDB set, a leading "Voorloop." prefix is removed. For
                            ' example, Voorloop "P" turns "P.123" into "123". The reference must
                            ' be longer than the prefix.
                            If DBRef.StartsWith(LanReg.REG.Voorloop & ".") Then DBRef = DBRef.Substring(LanReg.REG.Voorloop.Length + 1)
                        End If
                    End If
                End If
            End If
            ' The reference token plus DBRef is removed from the subject. For example, token 'REF'
            ' and DBRef '123' turn 'REF123 Offer' into 'Offer'. Under pFlexCentralDB, a subject
            ' equal to 'REF123' apart from case and outer spaces becomes empty.
            If DBRef <> "" Then
                If ProjectDir = "" Then ProjectDir = Get_Reference_Token()
                If pFlexCentralDB Then
                    If StrComp(BestandsOnderwerp.Trim, (ProjectDir & DBRef).Trim, vbTextCompare) = 0 Then
                        BestandsOnderwerp = ""
                    Else
                        BestandsOnderwerp = Replace(BestandsOnderwerp, ProjectDir & DBRef, "").Trim
                    End If
                Else
                    BestandsOnderwerp = Replace(BestandsOnderwerp, ProjectDir & DBRef, "").Trim
                End If
            End If

            ' Meta is emptied and refilled from the file properties: subject, title and reference,
            ' with the Voorloop prefix removed under pFlexCentralDB. ItemSending and SaveInOL are
            ' off, OneMail is on, and SaveAtt comes from GetSaveAttValue.
            MCI.EmptyFCMeta(Meta)
            Meta.FCCommon.OndwMail = GZProps.DP_Subject
            If Meta.FCCommon.OndwMail = "" & Chr(1) & Chr(1) Then Meta.FCCommon.OndwMail = ""
            Meta.FCCommon.TitelMail = GZProps.DP_Title
            If Meta.FCCommon.TitelMail = "" & Chr(1) & Chr(1) Then Meta.FCCommon.TitelMail = ""
            Meta.FCCommon.DBRef = GZProps.CP_DBRef
            If pFlexCentralDB AndAlso Meta.FCCommon.DBRef IsNot Nothing Then If Meta.FCCommon.DBRef.StartsWith(LanReg.REG.Voorloop & ".") Then Meta.FCCommon.DBRef = Meta.FCCommon.DBRef.Substring((LanReg.REG.Voorloop & ".").Length)
            Meta.ItemSending = False
            Meta.FCCommon.SaveInOL = False
            Meta.FCCommon.SaveAtt = GetSaveAttValue()
            Meta.FCInput.OneMail = True

            ' The derived subject replaces the stored subject and title when they differ apart
            ' from case. The output path is the file's own folder.
            If StrComp(Meta.FCCommon.OndwMail, BestandsOnderwerp, vbTextCompare) = 0 Then
            Else
                LogValue(".FCCommon.OndwMail", Meta.FCCommon.OndwMail)
                LogValue("BestandsOnderwerp -1 [Changed into]", BestandsOnderwerp)
                Meta.FCCommon.OndwMail = BestandsOnderwerp
            End If
            Meta.FCOutput.Path = RemoveFromWhereRev(FullName, "\", False)
            If StrComp(Meta.FCCommon.TitelMail, BestandsOnderwerp, vbTextCompare) <> 0 Then
                LogValue("Title 1 [Changed into]", BestandsOnderwerp)
                Meta.FCCommon.TitelMail = BestandsOnderwerp
            End If
            LogValue("Title", Meta.FCCommon.TitelMail)
            M = New M2F_Mail

            ' A file that cannot be opened as a mail fails. The reason goes to the legacy log only
            ' during a legacy run.
            If Not M.Make(FullName) Then
                LogValue("M.Make", "False")
                If M.ErrorMsg <> "" And pLegacyRunning Then AddToLog("Could not make '" & FullName & "'. Error: " & M.ErrorMsg)
                M = Nothing
                Return False
            End If
            LogValue("M.Make", "True")
            If M.MySubject(False) Is Nothing Then
            Else
                ' When the mail's own subject starts with the derived subject, or with it minus
                ' its last character, the mail's subject is used instead. For example, derived
                ' 'Quarterly repor' and mail subject 'Quarterly report 2' give 'Quarterly report
                ' 2' after the ' >]' markers are removed. In this differing case the result
                ' becomes M.FileTitle.
                If StrComp(BestandsOnderwerp, M.MySubject(False), vbTextCompare) <> 0 Then
                    If M.MySubject(False).ToLower.StartsWith(BestandsOnderwerp.ToLower) Or (BestandsOnderwerp.Length > 1 AndAlso M.MySubject(False).ToLower.StartsWith(BestandsOnderwerp.Substring(0, BestandsOnderwerp.Length - 1).ToLower)) Then
                        BestandsOnderwerp = RemoveFromNew(M.MySubject(False), " >]")
                        BestandsOnderwerp = RemoveFromNew(BestandsOnderwerp, Chr(160) & ">]")
                        If StrComp(Meta.FCCommon.OndwMail, BestandsOnderwerp, vbTextCompare) <> 0 Then
                            Meta.FCCommon.OndwMail = BestandsOnderwerp
                            LogValue("BestandsOnderwerp 0 [Changed into]", BestandsOnderwerp)
                        End If
                    End If
                    M.FileTitle = BestandsOnderwerp
                End If
            End If

            ' An empty file title falls back to the stored title, for both the mail and Meta.
            If M.FileTitle = "" Then
                M.FileTitle = GZProps.DP_Title
                Meta.FCCommon.TitelMail = GZProps.DP_Title
            End If

            LogValue("IsBijlage", IsBijlage.ToString)
            ' Attachments are marked as msg files and get no file reference. Other files get the
            ' reference token plus DBRef.
            If IsBijlage Then M.IsMsgFile = True
            If IsBijlage = False Then
                If LCase(DBRef) Like "false" Then DBRef = ""
                If DBRef <> "" Then
                    If ProjectDir = "" Then ProjectDir = Get_Reference_Token()
                    M.FileRef = ProjectDir & DBRef
                End If
            End If
            M.InternalID = GZProps.CP_InternalID

            Dim Saved As Boolean = True
            ' Phase2PerItem does the save. Its Aborted makes the caller stop, and Saved False is a
            ' hard failure for this file.
            Phase2PerItem(Meta, False, M, True, FullName, False, DBRef, Aborted, False, Saved)
            If Aborted Then
                LogMessage("x0495")
                Abort = True
                Return False
            End If
            If Not Saved Then
                If pLegacyRunning Then AddToLog("Serious error in: " & FullName)
                LogMessage("Serious error in: " & FullName)
                Return False
            End If
            ' The new name is built from the mail's path and file name after readMailData, then
            ' cleaned.
            readMailData(M, False)
            ProjectDir = M.ProjectDir : NieuwNaam = "" : FileDateTime = ""
            NieuwNaam = M.FilePath & GetFileName(M, "")
            NieuwNaam = CleanFileName(NieuwNaam)
            LogMessage("Old filename : " & FullName)
            LogMessage("New filename : " & NieuwNaam)
            ' If the old name without extension starts with the new one, the old name is kept. For
            ' example, old 'Offer (2).msg' and new 'Offer.msg' give base names ending in 'Offer
            ' (2)' and 'Offer', so the file keeps its name and is not renamed.
            If StrComp(FullName, NieuwNaam, CompareMethod.Text) <> 0 Then
                Dim FName As String = FullName.Substring(0, FullName.LastIndexOf("."))
                Dim NName As String = NieuwNaam.Substring(0, NieuwNaam.LastIndexOf("."))
                If FName.StartsWith(NName) Then
                    NieuwNaam = FullName
                End If
            End If

            ' MSA and the date string are both taken from the mail before KillM2F_Mail releases
            ' it.
            MSA = PropertiesToUpdateFrom(M)

            MSA.GP_FullName = NieuwNaam
            If Not IsBijlage Then If Not DBRef Like "" Then MSA.CP_DBRef = DBRef
            FileDateTime = M.MyDateTime.ToString
            KillM2F_Mail(M)
            ' RenameSavedFile returns the name the file ends up with, or an empty string when the
            ' rename did not happen.
            If StrComp(FullName, NieuwNaam, CompareMethod.Text) <> 0 Then NieuwNaam = RenameSavedFile(FullName, NieuwNaam, MSA.CP_MailID)

            LogValue("NieuwNaam", NieuwNaam)
            ' An empty name skips the path check and the property update, and only
            ' EF.FileSetDateTime decides the result.
            If NieuwNaam <> "" Then
                NewFolderPath = Left(NieuwNaam, InStrRev(NieuwNaam, "\"))
                ' A new folder path that is too long does not fail the file. Depending on
                ' ContinueLegacy it is logged, or the user chooses whether to abort. PathTooLong
                ' then skips all later updates.
                If CheckPathLen(NewFolderPath, False, False) = False Then
                    If LanReg.REG.ContinueLegacy Then
                        If pLegacyRunning Then AddToLog(LanReg.LAN.ResString(87, ILang.ResStringType.RSMsgBoxes, Nothing) & ": " & NieuwNaam)
                        Abort = False
                    Else
                        Abort = MsgBox(LanReg.LAN.ResString(37, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MailToFile") = vbNo
                        If Abort = False AndAlso pLegacyRunning Then AddToLog(LanReg.LAN.ResString(87, ILang.ResStringType.RSMsgBoxes, Nothing) & ": " & NieuwNaam)
                    End If
                    PathTooLong = True
                    Found = False
                Else
                    If IO.File.Exists(NieuwNaam) = False Then
                        LogError("Bestand <NieuwNaam> niet gevonden!")
                        Return False
                    End If

                    LogMessage("Voor UpdateProperties en MySetFileTime")
                    Dim BerichtMeld As String = ""
                    ' The read-only flag is lifted for UpdateProperties and put back to its
                    ' earlier state right after.
                    Dim fio As New System.IO.FileInfo(NieuwNaam)
                    Dim ThisReadOnly As Boolean = fio.IsReadOnly
                    fio.IsReadOnly = False
                    ' The new name goes into GP_M2FName for .m2f files and into GP_FullName for
                    ' .msg files.
                    If NieuwNaam.ToLower.EndsWith(".m2f") Then
                        MSA.GP_M2FName = NieuwNaam
                    ElseIf NieuwNaam.ToLower.EndsWith(".msg") Then
                        MSA.GP_FullName = NieuwNaam
                    End If
                    UpdateProperties(MSA, BerichtMeld, NieuwNaam)
                    fio.IsReadOnly = ThisReadOnly
                    If BerichtMeld = "" Then
                    Else
                    End If
                    Found = True
                    ' Found stays True only when the file time could also be set.
                    If EF.FileSetDateTime(NieuwNaam, FileDateTime) = False Then LogError("EF.FileSetDateTime is False!") : Found = False
                End If
            Else
                Found = EF.FileSetDateTime(NieuwNaam, FileDateTime)
            End If
            If PathTooLong = False Then
                If Found AndAlso NieuwNaam <> "" Then
                    ' Just to be extra sure, let's find out whether attributes were not set yet
                    If ZetBestandsAttributen(NieuwNaam, IO.FileAttributes.ReadOnly Or IO.FileAttributes.Archive) = False Then
                        LogMessage("Attributes Not set for file: " & NieuwNaam)
                    End If
                    Dim wisPrompt As Boolean = False
                    ' RenameFileToMsg may set wisPrompt, which aborts the walk.
                    RenameFileToMsg(NieuwNaam, wisPrompt)
                    If wisPrompt Then LogMessage("x0495 from User error message") : Abort = True : Return False
                    NewFullName = NieuwNaam
                    ' The database record is updated when the database option is on.
                    If LanReg.REG.UseDB Then
                        ' Update database
                        DatabaseController.UpdateRefRecord(DBRef, NieuwNaam, FileDateTime, ProjectDir)
                        ' Only the first update after RunLegacy armed LogDBError checks the
                        ' database status, and that check disarms the flag whatever its outcome.
                        If LogDBError Then
                            If LanReg.REG.UseDB AndAlso DatabaseController.IsErrorStatus() AndAlso pLegacyRunning Then
                                AddToLog("Database error detected: " & NewFullName)
                            End If
                            LogDBError = False
                        End If
                    End If
                    ' The xml entry is written last, and only for a file whose update fully
                    ' succeeded.
                    SaveXml(NieuwNaam, MSA, False)
                End If
            End If
            Return Found
        Catch ex As Exception
            LogError(ex.Message)
            Return False
        Finally
            ' The mail is released on every exit path, including the early returns.
            If M IsNot Nothing Then KillM2F_Mail(M)

            LogMethod("UpdateFile", False)
        End Try
    End Function
    ''' <summary>
    ''' Starts the walk at Root after checking that it exists. A missing root is shown to the user
    ''' and logged; an empty one is ignored.
    ''' </summary>
    Private Sub AllItemsRoot(ByVal Root As String, ByVal Recurse As Boolean)
        Try
            LogMethod("AllItemsRoot", True)
            LogValue("Root", Root)
            If Root = "" Then Return
            If IO.Directory.Exists(Root) = False Then
                MsgBox(LanReg.LAN.ResString(17, ILang.ResStringType.RSCaptions, Root))
                LogError("User message: " & LanReg.LAN.ResString(17, ILang.ResStringType.RSCaptions, Root), -436)
                Return
            End If
            cFilteredFiles = 0 : cFolders = 0
            AllItemsRecurse(Root, Recurse)
            LogValue("Total msg files processed", cFilteredFiles.ToString)
            LogValue("Total SubFolders processed", cFolders.ToString)
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("AllItemsRoot", False)
        End Try
    End Sub
    ''' <summary>
    ''' Handles Root, then its subfolders depth first. Recurse is shared ByRef across the whole
    ''' recursion, so when one LegacyPerFolder returns False, Recurse becomes False and every level
    ''' stops after its current child.
    ''' </summary>
    Private Sub AllItemsRecurse(ByVal Root As String, ByRef Recurse As Boolean)
        Dim SubdirList As New List(Of String)
        Try
            LogMethod("AllItemsRecurse", True)
            LogValue("Root", Root)
            Dim InExcludeDir As Boolean
            Dim IsLegacyRoot As Boolean
            StScr.UpdateStatus(LanReg.LAN.ResString(232, ILang.ResStringType.RSCaptions, Nothing) & vbNewLine & Root)
            InExcludeDir = False

            ' When a From or Till bound is set, the folder the run started on is not processed
            ' itself, but it is still descended into.
            IsLegacyRoot = StrComp(GoodPath(Root, True, "\"), m_Root, vbTextCompare) = 0
            ' Subfolders are listed only when recursing. Excluded ones are matched both as listed
            ' and in their GoodPath form, and the list is sorted so that folders are visited in
            ' name order.
            If Recurse Then
                If IO.Directory.Exists(Root) Then
                    If ExcludeDirs.Count > 0 Then
                        For Each sTempDir As String In Split(EF.GetDirectoryList(Root), "|")
                            If Not (ExcludeDirs.Contains(sTempDir) Or ExcludeDirs.Contains(GoodPath(sTempDir, True, "\"))) Then
                                If sTempDir <> "" Then SubdirList.Add(GoodPath(sTempDir, True, "\"))
                            End If
                        Next
                    Else
                        For Each sTempDir As String In Split(EF.GetDirectoryList(Root), "|")
                            If sTempDir <> "" Then SubdirList.Add(GoodPath(sTempDir, True, "\"))
                        Next
                    End If
                    SubdirList.Sort()
                End If
            End If

            ' InExcludeDir True means this folder is not processed. With only From set, folders
            ' from the From path on in path order are processed; with only Till, folders up to
            ' Till; with both, the folders between them.
            If m_From <> "" And m_Till = "" Then
                If IsLegacyRoot Then
                    InExcludeDir = True
                Else
                    ' Folder(s) below m_From are processed only
                    If LargerThan(Root, True) Then InExcludeDir = False Else InExcludeDir = True
                End If
            ElseIf m_Till <> "" And m_From = "" Then
                ' Folder(s) above m_Till are processed only
                If IsLegacyRoot Then
                    InExcludeDir = True
                Else
                    If SmallerThan(Root, True) Then InExcludeDir = False Else InExcludeDir = True
                End If
            ElseIf m_From <> "" And m_Till <> "" Then
                ' Only folder(s) in between will be processed
                If IsLegacyRoot Then
                    InExcludeDir = True
                Else
                    If LargerThan(Root, True) And SmallerThan(Root, True) Then InExcludeDir = False Else InExcludeDir = True
                End If
            Else
                ' No limiting folder chosen
                InExcludeDir = False
            End If

            ' An excluded folder counts as success, and a processed folder that returns False
            ' stops the walk.
            If InExcludeDir = True OrElse LegacyPerFolder(Root, SubdirList) Then
            Else
                Recurse = False
                Return
            End If

            ' Children are visited only below a processed folder or the legacy root, so a folder
            ' outside the range is not descended into.
            If Recurse And (InExcludeDir = False Or IsLegacyRoot) Then
                For Each sd As String In SubdirList
                    AllItemsRecurse(sd, Recurse)
                    If Recurse = False Then Exit For
                Next
            End If
        Catch ex As Exception
            ' An error in one folder is written to both logs and does not stop the walk, since
            ' Recurse is left unchanged.
            LogError("Folder: " & Root & ", Error: " & Err.Description, Err.Number)
            AddToLog("Folder '" & Root & " could not be opened. Path too long? Error message: " & Err.Description)
        Finally
            LogMethod("AllItemsRecurse", False)
        End Try
    End Sub
    ''' <summary>
    ''' Tests whether Subdir lies at or before m_Root &amp; m_Till, compared without case. A shorter
    ''' Subdir that is a leading part of the bound counts as smaller, so ancestors of Till qualify.
    ''' Otherwise both strings are cut to the shorter length and compared. For Till 'c:\m\b',
    ''' 'c:\m\a\x' is cut to 'c:\m\a' and is smaller, while 'c:\m\b\y' cut to 'c:\m\b' is equal and
    ''' counts only with OrEqual.
    ''' </summary>
    Private Function SmallerThan(ByVal Subdir As String, Optional ByVal OrEqual As Boolean = False) As Boolean
        Try
            Dim DirToTest As String = GoodPath(Subdir, True, "\").ToLower
            Dim RootToTest As String = (m_Root & m_Till).ToLower
            ' Compare 2 strings (as far as possible)
            If Len(DirToTest) <> Len(RootToTest) Then
                ' If Subdir is shorter and equal until its length, it is smaller
                If Len(DirToTest) < Len(RootToTest) And DirToTest Like Left(RootToTest, Len(DirToTest)) Then
                    SmallerThan = True
                    Exit Function
                End If
                Dim MinLen As Integer = min(Len(DirToTest), Len(RootToTest))
                DirToTest = Left(DirToTest, MinLen)
                RootToTest = Left(RootToTest, MinLen)
            End If
            ' compare the two directories
            If OrEqual Then
                SmallerThan = StrComp(DirToTest, RootToTest, vbTextCompare) <= 0
                Exit Function
            End If
            SmallerThan = StrComp(DirToTest, RootToTest, vbTextCompare) = 0
        Catch ex As Exception
            LogError(ex.Message, "SmallerThan")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Mirror of SmallerThan, tested against m_Root &amp; m_From. A shorter Subdir that is a
    ''' leading part of the bound is not larger, so ancestors of From are left out; otherwise the
    ''' prefixes of the shorter length are compared. For From 'c:\m\b', 'c:\m\c\x' is cut to
    ''' 'c:\m\c' and is larger, and 'c:\m\b\y' is equal and counts only with OrEqual.
    ''' </summary>
    Private Function LargerThan(ByVal Subdir As String, Optional ByVal OrEqual As Boolean = False) As Boolean
        Try
            Dim DirToTest As String = GoodPath(Subdir, False, "\").ToLower
            Dim RootToTest As String = (m_Root & m_From).ToLower
            ' Compare 2 strings (as far as possible)
            If Len(DirToTest) <> Len(RootToTest) Then
                ' If Subdir is shorter and equal until its length, it is not larger
                If Len(DirToTest) < Len(RootToTest) And DirToTest Like Left(RootToTest, Len(DirToTest)) Then
                    LargerThan = False
                    Exit Function
                End If
                Dim MinLen As Integer = min(Len(DirToTest), Len(RootToTest))
                DirToTest = Left(DirToTest, MinLen)
                RootToTest = Left(RootToTest, MinLen)
            End If
            ' compare the two directories
            If OrEqual Then
                LargerThan = StrComp(DirToTest, RootToTest, vbTextCompare) >= 0
                Exit Function
            End If
            LargerThan = StrComp(DirToTest, RootToTest, vbTextCompare) > 0
        Catch ex As Exception
            LogError(ex.Message, "LargerThan")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Moves SavedFile to NewFile and returns the name used, or an empty string. When nothing
    ''' exists under NewFile, the file is moved there. When a file already exists, its MailID
    ''' property is compared case-sensitively with SavedMailID: equal IDs mean the same mail, so the
    ''' existing copy is deleted and SavedFile renamed over it. An empty SavedMailID keeps SavedFile
    ''' where it is.
    ''' </summary>
    Private Function RenameSavedFile(ByRef SavedFile As String, ByRef NewFile As String, ByRef SavedMailID As String) As String
        Try
            LogMethod("RenameSavedFile", True)
            Dim M2FFullName As String, NewMailID As String, FoundM2FFullName As Boolean, FoundName As String = ""
            M2FFullName = NewFile
            FoundM2FFullName = EFLibrary.FileFound(M2FFullName, FoundName)
            If FoundM2FFullName = False Then
                ' Then you can rename it to the new filename
                RenameVariableToM2F(NewFile)
                If MoveCopyFile2(SavedFile, NewFile) Then
                    LogValue("RenameSavedFile", NewFile)
                    Return NewFile
                End If
                Return ""
            End If
            If SavedMailID Like "" = False Then
                NewMailID = GetCustomPropertyFromFile(NewFile, "MailID")
                ' StrComp returns non-zero for different IDs, which the If treats as True, so the
                ' method falls through to the empty result.
                If StrComp(NewMailID, SavedMailID, vbBinaryCompare) Then
                Else
                    ' The original one is already saved
                    ' Delete the old one and then rename the other one
                    Dim fiNew As New System.IO.FileInfo(NewFile)
                    ' Read-only is cleared first because File.Delete fails on a read-only file.
                    fiNew.IsReadOnly = False
                    fiNew.Refresh()
                    If System.IO.File.Exists(NewFile) Then System.IO.File.Delete(NewFile)
                    RenameVariableToM2F(NewFile)
                    RenameAFile(SavedFile, NewFile)
                    LogValue("RenameSavedFile", NewFile)
                    Return NewFile
                End If
            Else
                Return SavedFile
            End If
            Return ""
        Catch ex As Exception
            LogError(ex.Message)
            Return ""
        Finally
            LogMethod("RenameSavedFile", False)
        End Try
    End Function
    ''' <summary>
    ''' Appends a timestamped line to the legacy log and returns the log file name. The file is
    ''' created on the first non-empty message in the log folder, named from the current day, month
    ''' and zero-padded hour, minute and second, and appended to if it already exists. An empty
    ''' message opens nothing and only returns the current name, which stays empty until the first
    ''' write. After any failure the file is closed and logging stays off for the run.
    ''' </summary>
    Public Function AddToLog(Optional ByRef Melding As String = "") As String
        Try
            If m_Overslaan Then Return ""
            If m_ErrorLogFile Is Nothing And Melding <> "" Then
                If m_LogFileName = "" Then m_LogFileName =
                    MailToFilePad.GetLogDir() & "MailToFile_Legacy " & DateAndTime.Day(Now) & "-" & Month(Now) & " " &
                    Hour(Now).ToString(New String("0"c, 2)) & "-" & Minute(Now).ToString(New String("0"c, 2)) & "-" & Second(Now).ToString(New String("0"c, 2)) & ".log"
                m_ErrorLogFile = My.Computer.FileSystem.OpenTextFileWriter(m_LogFileName, True)
            End If
            If Melding <> "" Then m_ErrorLogFile.WriteLine(Now.ToString & " " & Melding)
            Return m_LogFileName
        Catch ex As Exception
            If Not (m_ErrorLogFile Is Nothing) Then
                Try
                    m_ErrorLogFile.Close()
                Catch
                End Try
                m_ErrorLogFile = Nothing
            End If
            m_Overslaan = True
            LogError(ex.Message, "AddToLog")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Moves a file through a chain of fallbacks under On Error Resume Next: Rename, then
    ''' RenameAFile, then MoveIO. For a read-only source it then clears the flag with either of two
    ''' helpers, renames, and sets read-only on the target. If that rename fails, read-only is put
    ''' back on the source.
    ''' </summary>
    Private Function MoveCopyFile(ByRef FromFile As String, ByRef ToFile As String) As Boolean
        On Error Resume Next
        ' An existing target is removed first, and an error here is ignored because of On Error
        ' Resume Next.
        If IO.File.Exists(ToFile) Then IO.File.Delete(ToFile)
        Rename(FromFile, ToFile)
        If Err.Number = 0 Then
            MoveCopyFile = True
        Else
            Err.Clear()
            RenameAFile(FromFile, ToFile)
            If Err.Number = 0 Then
                MoveCopyFile = True
            Else
                If MoveIO(FromFile, ToFile) Then Return True
                Dim isRO As Boolean = isReadOnly(FromFile)
                If isRO Then
                    ' The read-only flag must be removed first
                    Dim IsDeleted As Boolean = ClearReadOnlyNew(FromFile)
                    If IsDeleted = False Then IsDeleted = ClearReadOnlyFSO(FromFile)
                    If IsDeleted Then
                        RenameAFile(FromFile, ToFile)
                        If Err.Number = 0 Then
                            SetReadOnlyNew(ToFile, True)
                            MoveCopyFile = True
                            Exit Function
                        End If
                        SetReadOnlyNew(FromFile, True)
                    Else
                        LogError("ReadOnly not removed using 2 functions")
                    End If
                End If
                MoveCopyFile = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Clears read-only on the source and on an existing target, deletes the target and moves the
    ''' source there, so the moved file keeps read-only cleared. Any exception is logged and gives
    ''' False.
    ''' </summary>
    Private Function MoveCopyFile2(ByRef FromFile As String, ByRef ToFile As String) As Boolean
        Dim ToFio As System.IO.FileInfo = Nothing, FromFio As System.IO.FileInfo
        Try
            FromFio = My.Computer.FileSystem.GetFileInfo(FromFile)
            ToFio = My.Computer.FileSystem.GetFileInfo(ToFile)
            FromFio.IsReadOnly = False
            If ToFio.Exists() Then ToFio.IsReadOnly = False : ToFio.Delete()
            FromFio.MoveTo(ToFio.FullName)
            Return True
        Catch ex As Exception
            LogError(ex.Message, "MoveCopyFile2")
            Return False
        Finally
            ToFio = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Moves a file by copying and then deleting it. Subtracting 1 from Attributes clears the
    ''' ReadOnly bit, which has the value 1, and runs only when that bit is set; adding 1 on the
    ''' copy restores it. An empty or missing source gives False, and an existing target is deleted
    ''' before the copy.
    ''' </summary>
    Friend Function MoveIO(ByVal FromFile As String, ByVal ToFile As String) As Boolean
        Dim FromFio As System.IO.FileInfo = Nothing, ToFio As System.IO.FileInfo = Nothing
        Try
            If FromFile = "" Then Return False
            FromFio = New System.IO.FileInfo(FromFile)
            If FromFio.Exists = False Then Return False
            Dim RemoveReadOnly As Boolean = FromFio.IsReadOnly
            If RemoveReadOnly Then FromFio.Attributes -= 1
            If ToFile <> "" Then
                ToFio = New System.IO.FileInfo(ToFile)
                If ToFio.Exists Then ToFio.Delete()
                ToFio = Nothing
            End If
            FromFio.CopyTo(ToFile, True)
            FromFio.Delete()
            If RemoveReadOnly Then
                ToFio = New System.IO.FileInfo(ToFile)
                ToFio.Attributes += 1
                ToFio.Refresh()
            End If
            Return True
        Catch ex As Exception
            LogError(ex.Message, "MoveIO")
            Return False
        Finally
            If FromFio IsNot Nothing Then FromFio = Nothing
            If ToFio IsNot Nothing Then ToFio = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Tells whether the folder's index file named by MailToFileXmlMailFullname exists. An error is
    ''' logged and gives False.
    ''' </summary>
    Public Function GZFound(ByVal FolderPath As String) As Boolean
        On Error GoTo GZFinite
        Return IO.File.Exists(MailToFileXmlMailFullname(FolderPath))
GZFinite: LogError("GZFound: " & Err.Description, Err.Number) : Return False
    End Function
    ''' <summary>
    ''' The same check for the index file named by MailToFileXmlDirFullname.
    ''' </summary>
    Public Function GZDirFound(ByVal FolderPath As String) As Boolean
        On Error GoTo GZFinite
        Return IO.File.Exists(MailToFileXmlDirFullname(FolderPath))
GZFinite: LogError("GZDirFound: " & Err.Description, Err.Number) : Return False
    End Function
    ''' <summary>
    ''' Returns a new Collection with the items of InColl in sorted order. Items are read one-based
    ''' from the Collection and sorted as strings; an empty input or an error returns InColl itself.
    ''' </summary>
    Private Function SortCollection(InColl As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        Dim lSortList As New List(Of String), lTwanasi As Microsoft.VisualBasic.Collection
        Try
            If InColl.Count = 0 Then Return InColl
            For f As Integer = 1 To InColl.Count
                lSortList.Add(InColl(f))
            Next
            lSortList.Sort()
            lTwanasi = New Microsoft.VisualBasic.Collection
            For f As Integer = 0 To lSortList.Count - 1
                lTwanasi.Add(lSortList(f))
            Next
            Return lTwanasi
        Catch ex As Exception
            LogError("BubbleSortCollection: " & Err.Description, Err.Number)
            Return InColl
        End Try
    End Function
    ''' <summary>
    ''' Retries the dates queued in pDirDateTime, first with EF.WriteFolderDateTime and then with
    ''' SetFolderDate. The loop runs from the end, so RemoveAt drops a finished entry without
    ''' shifting the entries still to visit. Entries that fail stay in the list for a later call,
    ''' and sNumber only marks the error text.
    ''' </summary>
    Friend Sub SetDirDateTime(sNumber As String)
        Dim Subs As String, SubsDT As Date
        Try
            For i As Integer = pDirDateTime.Count - 1 To 0 Step -1
                Subs = pDirDateTime(i).DirName : SubsDT = pDirDateTime(i).DirDateTime
                If EF.WriteFolderDateTime(Subs, SubsDT) Then
                    LogMessage("Folderdate of folder '" & Subs & "' set to " & SubsDT.ToString("yyyyMMddTHHmmss"))
                ElseIf SetFolderDate(Subs, SubsDT) Then
                    LogMessage("Folderdate of folder '" & Subs & "' set to " & SubsDT.ToString("yyyyMMddTHHmmss"))
                Else
                    If EF.LastError <> "" Then LogError(EF.LastError, -3)
                    LogError("[" & sNumber & "] Folder DateTime not set to original value (" & SubsDT.ToString("yyyyMMddTHHmmss") & "): '" & Subs & "'. Try closing Windows Explorer and any msg file or attachment before starting Legacy.", -989)
                    Continue For
                End If
                pDirDateTime.RemoveAt(i)
            Next
        Catch ex As Exception
            LogError(ex.Message, "SetDirDateTime")
        End Try
    End Sub
End Module
