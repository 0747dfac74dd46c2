''' <summary>
''' Saves mail items to the file system and keeps the related registry values, database records and
''' subjects in step. Phase2 is the entry point: it may show the status screen and save the parent
''' mail first. It then walks a selection from last to first, or takes one mail, and passes each
''' item to Phase2PerItem. Phase2PerItem finds a reference string, rewrites the subject, title and
''' file reference, updates the database and calls SaveProcedures.M2FSave. Module-level
''' m_AbortSaving links the calls: Phase2 clears it, Phase2PerItem sets it when the user declines to
''' continue, and every later item then returns at once. Phase4 saves an item whose data was stored
''' earlier, and the remaining functions are helpers for senders, file names and inline attachments.
''' </summary>
Module FCBewaar
    ''' <summary>
    ''' Set to True only in Phase2PerItem, after the user answers No to the continue question.
    ''' Phase2 and ResetAbortSaving clear it. While it is True, each call to Phase2PerItem returns
    ''' False before doing any work, and Phase2 returns its negation.
    ''' </summary>
    Private m_AbortSaving As Boolean

    ''' <summary>
    ''' Cache for UserName. An empty value means not filled yet, so the lookup and clean-up run only
    ''' on the first successful call.
    ''' </summary>
    Private m_GetUser As String = ""

    ''' <summary>
    ''' Lets callers that use Phase2PerItem directly, without going through Phase2, clear an abort
    ''' left from an earlier run. Otherwise every item would be refused at once.
    ''' </summary>
    Public Sub ResetAbortSaving()
        m_AbortSaving = False
    End Sub

    ''' <summary>
    ''' Records which correspondent address belongs to which subdirectory. The address is the sender
    ''' for incoming mail or the first recipient for outgoing mail. If the output path lies under
    ''' RootCorr or RootKlPr, the first folder below that root goes to UpdateDomain, and the result
    ''' is written back to the Dir2Connection or Dir1Connection user setting. Last, the addressee
    ''' list is passed to AddPrevious together with the path. Errors are logged and never rethrown.
    ''' </summary>
    Public Sub BewaarKoppeling(ByRef Meta As mcInterface.FCMeta, ByRef EMail As M2F_Mail)
        ' Trace string: each branch taken adds a letter, and the Finally block logs it. For
        ' example, a path under RootCorr with a subfolder but not under RootKlPr gives "ailm",
        ' logged as "SaveConnection (ailm)".
        Dim x As String = "a"
        Try
            LogMethod("SaveConnection", True)

            With Meta.FCCommon
                ' When no mail is given the method returns here, and the Finally block still logs
                ' the trace "ab".
                If EMail Is Nothing Then
                    x &= "b"
                    LogValue("EMail", "Nothing")
                    Exit Sub
                End If

                Dim TempStr As String

                Dim MailAdres As String = ""
                Dim SubDir As String = ""

                ' Internal and Unknown mails leave MailAdres empty. The message below is only
                ' logged and processing goes on, so UpdateDomain and the log receive an empty
                ' address.
                If EMail.MailStatus = M2F_Mail.M2F_MailStatus.Incoming Then
                    MailAdres = EMail.MySenderAddress(False, False)
                ElseIf EMail.MailStatus = M2F_Mail.M2F_MailStatus.Outgoing Then
                    MailAdres = EMail.MyRecipients(False)(0)
                End If

                If MailAdres = "" Then
                    x &= "c"
                    LogMessage("Domain not updated. No address found. MailStatus=" & EMail.MailStatus.ToString, CLogger.LogCommandType.StandardLog_Command)
                End If

                LogMessage("Searching for " & MailAdres, CLogger.LogCommandType.StandardLog_Command)

                ' Case-insensitive prefix test on the first Len(RootCorr) characters. For example,
                ' root "C:\Corr" matches the path "c:\corr\1234\In".
                If StrComp(Left(Meta.FCOutput.Path, Len(.RootCorr)), .RootCorr, vbTextCompare) = 0 Then
                    x &= "i"
                    ' For "C:\Corr\1234\In" with root "C:\Corr", GetSubDir returns "1234".
                    SubDir = GetSubDir(Meta.FCOutput.Path, .RootCorr)
                    LogValue("Subdir", SubDir)

                    If SubDir <> "" Then
                        x &= "l"
                        'Dit is een dir. SubDir bevat zonder Root nu als 1e onderdeel de corrospondentie id
                        Dim CurrentDir2Project As String = GetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "Dir2Connection", "-1", Nothing)
                        ' The "-1" default marks a missing registry value. It is turned into an
                        ' empty string so that UpdateDomain starts from an empty mapping.
                        If CurrentDir2Project = "-1" Then CurrentDir2Project = ""
                        CurrentDir2Project = UpdateDomain(CurrentDir2Project, MailAdres, SubDir)
                        SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "Dir2Connection", CurrentDir2Project, Microsoft.Win32.RegistryValueKind.String)
                    End If

                End If

                ' This test is independent of the RootCorr block. A path that lies under both
                ' roots updates both registry values, and SubDir is overwritten by the second
                ' root's result.
                If StrComp(Left(Meta.FCOutput.Path, Len(.RootKlPr)), .RootKlPr, vbTextCompare) = 0 Then
                    x &= "k"
                    SubDir = GetSubDir(Meta.FCOutput.Path, .RootKlPr)
                    LogValue("Subdir", SubDir)

                    If SubDir <> "" Then
                        x &= "l"
                        Dim CurrentDir1Project As String = GetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "Dir1Connection", "-1", Nothing)
                        If CurrentDir1Project = "-1" Then CurrentDir1Project = ""
                        CurrentDir1Project = UpdateDomain(CurrentDir1Project, MailAdres, SubDir)
                        SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "Dir1Connection", CurrentDir1Project, Microsoft.Win32.RegistryValueKind.String)
                    End If
                End If

                x &= "m"
                TempStr = Geadresseerden(Nothing, EMail, EMailWeergave.Adres, True)

                If TempStr <> "" Then
                    If TempStr.EndsWith(";") Then TempStr = TempStr.Substring(0, TempStr.Length - 1)
                End If

                AddPrevious(TempStr, Meta.FCOutput.Path)
            End With
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("SaveConnection (" & x & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the four known statuses to English labels. Any other value gives "&lt;kan niet&gt;".
    ''' </summary>
    Private Function Status2String(ByRef EMail As M2F_Mail) As String
        If EMail.MailStatus = M2F_Mail.M2F_MailStatus.Outgoing Then
            Status2String = "Outgoing"
        ElseIf EMail.MailStatus = M2F_Mail.M2F_MailStatus.Incoming Then
            Status2String = "Incoming"
        ElseIf EMail.MailStatus = M2F_Mail.M2F_MailStatus.Internal Then
            Status2String = "Internal"
        ElseIf EMail.MailStatus = M2F_Mail.M2F_MailStatus.Unknown Then
            Status2String = "Unknown"
        Else
            Status2String = "<kan niet>"
        End If
    End Function

    ''' <summary>
    ''' This routine sets form values to a mailitem.
    ''' The values are taken form the form. 
    ''' </summary>
    ''' <param name="Selectie">An outlook collection of selected items, or a mailitem that has been located in a mailitem form.</param>
    ''' <remarks>This routine uses the M2FForm Meta Data (From Windows Form) and sets these values in the email according to the current ini file and current email values.
    ''' </remarks>
    Public Function Phase2(ByRef Meta As mcInterface.FCMeta, ByRef Selectie As Object, ByRef m2f As M2F_Mail, ByRef m2fParent As M2F_Mail, Optional ByVal CheckStatusSchermZichbaarheid As Boolean = True, Optional ByVal bWithPropertyUpdates As Boolean = True, Optional bSkipLog As Boolean = False) As Boolean
        ' Parent first, then either the selection or the single mail. A given selection takes
        ' precedence, so m2f is not saved when Selectie is set. The return value reports only
        ' whether the user aborted, not whether each save succeeded.
        Try
            LogMethod("Phase2", True)

            ' Muting lasts only for this call, because the Finally block turns it off again.
            If bSkipLog Then LogMuted = True

            ' Cleared at the start so that an abort from an earlier run does not block this one.
            m_AbortSaving = False

            LogValue("CheckStatusSchermZichbaarheid", CheckStatusSchermZichbaarheid.ToString)

            If CheckStatusSchermZichbaarheid Then
                LogValue("Meta.ItemSending", Meta.ItemSending.ToString)
                ' The status screen appears when the item is not being sent from a mail form, or
                ' when a parent mail is present.
                If (Not Meta.ItemSending OrElse Not m2fParent Is Nothing) Then 'When Meta.ItemSending is False, we're NOT dealing with item(s) in a Outlook-mail-form 
                    'hence, in that case we show the Status screen, but when Meta.ItemSending is True,
                    'we are dealing with Outlook-mail-form items, and in that case we do no show a status screen.
                    StScr.CancelSavingVisible = (Not Selectie Is Nothing) 'Alleen als we met meerdere tegelijk werken, geven we de gelegenheid op Cancel te klikken.
                    StScr.Initialize()
                    StScr.Show()
                    StScr.UpdateStatus(LanReg.LAN().ResString(11, ILang.ResStringType.RSCommon, Nothing))
                End If
            End If

            LogValue("parent Is Nothing", (m2fParent Is Nothing).ToString)
            LogValue("Meta.FCCommon.OndwMail", Meta.FCCommon.OndwMail)

            ' The parent is saved only when ShowReFw and SaveParent are both set. It is passed
            ' with isParent True, and its result is not checked.
            If Not m2fParent Is Nothing Then
                If Meta.FCInput.ShowReFw And Meta.FCCommon.SaveParent Then
                    LogMessage(">Entering Phase2Peritem (1)", CLogger.LogCommandType.StandardLog_Command)
                    Phase2PerItem(Meta, True, m2fParent, False, Nothing, True, "", False)
                End If

            End If


            If Not Selectie Is Nothing Then
                'In geval van werken met meerdere mails (of mail-items)
                Dim i As Integer = -1
                ' bStop ends the loop as soon as Phase2PerItem returns False. That happens on a
                ' failed or skipped save as well as on an abort.
                Dim bStop As Boolean = False
                Try
                    ' If Count throws, i stays -1. The loop from -1 down to 1 then runs zero
                    ' times, so nothing is saved apart from the parent, and the user sees a
                    ' message.
                    i = Selectie.Count
                Catch ex As Exception
                    LogError(ex.Message, "Selectie.Count")
                    MsgBox(LanReg.LAN().ResString(15, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Exclamation)
                End Try

                LogMessage(">Entering Phase2Peritem (2): Selection.Count=" & i.ToString, CLogger.LogCommandType.StandardLog_Command)
                ' Items are processed from last to first. For example, Count 3 handles items 3, 2
                ' and 1 in that order.
                For j As Integer = i To 1 Step -1
                    Dim oSelected = Selectie.Item(j)
                    ' Only mails, reports and meeting items are saved. Other items are skipped and
                    ' leave bStop as it was.
                    If IsEmail(oSelected) OrElse IsReport(oSelected) OrElse IsMeetingItem(oSelected) Then
                        Dim MyM2fMail As New M2F_Mail
                        MyM2fMail.Make(oSelected, False, False, "")
                        ' OndwMail is overwritten with each item's own subject, so Phase2PerItem
                        ' uses that subject as title and lookup subject for this item.
                        Meta.FCCommon.OndwMail = MyM2fMail.MySubject(False)
                        LogValue("MyM2fMail.R_FolderName", MyM2fMail.R_FolderName)
                        LogValue("MyM2fMail.R_FolderPath", MyM2fMail.R_FolderPath)
                        bStop = Not (Phase2PerItem(Meta, False, MyM2fMail, False, Nothing, True, "", False, bWithPropertyUpdates))
                        MyM2fMail = Nothing
                    End If
                    oSelected = Nothing
                    If bStop Then
                        Exit For
                    End If
                Next
            ElseIf Not m2f Is Nothing Then
                ' A single mail is saved only when SaveMail is set. Otherwise only the parent, if
                ' any, has been saved.
                If Meta.FCCommon.SaveMail Then 'True if a mail is saved either an email
                    'is passed thru to this sub in the list Selectie
                    LogMessage(">Entering Phase2Peritem (3)", CLogger.LogCommandType.StandardLog_Command)
                    Phase2PerItem(Meta, False, m2f, False, Nothing, True, "", False, bWithPropertyUpdates)
                End If
            End If

            If CheckStatusSchermZichbaarheid Then
                StScr.Verberg()
            End If

            ' Reports only the user's abort choice. Failed saves in the loop still give True here.
            Return Not m_AbortSaving


        Catch ex As Exception
            LogError(ex.Message, "")
            Return False
        Finally
            If bSkipLog Then LogMuted = False
            LogMethod("Phase2", False)

            ' The Finally block hides the status screen on the error path too.
            If CheckStatusSchermZichbaarheid Then StScr.Verberg()
        End Try
    End Function

    ''' <summary>
    ''' Saves one mail. The steps run in this order: abort check; output flags; connection
    ''' bookkeeping; project folder and path; reference lookup; subject and title rewriting; archive
    ''' ID; sender, recipients and date; attachment list; file name; database update; save; continue
    ''' prompt; database close. Returns the result of M2FSave. It returns False when aborted, on
    ''' DontSaveMail, or when an error occurs before the save.
    ''' </summary>
    Public Function Phase2PerItem(ByRef Meta As mcInterface.FCMeta, ByRef isParent As Boolean, Optional ByRef m2f As M2F_Mail = Nothing, Optional ByRef DontSaveMail As Boolean = False, Optional ByRef OldFilename As Object = Nothing, Optional ByRef Force As Boolean = True, Optional ByRef NewRefStr As String = "", Optional ByRef Aborted As Boolean = False, Optional ByVal bWithPropertyUpdates As Boolean = True, Optional bOK As Boolean = True) As Boolean
        ' Letters record the lookup path taken. They are logged as "f(low)" and are included in
        ' the error log on failure.
        Dim x As String = "" 'in geval van error hier de melding
        Dim bResult As Boolean = False
        Try
            LogMethod("Phase2PerItem", True)

            ' Aborted is passed ByRef, so the caller can tell an abort apart from a failed save.
            If m_AbortSaving Then
                LogMessage("x0495", CLogger.LogCommandType.StandardLog_Command)
                Aborted = True
                Return False
            End If

            ' OldAuthor is reused below as a scratch subject string.
            Dim OldAuthor As String = ""  'originele ondertitel van mail
            Dim RefTokenM2F As String = ""
            Dim Flow As String = "" 'gevuld indien in Subject een FlowID staat
            'hiervan wordt PROP_FLOW gevuld

            Dim Ref As String = M2FLib.GetRefToken()

            ' Parent and child mails read separate settings for keeping the mail in Outlook and
            ' for printing.
            If isParent Then
                m2f.RemoveFromOL = Not Meta.FCCommon.SaveInOLParent
                m2f.PrintMail = Meta.FCCommon.PrintParent
            Else
                m2f.RemoveFromOL = Not Meta.FCCommon.SaveInOL
                m2f.PrintMail = Meta.FCCommon.PrintMail
            End If

            ' Legacy and resave runs do not touch the connection registry values.
            If Not (LegacyMode Or ResaveMode) Then
                BewaarKoppeling(Meta, m2f)
            End If
            ' True only when the setting text equals "true", ignoring case. Any other value,
            ' including the empty default, gives False.
            m2f.DirProject = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "DirProject", "").ToLower = "true"

            RefTokenM2F = Get_Reference_Token_M2F(m2f, "")

            ' The existing reference token is removed from the subject only when a reference root
            ' folder is configured and the item actually has a token.
            If LanReg.REG().RefRootDir <> "" And RefTokenM2F <> "" Then
                m2f.MySubject(False) = RemoveFromWhere(m2f.MySubject(False), RefTokenM2F, False)
            End If

            ' The project folder is derived from the output path and the item's central database
            ' values, then trimmed. It feeds FilePath and the subject suffixes below.
            m2f.ProjectDir = ExtractProjectDir(Meta.FCOutput.Path, m2f.CentralDBRef, m2f.CentralDB).Trim

            LogValue("Email.ProjectDir", m2f.ProjectDir)

            m2f.FilePath = AddSubDir(Meta.FCOutput.Path, isInMail(m2f), m2f.ProjectDir)
            LogValue("Email.Path", m2f.FilePath)

            LogValue("Get_Reference_Token_M2F", RefTokenM2F)
            LogValue("m2f.MySender", m2f.MySender(True))

            ' The reference string comes from one of three sources. In resave mode it is the
            ' item's stored reference. In database mode it comes from the XML lookup or the item.
            ' Otherwise it is set in the next block.
            If ResaveMode Then
                NewRefStr = TPBIToStr(m2f.Reference(False, ""))
            ElseIf LanReg.REG().UseDB And Not CentralDBOnly And (IsNothing(OldFilename) Or Not IsNothing(OldFilename) And NewRefStr = "") And Not LegacyMode Then
                ' The XML lookup runs only when there is no reference yet, lookup is enabled, and
                ' the item is either not being sent or is the parent.
                If NewRefStr = "" And UseXmlLookup And (Not Meta.ItemSending Or isParent) Then
                    LogMessage("Zoek DBRef in Xml", CLogger.LogCommandType.StandardLog_Command)
                    x = "a"
                    EF.pMailID = GetMailIDFormat(m2f)
                    ' pTitle is assigned twice: TitelMail wins, and when that is empty the subject
                    ' is used as the title.
                    EF.pTitle = Meta.FCCommon.OndwMail
                    EF.pSubject = Meta.FCCommon.OndwMail
                    EF.pTitle = Meta.FCCommon.TitelMail
                    If EF.pTitle = "" Then
                        EF.pTitle = EF.pSubject
                    End If

                    ' Direction is set to "Out" for outgoing mail and "In" for everything else.
                    If isUitMail(m2f, False) Then
                        EF.pInOut = "Out"
                    Else
                        EF.pInOut = "In"
                    End If

                    LogValue("EF.pMailID", EF.pMailID)
                    LogValue("EF.pSubject", EF.pSubject)
                    LogValue("EF.pTitle", EF.pTitle)
                    LogValue("EF.pInOut", EF.pInOut)

                    Dim UNC As String = EFLibrary.GetUNC(Meta.FCOutput.Path)
                    LogValue("Meta.FCOutput.Path", Meta.FCOutput.Path)
                    LogValue("GetUNC(Meta.output.Path)", UNC)
                    ' The default "10" is a string and is converted on assignment.
                    EF.SleepInMs = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "Sleep", "10")

                    x &= "b"

                    EF.UseSearchFunctions = M2FRegSetting("UseSearchFunctions", True)

                    ' The wait time stays as text, with "5" as default, and is passed as text to
                    ' the lookup.
                    Dim WatchDir As String = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "WatchDirectory", "")
                    Dim MaxWait As String = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "TimeOut", "5")

                    EF.WatchDirectory = WatchDir
                    LogValue("WatchDirectory", EF.WatchDirectory)

                    Dim bEFResult As Boolean

                    ' A Like pattern of "" matches only the empty string. An empty or missing
                    ' watch folder uses the .m2fdbr/.m2fdba extensions. An existing folder uses
                    ' the XL variants.
                    If WatchDir Like "" Then
                        x &= "1"

                        bEFResult = EF.FindMail(Meta.FCOutput.Path, UserName, MaxWait, ".m2fdbr", ".m2fdba")
                    ElseIf System.IO.Directory.Exists(WatchDir) Then
                        x &= "2"
                        bEFResult = EF.FindMail(Meta.FCOutput.Path, UserName, MaxWait, ".m2fXLdbr", ".m2fXLdba")
                    Else
                        x &= "3"
                        bEFResult = EF.FindMail(Meta.FCOutput.Path, UserName, MaxWait, ".m2fdbr", ".m2fdba")
                    End If

                    ' After a successful lookup, pDBRef holds the reference found.
                    If bEFResult Then
                        LogValue("EF.LastMessage", EF.LastMessage)
                        x &= "c"
                        ' An empty or "false" DBRef leaves NewRefStr empty. Later, in database
                        ' mode, that leads to the error status instead of a record update.
                        If EF.pDBRef = "" Or EF.pDBRef.ToLower = "false" Then
                            x &= "d"
                            LogMessage("Wel gevonden in Xml maar geen DBRef bij deze mail! LastError=" & EF.LastError, CLogger.LogCommandType.StandardLog_Command)
                        Else
                            x &= "e"
                            ' The stored DBRef is converted to the internal reference form and
                            ' then to text, so that it matches what m2f.Reference would give.
                            NewRefStr = TPBIToStr(DBRefToTPBIm2f(EF.pDBRef, Meta.ItemSending))
                            LogMessage("EF.FindMail: Gevonden in Xml. Toegekende Ref: " & NewRefStr, CLogger.LogCommandType.StandardLog_Command)

                            If EF.LastError <> "" Then
                                LogError("Goed gegaan maar wel error opgetreden: " & EF.LastError, -59)
                            End If

                            x &= "f"
                            ' If the lookup names a message file that already exists in the output
                            ' folder, that file is moved aside and then deleted.
                            Dim NewFile As String = M2FLib.GoodPath(Meta.FCOutput.Path, True, "\") & EF.pMsgFile
                            If System.IO.File.Exists(NewFile) Then
                                x &= "g"
                                Dim j As Short = 1
                                Dim BakFile As String
                                ' Finds the first free backup name by replacing the last three
                                ' characters with "bak" and a number. For example,
                                ' "C:\Out\mail.msg" becomes "C:\Out\mail.bak1", or "mail.bak2" if
                                ' bak1 already exists.
                                Do While System.IO.File.Exists(Left(NewFile, Len(NewFile) - 3) & "bak" & CStr(j))
                                    j += 1S
                                Loop
                                BakFile = Left(NewFile, Len(NewFile) - 3) & "bak" & CStr(j)
                                x &= "h"
                                ' Moving first frees the original name even when the later delete
                                ' fails.
                                If TryMoveFile(NewFile, BakFile) Then
                                    x &= "i1"
                                    LogMessage("msg hernoemd naar '" & BakFile, CLogger.LogCommandType.StandardLog_Command)
                                    ' The literal True selects the Boolean overload, so this is a
                                    ' single delete attempt with errors logged.
                                    If TryDeleteFile(BakFile, True) Then
                                        x &= "i2"
                                        LogMessage(BakFile & "' is nu verwijderd", CLogger.LogCommandType.StandardLog_Command)
                                    Else
                                        x &= "i3"
                                        LogMessage(BakFile & " kon niet verwijderd worden", CLogger.LogCommandType.StandardLog_Command)
                                    End If
                                Else
                                    x &= "i4"
                                    LogMessage(NewFile & " kon niet hernoemd worden", CLogger.LogCommandType.StandardLog_Command)
                                End If
                            End If
                            x &= "j"
                        End If

                    Else

                        x &= "k"

                        ' When nothing is found, NewRefStr stays as it was. Because the inner
                        ' lookup needs an empty NewRefStr, it stays empty.
                        LogMessage("EF.FindMail: Niet gevonden in Xml", CLogger.LogCommandType.StandardLog_Command)
                        If EF.LastError <> "" Then
                            LogError("EF.FindMail: " & EF.LastError, -44)

                            If EF.LastMessage <> "" Then
                                LogMessage("EF.FindMail: LastMessage=" & EF.LastMessage, CLogger.LogCommandType.StandardLog_Command)
                            End If
                            LogValue("EF.Flow", EF.Flow)
                        End If
                    End If

                ElseIf Not CentralDBOnly OrElse m2f.CentralDB <> "" Then
                    ' Inside this block CentralDBOnly is always False. This branch therefore runs
                    ' whenever the XML lookup is skipped and takes the item's own reference.
                    NewRefStr = TPBIToStr(m2f.Reference(True, ""))
                    LogValue("NewRefStr 1", NewRefStr)
                End If
            End If

            ' In legacy mode the reference is parsed from the subject text that follows the
            ' reference token.
            If LegacyMode Then
                OldAuthor = Meta.FCCommon.OndwMail
                ' InStr gives a 1-based position. The Substring below uses a 0-based index, which
                ' is why it subtracts 1 and starts right after the token.
                Dim PosRef As Integer = InStr(OldAuthor, Ref, vbBinaryCompare)

                If PosRef > 0 Then
                    NewRefStr = OldAuthor.Substring(PosRef + Ref.Length - 1)
                    ' If a "." appears after its first character, only the text after the first
                    ' "." is kept. For example, "AB.123 >]" becomes "123 >]". The closing markers
                    ' are then passed to RemoveFromNew.
                    PosRef = InStr(NewRefStr, ".", vbBinaryCompare)
                    If PosRef > 1 Then
                        NewRefStr = NewRefStr.Substring(PosRef)
                    End If
                    NewRefStr = RemoveFromNew(NewRefStr, " >]")
                    NewRefStr = RemoveFromNew(NewRefStr, Chr(160) & ">]")
                End If
            ElseIf Not CentralDBOnly OrElse m2f.CentralDB <> "" Then
                ' Outside legacy mode an empty reference is taken from the item. A known reference
                ' is passed to m2f.Reference, and the returned info is not used further here.
                If NewRefStr = "" Then
                    NewRefStr = TPBIToStr(m2f.Reference(True, ""))
                Else
                    Dim RefInfo As M2F_Mail.TypPostBoekInfo = m2f.Reference(True, NewRefStr)
                End If
            End If
            LogValue("NewRefStr 2", NewRefStr)

            If LanReg.REG().BrievenboekINI Or LanReg.REG().AddProject2Subject Then
                ' The token with its prefix is always stripped first, so a reference is never
                ' appended twice.
                m2f.MySubject(False) = RemoveFromWhere(m2f.MySubject(False), M2FLib.GetRefToken() & FlexVoorloop(), False) 'In alle gevallen moet de reftoken worden verwijderd
                ' Flow is still empty at this point. The block therefore needs a NewRefStr that is
                ' not blank after trimming, and either a reference or a project folder.
                If (NewRefStr <> "" Or m2f.DirProject) And (NewRefStr & Flow).Trim <> "" Then
                    If LanReg.REG().AddProject2Subject Then
                        Flow = Project2Subject(m2f.ProjectDir, m2f.DirProject)
                        ' Shorten255 cuts the subject so that subject plus suffix fits in 255
                        ' characters, and then the suffix is appended.
                        m2f.MySubject(False) = Shorten255(m2f.MySubject(False), RefTokenM2F & NewRefStr & Flow) & RefTokenM2F & NewRefStr & Flow
                    Else
                        m2f.MySubject(False) = Shorten255(m2f.MySubject(False), RefTokenM2F & NewRefStr & Project2Subject(m2f.ProjectDir, False)) & RefTokenM2F & NewRefStr
                    End If
                End If
            End If

            LogValue("EMail.mySubject 1", (m2f.MySubject(False)))

            ' Without the two subject options, the subject is rebuilt as follows: closing markers
            ' removed, old token removed, then token and reference appended.
            If Not (LanReg.REG().BrievenboekINI Or LanReg.REG().AddProject2Subject) Then
                If NewRefStr <> "" Then
                    OldAuthor = m2f.MySubject(False)
                    'Schoonmaken onderwerp.... is dit nu eigenlijk iets anders dan de Cleanup in Write_Mail_Page??
                    OldAuthor = RemoveFromNew(OldAuthor, " >]")
                    OldAuthor = RemoveFromNew(OldAuthor, Chr(160) & ">]")
                    OldAuthor = RemoveFromWhere(OldAuthor, RefTokenM2F, False) & RefTokenM2F & NewRefStr
                    ' Case-insensitive compare. The subject is assigned only when the text really
                    ' changes.
                    If StrComp(m2f.MySubject(False), OldAuthor, vbTextCompare) = 0 Then
                    Else
                        m2f.MySubject(False) = OldAuthor
                        LogValue("EMail.mySubject 2 [Changed into]", (OldAuthor))
                        ' The assignment is read back, so a subject the item would not accept is
                        ' logged.
                        If StrComp(m2f.MySubject(False), OldAuthor, vbTextCompare) = 0 Then
                        Else
                            LogMessage("Subject NOT Changed!", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    End If

                End If
            End If

            ' Only one marker style is removed: the non-breaking-space variant is checked first
            ' and the plain-space variant only when the first is absent.
            OldAuthor = m2f.MySubject(False)
            If OldAuthor <> "" Then
                If OldAuthor.Contains(Chr(160) & ">]") Then
                    OldAuthor = RemoveFromNew(m2f.MySubject(False), Chr(160) & ">]")
                ElseIf OldAuthor.Contains(" >]") Then
                    OldAuthor = RemoveFromNew(m2f.MySubject(False), " >]")
                End If
            End If

            ' For internal mails, when the setting is on and the item is not a msg file, the
            ' marker and the save path are appended to the subject.
            If Not LegacyMode And M2FRegSetting("AddInternalDirToSubject", False) And Not m2f.IsMsgFile Then
                If InternalMail(m2f, False) Then
                    OldAuthor &= Chr(160) & ">]" & m2f.FilePath
                End If
            End If

            ' The item subject is written only when the cleaned text differs, ignoring case.
            If StrComp(m2f.MySubject(False), OldAuthor, vbTextCompare) = 0 Then
            Else

                m2f.MySubject(False) = OldAuthor
                LogValue("EMail.mySubject 3 [Changed into]", OldAuthor)
            End If

            ' The file reference is the token plus the reference and is set only when a reference
            ' exists.
            If NewRefStr <> "" Then m2f.FileRef = RefTokenM2F & NewRefStr

            If x <> "" Then
                LogValue("f(low)", x)
            End If

            ' Folder-based references without a database replace any earlier reference. Both the
            ' subject suffix and FileRef become the token plus the project folder, converted with
            ' Project2Subject when DirProject is set.
            If m2f.ProjectDir <> "" And LanReg.REG().RefDirUse And LanReg.REG().AddProject2Subject And Not LanReg.REG().UseDB Then
                If Not CentralDBOnly OrElse m2f.CentralDB <> "" Then
                    Dim TempDir As String = m2f.ProjectDir
                    If m2f.DirProject Then
                        TempDir = Project2Subject(TempDir, m2f.DirProject)
                    End If

                    m2f.MySubject(False) = RemoveFromWhere(m2f.MySubject(False), RefTokenM2F, False)
                    m2f.MySubject(False) = Shorten255(m2f.MySubject(False), RefTokenM2F & TempDir) & RefTokenM2F & TempDir

                    m2f.FileRef = RefTokenM2F & TempDir
                    LogValue("x0408.Data.FileRef", m2f.FileRef)
                    LogValue("EMail.mySubject 4 [Changed into]", m2f.MySubject(False))
                End If
            End If

            If Not ResaveMode Then
                delete_M2FInfo(m2f)
            End If

            ' Incoming and internal mails get a new archive ID when the stored ID or date is
            ' missing. Outgoing mails are left as they are.
            If Not isUitMail(m2f, False) Then
                If Not (existsID(m2f) And existsDate(m2f)) Then
                    LogMessage("Positie c", CLogger.LogCommandType.StandardLog_Command)
                    m2f.MakeArchiveID(False)
                End If
            End If

            ' Timing is optional, and any error from the stopwatch is ignored.
            If pMerkel Then
                Try
                    M2FLib.Phase2TimeStopwatch().StartTimer()
                Catch ex As Exception
                End Try
            End If


            Dim EmailIO(6) As M2F_Mail.MailSaveIO

            ' A parent mail is never treated as being sent, even when the current item is.
            If isParent Then
                m2f.ItemSending = False
            Else
                m2f.ItemSending = Meta.ItemSending
            End If

            ' While sending, a changed subject is also written to the Outlook item itself, so the
            ' sent mail carries the new subject.
            If m2f.ItemSending AndAlso m2f.OutlookSubject <> m2f.MySubject(False) Then
                m2f.OriginalOLItem.Subject = m2f.MySubject(False)
            End If

            m2f.SaveAsMsgMail = LanReg.REG().SaveAsMsg
            m2f.SaveMailAtts = True


            ' Save settings are read again for each item, so registry changes take effect on the
            ' next mail.
            m2f.Settings = ReadRegSettingsM2F()
            If isParent Then
                m2f.FileTitle = Meta.FCCommon.OndwParent
            Else
                m2f.FileTitle = Meta.FCCommon.OndwMail
                If Meta.FCCommon.TitelMail <> "" Then m2f.FileTitle = Meta.FCCommon.TitelMail
            End If
            ' The title must not carry the reference token, so the token with its prefix is
            ' removed from it.
            If m2f.FileTitle.Contains(Ref & FlexVoorloop()) Then
                m2f.FileTitle = RemoveFromWhere(m2f.FileTitle, Ref & FlexVoorloop(), False)
            End If

            ' Only a child uses NameMailNew and only a parent uses NameParentNew. In every other
            ' case the name change is switched off.
            If Meta.FCCommon.NameMailChange And Not isParent Then
                LogMessage("Meta.FCCommon.NameMailChange And (Not isParent)", CLogger.LogCommandType.StandardLog_Command)

                m2f.ChangeName = True
                m2f.NewName = Meta.FCCommon.NameMailNew
            ElseIf Meta.FCCommon.NameParentChange And isParent Then
                LogMessage("Meta.FCCommon.NameParentChange And isParent", CLogger.LogCommandType.StandardLog_Command)

                m2f.ChangeName = True
                m2f.NewName = Meta.FCCommon.NameParentNew
            Else
                m2f.ChangeName = False
                m2f.NewName = ""
            End If


            ' For msg files the sender and recipients are only logged. For other items they are
            ' filled in when empty, each in its own Try, so a failure in one does not skip the
            ' other.
            If m2f.IsMsgFile Then
                LogValue("m2f.IsMsgFile", "True")
                LogValue("m2f.MySender", m2f.MySender(False))
                If m2f.MyRecipients(False) Is Nothing Then
                    LogValue("m2f.MyRecipients", "Nothing !!")
                Else
                    LogValue("m2f.MyRecipients.Count", m2f.MyRecipients(False).Count.ToString)
                End If
            Else
                'Assign MySender
                Try
                    If m2f.MySender(False) = "" Then
                        m2f.MySender(False) = GetSender_L(m2f)
                    End If
                Catch ex As Exception
                    LogError(ex.Message, "Assign m2f.MySender")
                End Try
                'Assign MyRecipients
                Try
                    If m2f.MyRecipients(False).Count = 0 Then
                        m2f.MyRecipients(False) = OntvangersEMailWeergaveList(m2f, EMailWeergave.Beide, True, False, False)
                    End If
                Catch ex As Exception
                    LogError(ex.Message, "Assign m2f.MyRecipients")
                End Try

            End If
            ' The date string is used only for the log.
            m2f.MyDateTime = SaveProcedures.EMailDate(m2f)
            Dim Buf_MyEmailDate As String = m2f.MyDateTime.ToString("yyyy-MM-ddThh:mm:ss")
            LogValue("EmailDate", Buf_MyEmailDate)


            LogMessage("So far so good", CLogger.LogCommandType.StandardLog_Command)

            ' The attachment list uses the parent or child attachment setting.
            If isParent Then
                m2f.MyAttachments = SaveProcedures.CalcAttachmentList(m2f, Meta.FCCommon.SaveAttParent, m2f.ItemSending)
            Else
                m2f.MyAttachments = SaveProcedures.CalcAttachmentList(m2f, Meta.FCCommon.SaveAtt, m2f.ItemSending)
            End If

            ' Only one of the two attachment paths is set, and the other is cleared. When the
            ' save-attachments option is off, the paths are left as they were.
            If isParent Then
                If Meta.FCCommon.SaveAttParent Then
                    m2f.AttMailPath = ""
                    m2f.AttParentPath = Meta.FCCommon.AttParentPath
                    m2f.SaveMailAtts = True
                End If
            Else
                If Meta.FCCommon.SaveAtt Then
                    m2f.AttMailPath = Meta.FCCommon.AttMailPath
                    m2f.AttParentPath = ""
                    m2f.SaveMailAtts = True
                End If
            End If

            ' Nothing converts to 0 for an Integer, so k starts at 0 and is only passed to
            ' ConstructFileNameParts.
            Dim k As Integer = Nothing 'Temporary variable

            m2f.FileName = SaveProcedures.ConstructFileNameParts(m2f, Meta, k)

            ' In database mode, an item without a reference sets the error status once per session
            ' through DBErrorStatusSet, and not at all in CentralDBOnly mode. An item with a
            ' reference updates its record.
            If LanReg.REG().UseDB And Not ResaveMode And Not LegacyMode Then
                If NewRefStr Like "" Then
                    If Not DBErrorStatusSet Then
                        DBErrorStatusSet = True
                        If Not CentralDBOnly Then
                            DatabaseController.SetErrorStatus()
                        End If
                    End If
                Else
                    If Not LegacyMode Then
                        Dim bBuf As Boolean = DatabaseController.UpdateDBRecord(NewRefStr, m2f, Meta)

                        LogValue("UpdateDBRecord", bBuf.ToString)
                    End If
                End If
            End If

            'schrijf email gegevens
            LogValue("DontSaveMail", DontSaveMail.ToString)
            ' With DontSaveMail only the mail data is written. bResult stays False, so the caller
            ' sees False.
            If DontSaveMail Then
                writeMailData(m2f)

            Else
                bResult = SaveProcedures.M2FSave(Meta, m2f, bWithPropertyUpdates)

            End If
            LogValue("stscr.CancelSaving (in Phase2PerItem)", StScr.CancelSaving.ToString)

            ' After each item, an interruption from the status screen leads to a question to the
            ' user. The flag is reset first so that the next item does not ask again. Answering No
            ' sets m_AbortSaving, and every later item stops at the check at the top.
            If StScr.OnderbreekViaStatusScherm() AndAlso Not m_AbortSaving Then
                StScr.ResetCancelSaving()
                If MsgBox(LanReg.LAN().ResString(53, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    m_AbortSaving = True
                End If
            End If
            ' The database is closed after each item, unless in resave mode.
            If LanReg.REG().UseDB And Not ResaveMode Then
                DatabaseController.CloseDataBase()
            End If

            Return bResult

        Catch ex As Exception
            ' The catch path returns bResult, which is True only when M2FSave succeeded before a
            ' later step threw.
            LogError(ex.Message, "(" & x & ")")
            LogValue("x0361", bResult.ToString)
            If LegacyMode Then
                Legacy.AddToLog("Serious file error in: " & OldFilename)
            End If

            Return bResult
        Finally
            LogMethod("Phase2PerItem", False)
        End Try
    End Function

    ''' <summary>
    ''' Any exception gives False, and nothing is logged.
    ''' </summary>
    Private Function TryMoveFile(ByRef MoveFrom As String, ByRef MoveTo As String) As Boolean
        Try
            System.IO.File.Move(MoveFrom, MoveTo)
            TryMoveFile = True
        Catch ex As Exception
            TryMoveFile = False
        End Try

    End Function

    ''' <summary>
    ''' Makes one delete attempt. FileInfo.Delete does nothing for a missing file, so a missing file
    ''' also returns True. Other errors are logged and return False.
    ''' </summary>
    Friend Function TryDeleteFile(ByRef File2Delete As String, Optional ByVal Force As Boolean = False) As Boolean
        Try
            Dim f As New System.IO.FileInfo(File2Delete)
            f.Delete()

            Return True
        Catch ex As Exception
            LogError(ex.Message, "TryDeleteFile 1")
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Tries up to five times while the file still exists. Done means "still present", so the
    ''' method returns True only when the file is gone. For example, a file locked through all five
    ''' attempts is logged as NOT deleted and gives False.
    ''' </summary>
    Friend Function TryDeleteFile(ByRef File2Delete As String, ByVal Attempts As Integer) As Boolean
        Dim Done As Boolean
        Dim i As Integer

        Try
            i = 0
            While System.IO.File.Exists(File2Delete) And i < 5
                TryDeleteFile(File2Delete, False)
                i += 1
            End While

            Done = System.IO.File.Exists(File2Delete)

            If Done Then
                LogMessage("Legacy file '" & File2Delete & "' NOT deleted!", CLogger.LogCommandType.StandardLog_Command)
            Else
                LogMessage("Legacy file '" & File2Delete & "' deleted", CLogger.LogCommandType.StandardLog_Command)
            End If

            Return Not Done

        Catch ex As Exception
            LogError(ex.Message, "TryDeleteFile 2")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Keeps the text only as long as leaves room for the suffix within 255 characters. For
    ''' example, a 250-character subject with a 10-character suffix gives 260, so the subject is cut
    ''' to 245. The caller then appends the suffix, which makes 255.
    ''' </summary>
    Private Function Shorten255(ByRef ShortenString As String, ByRef ShortenBy As String) As String
        If Len(ShortenString) + Len(ShortenBy) <= 255 Then
            Shorten255 = ShortenString
        Else
            Shorten255 = Left$(ShortenString, 255 - Len(ShortenBy))
        End If
    End Function


    ''' <summary>
    ''' Fallback order: sender address, then sender name, sender e-mail address and sent-on-behalf
    ''' name, and last the current user's address. Like "" matches only an empty string. On error
    ''' the letters in x show the last step reached, and "" is returned.
    ''' </summary>
    Public Function GetSender(ByRef EMail As M2F_Mail) As String
        Dim x As String = "a"
        Try

            Dim Sender As String = EMail.MySenderAddress(False, False)
            x &= "b"

            LogValue("Item.SenderName", Sender)
            If Sender Like "" Then
                x &= "c"
                Sender = EMail.oRDOMail.SenderName
            End If

            If Sender Like "" Then
                x &= "d"
                Sender = EMail.oRDOMail.SenderEmailAddress
            End If

            If Sender Like "" Then
                x &= "e"
                Sender = EMail.oRDOMail.SentOnBehalfOfName
            End If

            If Sender Like "" Then
                x &= "f"

                Sender = GetSafeCurrentUser().Address 'Obtain the name of the current user in case there's no 'name' in the mailitem
            End If
            LogValue("GetSender", Sender)
            Return Sender

        Catch ex As Exception
            LogError(ex.Message, "GetSender (" & x & ")")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Takes the mail ByVal and passes it on to GetSender.
    ''' </summary>
    Public Function GetSender_L(ByVal EMail As M2F_Mail) As String
        Return GetSender(EMail)
    End Function

    ''' <summary>
    ''' Decides whether a content ID is used as an image in the HTML body. The body is searched for
    ''' the ID in single quotes, then in double quotes, then unquoted. A match preceded by
    ''' "background=" counts as an image. Otherwise the tag around the match is checked for
    ''' "&lt;img". An empty body returns the default False.
    ''' </summary>
    Private Function IsHTMLImage(ByVal HTMLBody As String, ByVal CID As String) As Boolean
        If HTMLBody Like "" Then Exit Function

        ' Any runtime error jumps to the handler, which logs it and returns the default False.
        On Error GoTo Fouttest

        'NIET testen in HTML-tag <area ...href=" of <a ...href=

        'De CID kan op twee manieren geïncorporeerd zijn:
        'cid:00c   -  door outlook vastgelegt
        'cid:DSC7300    -  door w7-prog vastgelegd via hyperlink input


        Dim PosCID As Integer = InStr(1, HTMLBody, "'cid:" & CID & "'", vbTextCompare)

        If PosCID = 0 Then
            PosCID = InStr(1, HTMLBody, """cid:" & CID & """", vbTextCompare)
        End If
        If PosCID = 0 Then
            PosCID = InStr(1, HTMLBody, "cid:" & CID, vbTextCompare)
        End If

        If PosCID = 0 Then
            'Andere link, dus per definitie geen image
            Return False

        ElseIf PosCID >= 18 AndAlso StrComp(Mid$(HTMLBody, PosCID - 11, 11), "background=", vbTextCompare) = 0 Then
            ' When the 11 characters just before the match are "background=", the ID is an image.
            ' The PosCID of at least 18 keeps this read inside the string.
            Return True
        End If

        Dim PosImg As Integer
        Dim PosOld As Integer = PosCID
        ' The loop runs while PosCID is not 0. Each pass looks back from the match to the nearest
        ' "<" to find the enclosing tag.
        While PosCID
            PosImg = InStrRev(HTMLBody, "<", PosCID, vbTextCompare)
            'Zoek achteruit waar deze htmltag begint

            If PosImg = 0 Then
                'Nergens? Dan ook GEEN image
                Return False

            ElseIf StrComp(Mid$(HTMLBody, PosImg, 4), "<img", vbTextCompare) = 0 Then
                'Wel "Image"? Dan deze CID aanwezig in het Body bestand is een Image
                Return True
            Else
                'Het is een tag, maar niet van een image
                'ga verder met zoeken
                PosOld = PosCID
                ' The next search starts 5 characters past the current match and looks only for
                ' the quoted forms, single quotes first. When neither is found, PosCID becomes 0
                ' and the function returns False.
                PosCID = InStr(PosCID + 5, HTMLBody, "'cid:" & CID & "'", vbTextCompare)
                If PosCID = 0 Then
                    PosCID = PosOld
                    PosCID = InStr(PosCID + 5, HTMLBody, """cid:" & CID & """", vbTextCompare)
                End If
            End If
        End While


        ' Leaving here keeps the normal path out of the error handler below.
        Exit Function

Fouttest:
        LogError("IsHTMLImage: " & Err.Description, Err.Number)

    End Function

    ''' <summary>
    ''' Saves an item from data stored earlier. The stored data is read back and the settings and
    ''' date are refreshed. The target folder is created when missing, except for https paths. The
    ''' item is saved, and then the file's presence is checked. When the file exists, the registry
    ''' entry keyed by the archive ID is deleted. The result of M2FSave is not used, because success
    ''' is judged by the file.
    ''' </summary>
    Public Function Phase4(ByRef EMail As M2F_Mail, Optional ByVal bWithPropertyUpdates As Boolean = True, Optional ByRef RemoveMailFromOL As Boolean = False) As Boolean
        Dim x As String = "a"
        Try
            LogMethod("Phase4", True)

            Dim sSubj As String
            Dim MaakVariableLeeg As mcInterface.FCMeta

            ' InPhase4 is True only for the length of this call, because the Finally block resets
            ' it.
            InPhase4 = True

            Dim m2f As M2F_Mail = EMail

            pPhase4Move = False

            x &= "b"
            ' The archive ID returned here is the registry key that is removed after a successful
            ' save.
            sSubj = m2f.MakeArchiveID(False)
            x &= "c"

            readMailData(EMail, False)

            x &= "d"
            m2f.Settings = ReadRegSettingsM2F()
            x &= "e"
            m2f.ItemSending = False
            m2f.MyDateTime = SaveProcedures.EMailDate(EMail)
            x &= "f"
            Dim Buf_MyEmailDate As String = m2f.MyDateTime.ToString("yyyy-MM-ddThh:mm:ss")

            'Testen dat subdirectory van FilePath bestaat
            RemoveMailFromOL = EMail.RemoveFromOL
            ' https paths are not checked or created as local folders.
            If Not m2f.FilePath.StartsWith("https") AndAlso Not System.IO.Directory.Exists(m2f.FilePath) Then

                x &= "g"
                LogMessage("Trying to create path '" & m2f.FilePath & "' in Phase4!", CLogger.LogCommandType.StandardLog_Command)
                If Not MakeDirectory(m2f.FilePath, "", "", False, False) Then
                    x &= "h"
                    LogMessage("Path '" & m2f.FilePath & "' no longer exists in Phase4!", CLogger.LogCommandType.StandardLog_Command)

                    Return False
                End If
            End If

            x &= "i"

            SaveProcedures.M2FSave(MaakVariableLeeg, EMail, bWithPropertyUpdates)

            ' For https targets the local existence check cannot succeed, so the file is assumed
            ' to exist and the registry entry is kept.
            If System.IO.File.Exists(m2f.FilePath & SaveProcedures.GetFileName(EMail, "")) Then
                x &= "j"
                INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO, sSubj)
            ElseIf m2f.FilePath.StartsWith("https") Then
                x &= "m"
                LogMessage("File not found using File.Exist but https, and so assuming it exists on Sharepoint", CLogger.LogCommandType.StandardLog_Command)
                Return True
            Else
                x &= "k"
                LogError("File not found (" & m2f.FilePath & SaveProcedures.GetFileName(EMail, "") & ")", "")
                Return False
            End If

            m2f = Nothing

            x &= "l"

            'Afronden
            Return True
        Catch ex As Exception
            LogError(ex.Message, "")
            Return False
        Finally
            InPhase4 = False
            LogMethod("Phase4 (" & x & ")", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first folder below the root. The root prefix is cut off, up to two leading
    ''' backslashes are dropped, and the text is cut at the next backslash. For example,
    ''' "C:\Corr\1234\In" with root "C:\Corr" gives "\1234\In", then "1234\In", then "1234". When
    ''' nothing is left, the result is "".
    ''' </summary>
    Private Function GetSubDir(ByRef FullPath As String, ByRef RootName As String) As String
        Dim SubdirPos As Short
        Dim SubDir As String

        SubDir = Mid$(FullPath, Len(RootName) + 1)


        ' The Do ... Loop runs once and only serves as a block that Exit Do can leave early.
        Do
            ' Determines location of second "\" after RootName
            ' If there is no "\" after RootName, then return ""

            If SubDir Like "" Then
                GetSubDir = ""
                Exit Do
            End If

            If Left(SubDir, 1) Like "\" Then
                SubDir = Mid(SubDir, 2)
            End If

            If SubDir Like "" Then
                GetSubDir = ""

                Exit Do
            End If

            If Left(SubDir, 1) Like "\" Then
                SubDir = Mid(SubDir, 2)
            End If

            If SubDir Like "" Then
                GetSubDir = ""

                Exit Do
            End If

            'Dus nu zit hier meteen het correspondentieID of het projectID in

            SubdirPos = InStr(SubDir, "\")
            If SubdirPos > 0 Then
                SubDir = Left(SubDir, SubdirPos - 1)
            End If

            GetSubDir = SubDir

            Exit Do
        Loop
    End Function

    ''' <summary>
    ''' Collects the save settings from the registry. When an error occurs, the partly filled object
    ''' is still returned.
    ''' </summary>
    Friend Function ReadRegSettingsM2F() As M2F_Mail.SaveInfo_Settings
        Dim Dummy As New M2F_Mail.SaveInfo_Settings
        Try
            Dummy.DateInFileName = LanReg.REG().DateInFilename
            Dummy.SignFrom = SignFrom(False)
            Dummy.SignTo = SignTo(False)
            Dummy.SignOpen = SignOpen(False)
            Dummy.SignClose = SignClose(False)

            Dummy.RenameAttachments = LanReg.REG().HernoemAttachments

            Return Dummy

        Catch ex As Exception
            LogError(ex.Message, "ReadRegSettingsM2F")
            Return Dummy
        End Try
    End Function

    ''' <summary>
    ''' Splits the path on "\" and keeps the first part, such as the drive, unchanged. Each later
    ''' part is passed through FilterFileASCII, any "?" is removed from the last part, and the parts
    ''' are joined again. A name without "\" is returned as given.
    ''' </summary>
    Public Function CleanFileName(ByRef FullName As String) As String
        Dim Parts() As String
        Dim NewFileName As String
        Dim i As Short
        Dim Cleaned As String

        Parts = Split(FullName, "\")
        If UBound(Parts) - LBound(Parts) = 0 Then
            CleanFileName = FullName
            Exit Function
        End If

        NewFileName = Parts(LBound(Parts)) & "\"

        For i = (LBound(Parts) + 1) To UBound(Parts)
            Cleaned = FilterFileASCII(Parts(i))

            ' The "?" removal applies only to the file-name part. Folder parts keep whatever
            ' FilterFileASCII leaves.
            If i = UBound(Parts) Then
                If InStr(Cleaned, "?") > 0 Then
                    LogMessage("REMOVING '?' FROM FILENAMEPART!!", CLogger.LogCommandType.StandardLog_Command)
                    Cleaned = MyReplace(Cleaned, "?", "", CompareMethod.Binary)

                    LogValue("Parts(UBound(Parts))", (Parts(UBound(Parts))))
                    LogValue("Cleaned", (Cleaned))
                End If
            End If

            NewFileName = NewFileName & Cleaned & "\"
        Next i

        ' The first part plus "\" is always added, so the length is at least 1. This strips the
        ' trailing separator added by the loop.
        If Len(NewFileName) > 0 Then
            NewFileName = Left$(NewFileName, Len(NewFileName) - 1)
        End If

        CleanFileName = NewFileName
    End Function

    ''' <summary>
    ''' Removes invalid characters from the file name and from the folder separately, then joins
    ''' them with GoodPath. On any error the original name is returned unchanged.
    ''' </summary>
    Friend Function CleanFullName(ByVal FullName As String) As String
        Try
            Dim FileName As String = System.IO.Path.GetFileName(FullName)
            Dim Path As String = System.IO.Path.GetDirectoryName(FullName)
            Dim Result As String = ""
            For Each InvalidChar As Char In System.IO.Path.GetInvalidFileNameChars
                If FileName.Contains(InvalidChar) Then
                    FileName = FileName.Replace(InvalidChar, "")
                End If
            Next

            For Each InvalidChar As Char In System.IO.Path.GetInvalidPathChars
                If Path.Contains(InvalidChar) Then
                    Path = Path.Replace(InvalidChar, "")
                End If
            Next
            ' Trim runs before the double-space replace. The replace is a single pass, so four
            ' spaces become two, not one.
            FileName = FileName.Replace("✨", "").Trim
            FileName = FileName.Replace("  ", " ")

            Result = FileName
            Result = M2FLib.GoodPath(Path, True, "\") & Result

            Return Result
        Catch ex As Exception
            LogError(ex.Message, "CleanFullName")
            Return FullName
        End Try
    End Function

    ''' <summary>
    ''' Computed once and cached in m_GetUser. If getting the current user throws, the cache stays
    ''' empty, so the next call tries again.
    ''' </summary>
    Public Function UserName() As String
        Try
            If m_GetUser = "" Then
                m_GetUser = FilterFileASCII(EmailBewerkingen.GetSafeCurrentUser().Name)
                ' Repeats until no double space is left, so any run of spaces becomes one.
                Do While m_GetUser.Contains("  ")
                    m_GetUser = m_GetUser.Replace("  ", " ")
                Loop
            End If
            LogValue("UserName", m_GetUser)
            Return m_GetUser
        Catch ex As Exception
            LogError(ex.Message, "UserName")

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the opening body tag, from "&lt;body" through the first "&gt;" after it, with the
    ''' search ignoring case. For example, "&lt;html&gt;&lt;BODY bgcolor=""#fff""&gt;text" gives
    ''' "&lt;BODY bgcolor=""#fff""&gt;". The result is "" when either part is missing.
    ''' </summary>
    Private Function ExtractBodyTag(ByRef HTMLText As String) As String
        Dim p As Integer
        Dim Dummy As String

        On Error GoTo Fouttest

        'Zoek naar de tekst <BODY>
        p = InStr(1, HTMLText, "<body", vbTextCompare)
        If p = 0 Then
            Return ""
        End If


        Dummy = Mid$(HTMLText, p)

        '<body body>    <BODY body>  <body bgcolor="#ffffff"> bgcolor="#ffffff">
        'Vul aan de rechterkant van de string <body met > wanneer nodig dit
        'wordt ook wel een tag genoemd...
        p = InStr(Dummy, ">")
        If p = 0 Then
            Return ""
        End If
        Dummy = Left(Dummy, p)

        Return Dummy
' Reached only through On Error, because the normal path returns before the label.
Fouttest:
        LogError("ExtractBodyTag: " & Err.Description, Err.Number)
        Return ""
    End Function


    ''' <summary>
    ''' Classifies an attachment as inline or as a normal attachment, based on the body format and
    ''' the attachment's property fields. A missing attachment gives ILUnknown. A format not listed
    ''' throws, and that exception is caught and returned as ILError.
    ''' </summary>
    Friend Function IsInlineAttachmentM2F_Item(ByVal oAttach As Object, ByVal TheBodyFormat As Redemption.rdoBodyFormat, ByVal HTMLBody As String) As M2F_Attachment.InLineResult
        Try
            If oAttach Is Nothing Then Return M2F_Attachment.InLineResult.ILUnknown

            Select Case TheBodyFormat

                ' When no body format is set, the attachment cannot be judged.
                Case Redemption.rdoBodyFormat.olFormatUnspecified
                    Return M2F_Attachment.InLineResult.ILUnknown


                Case Redemption.rdoBodyFormat.olFormatPlain
                    'Plain text mailbodies never contains inline attachments

                    Return M2F_Attachment.InLineResult.ILIsAttachment

                ' For HTML bodies, the flags field is checked first. When it has a positive value,
                ' the content ID, content location and disposition fields are examined.
                Case Redemption.rdoBodyFormat.olFormatHTML
                    If oAttach.Fields(&H37140003) > 0 Then 'PR_ATTACH_FLAGS
                        'http://msdn2.microsoft.com/en-us/library/cc765719.aspx
                        Dim AttachFlags As Long = oAttach.Fields(&H37140003)
                        ' Bit test on the flags value: for example, 5 And 4 = 4 takes the ID and
                        ' location checks, while 1 And 4 = 0 takes the disposition check.
                        If AttachFlags > 0 AndAlso (AttachFlags And 4) = 4 Then
                            '4	ATT_MHTML_REF
                            If oAttach.Fields(Redemption.MAPITags.PR_ATTACH_CONTENT_ID) IsNot Nothing OrElse oAttach.Fields(Redemption.MAPITags.PR_ATTACH_CONTENT_ID) IsNot Nothing Then
                                'Determine a testid
                                Dim TestID As String
                                ' The content ID is taken as text and must appear literally in the
                                ' HTML body for the attachment to count as inline.
                                If oAttach.Fields(Redemption.MAPITags.PR_ATTACH_CONTENT_ID) IsNot Nothing Then
                                    TestID = oAttach.Fields(Redemption.MAPITags.PR_ATTACH_CONTENT_ID).ToString
                                Else
                                    TestID = oAttach.Fields(Redemption.MAPITags.PR_ATTACH_CONTENT_ID).ToString
                                End If

                                If HTMLBody <> "" AndAlso HTMLBody.Contains(TestID) Then
                                    Return M2F_Attachment.InLineResult.ILIsInline
                                End If
                            End If

                            'PR_ATTACH_CONTENT_LOCATION
                            If oAttach.Fields(&H3713001E) IsNot Nothing OrElse oAttach.Fields(&H3713001F) IsNot Nothing Then
                                ' A content location in either field variant marks the attachment
                                ' as inline, even when the ID check did not match.
                                Return M2F_Attachment.InLineResult.ILIsInline
                            End If
                        Else
                            'PR_ATTACH_CONTENT_DISPOSITION
                            If oAttach.Fields(&H3716001F) IsNot Nothing AndAlso oAttach.Fields(&H3716001F).ToString = "inline" OrElse oAttach.Fields(&H3716001E) IsNot Nothing AndAlso oAttach.Fields(&H3716001E).ToString = "inline" Then
                                ' AndAlso binds tighter than OrElse here. The attachment is inline
                                ' when either disposition field exists and equals "inline"
                                ' exactly, with case counting.
                                Return M2F_Attachment.InLineResult.ILIsInline
                            End If
                        End If

                        ' Flagged attachments that pass none of the checks above count as normal
                        ' attachments.
                        Return M2F_Attachment.InLineResult.ILIsAttachment

                    Else
                        'Overige

                        If oAttach.Fields(&H3716001F) IsNot Nothing AndAlso oAttach.Fields(&H3716001F).ToString = "inline" OrElse oAttach.Fields(&H3716001E) IsNot Nothing AndAlso oAttach.Fields(&H3716001E).ToString = "inline" Then
                            ' Without a positive flags value, only the disposition decides, using
                            ' the same "inline" test as above.
                            Return M2F_Attachment.InLineResult.ILIsInline
                        End If

                        Return M2F_Attachment.InLineResult.ILIsAttachment
                    End If

                Case Redemption.rdoBodyFormat.olFormatRichText
                    ' For rich text, only attachment method 6 counts as inline. Any other value,
                    ' including zero or less, counts as a normal attachment.
                    If oAttach.Fields(Redemption.MAPITags.PR_ATTACH_METHOD) > 0 Then 'Code 6 = Embedded message
                        If oAttach.Fields(Redemption.MAPITags.PR_ATTACH_METHOD) = 6 Then
                            Return M2F_Attachment.InLineResult.ILIsInline
                        Else
                            Return M2F_Attachment.InLineResult.ILIsAttachment
                        End If
                    Else
                        Return M2F_Attachment.InLineResult.ILIsAttachment
                    End If

                Case Else
                    ' The exception is caught just below, so callers receive ILError instead of
                    ' the exception.
                    Throw New ArgumentOutOfRangeException()

            End Select


        Catch ex As Exception
            LogError(ex.Message, "IsInlineAttachment (new)")
            Return M2F_Attachment.InLineResult.ILError
        End Try

    End Function


End Module
