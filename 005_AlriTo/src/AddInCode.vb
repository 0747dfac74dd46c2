' Connects the add-in to Outlook's lifecycle and mail events: setup at startup, a hook on each
' send, processing of the archive temp folder, and teardown at shutdown. OnStartup loads settings
' and runs x0275, which registers the temp folder and event sources and handles items left over.
' It then wraps each explorer and inspector and moves pending files. OnItemSend uses FindInspector
' to find the wrapper of the item being sent and passes its M2F_Mail to M2FMain.Mail2File, whose
' Cancel result becomes the return value. OnArchiveItemAdd runs FileTempItem, sweeps the folder
' with FileTempFolderItems and empties it with CheckTempFolder. Shared state sits in module flags
' such as pMailToFileBusy, pM2FTempRegistered, pSkipSave and pManyToFileRunning, and in the
' explorer and inspector lists kept by AddIn.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports AlriTo.Tekstbewerkingen
Imports M2FRoutines
Imports AlriTo.DSO21Properties
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports System.Threading
Imports System.ComponentModel
Imports System.Text
Imports Microsoft.Win32

Module AddInCode
    ''' <summary>
    ''' Holds the mail item that x0301 creates and opens in a new inspector; the reference stays
    ''' here after x0301 returns.
    ''' </summary>
    Public x0308 As Outlook.MailItem
    ''' <summary>
    ''' True only while OnItemSend runs.
    ''' </summary>
    Private m_ItemSendRunning As Boolean = False
    Friend x0307 As Boolean = False

    ''' <remarks>Formerly known as RegisterApp</remarks>
    Friend Sub OnStartup()
        ' Every startup step sits inside this one Try, so an exception anywhere skips all later
        ' steps, including explorer wrapping and the move of pending files, and is shown to the
        ' user as a critical message box. The order matters: registry and language settings are
        ' loaded before x0275 runs and before any resource string is shown.
        Try
            Dim Cnt As Int32 = 0

            ' Registry access comes first, then the log folder, then SetLanguageFromLCID writes
            ' the Lang setting before DetermineLanguage runs, so the language of later messages is
            ' fixed before any of them appears.
            PublicValues.InitRegEnLan()
            MailToFilePad.pSpecialLogDir = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LogFolder", "")
            SetLanguageFromLCID()
            CorrectSaveXmlSetting()
            If LanReg.LAN() IsNot Nothing Then LanReg.LAN().DetermineLanguage()

            ' A question mark is never kept as a sign character: pSignTo falls back to '^' and
            ' pSignFrom to '_'.
            pSignTo = SignTo()
            pSignFrom = SignFrom()

            If pSignTo = "?" Then
                pSignTo = "^"     'It could have destroyed Application.info function in Outlook !
            End If
            If pSignFrom = "?" Then
                pSignFrom = "_"
            End If

            Dim noSaveKey As String = "NoSave"
            ' NoSave can only switch pNoSave on here; a False setting leaves pNoSave as it was.
            If INIRegistryLib.M2FRegSetting(noSaveKey) = True Then pNoSave = True

            ' Writes x0768 as InstallBitness on every start; the same value is compared further
            ' down with the machine-wide InstallBitness when RDO_S returns Nothing.
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_root, "InstallBitness", x0768)

            ' MoveOldFolder is a one-shot request left by an earlier session. It is acted on only
            ' when its path, after GoodPath, ends with the temp-folder suffix tested below, in any
            ' letter case; any other non-empty value stays in the registry untouched.
            Dim oldFolder As String = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MoveOldFolder")
            Dim newFolder As String = "", baseFolder As String = ""
            If oldFolder <> "" Then
                oldFolder = GoodPath(oldFolder)
                If oldFolder.ToLower.EndsWith("temp\mailtofile.tmp") Then
                    newFolder = GoodPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), True) & "MailToFile\mailtofile.old"
                    Dim counter As Integer = 1
                    baseFolder = newFolder
                    ' Picks a target that does not exist yet by appending _1, _2 and so on to the
                    ' base: when the base folder and base_1 both exist, the move goes to base_2.
                    Do While Directory.Exists(newFolder)
                        newFolder = baseFolder & "_" & counter.ToString : counter += 1
                    Loop

                    Try
                        If Directory.Exists(oldFolder) Then
                            Directory.Move(oldFolder, newFolder)
                            LogMessage("Action from previous Outlook session: old temp folder moved to: " & newFolder)
                        Else
                            LogMessage("Action from previous Outlook session aborted: could not find folder: " & oldFolder & ". Move it manually to: " & newFolder)
                        End If
                        ' The request is cleared whether the folder was moved or not found, so the
                        ' not-found message is logged once; only an exception from Directory.Move
                        ' leaves it set for the next start.
                        INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MoveOldFolder", "")
                    Catch ex As Exception
                        LogError(ex.Message, "Trying to move old folder to new location")
                    End Try
                End If
            End If

            M2FMain.LogAllStoresAndAccounts()
            M2FMain.LogDefaultAccount()
            M2FMain.DefaultAccountInfo()

            ' x0275 runs before explorers are counted and wrapped. It registers event handlers and
            ' the temp folder and, when an explorer exists, processes items left from earlier
            ' sessions.
            LogValue("GetOLExplorers.Count", AddIn.GetOLExplorers(False).Count.ToString)
            x0275()
            If INIRegistryLib.M2FRegHasValues(INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO) Then
                LogMessage("There ARE keys in EMAIL_INFO")
            Else
                LogMessage("There are NO keys in EMAIL_INFO")
            End If

            ' Cnt counts only explorers that expose CommandBars. Cnt = 0 blocks the statistics
            ' call, auto-archive, interactor initialisation and the timer, and changes how startup
            ' inspectors are wrapped.
            For i As Integer = 1 To AddIn.Application.Explorers.Count
                If AddIn.Application.Explorers(i).CommandBars IsNot Nothing Then
                    LogMessage("Found explorer no. " & i.ToString & " [" & AddIn.Application.Explorers(i).Caption & "]")
                    Cnt += 1
                End If
            Next

            LogValue("x0309", Cnt.ToString)
            Update.REGCheckUpdate()

            ' When RDO_S() returns Nothing the user is warned. If the machine-wide InstallBitness
            ' equals x0768, error 43 is shown with any InstallLog code appended; otherwise error
            ' 55 points at the SetTo<x0768>bit.bat file in the add-in's base folder.
            If RDO_S() Is Nothing Then
                Dim installedBitness As String = modRegistryNew.GetRegistryValue(RegistryHive.LocalMachine, "Software\MailToFile", "InstallBitness")
                Dim installLog As String = modRegistryNew.GetRegistryValue(RegistryHive.LocalMachine, "Software\MailToFile", "InstallLog")
                If installLog = "" Then installLog = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_root, "InstallLog")

                If installLog <> "" Then installLog = vbCrLf & vbCrLf & "(Error code:  " & installLog & ")"
                If installedBitness = x0768 Then
                    MsgBox(LanReg.LAN().ResString(43, ILang.ResStringType.RSErrors) & installLog, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
                Else
                    Dim batchFile As String = GoodPath(System.AppDomain.CurrentDomain.BaseDirectory, True) & "SetTo" & x0768 & "bit.bat"
                    ' Splitting on the '%&^' marker turns one string into the substitution array
                    ' for ResString: two line breaks, one line break, and a line break followed by
                    ' the batch file path.
                    MsgBox(LanReg.LAN().ResString(55, ILang.ResStringType.RSErrors, Split(vbCrLf & vbCrLf & "%&^" & vbCrLf & "%&^" & batchFile, "%&^")), MsgBoxStyle.Exclamation, "MailToFile")
                End If
            End If

            ' The update and statistics request needs an explorer and Update.UpdateChecked =
            ' False. The logged Statistics value shows which case applied: True, False-1 when
            ' already checked, False-2 when no explorer exists.
            If Cnt > 0 Then
                If Update.UpdateChecked = False Then
                    Dim accountInfo As String = M2FMain.DefaultAccountInfo
                    LogValue("Statistics", "True")
                    Try
                        ' LogMuted is True only while update info is fetched. Finally clears it even
                        ' when the fetch throws, and that exception is dropped.
                        LogMuted = True
                        Update.GetUpdateInfo(CurrentAppVersion(), accountInfo)
                        If M2FLib.MailToFileLicense = 4 Or M2FLib.MailToFileLicense = 131072 Or M2FLib.MailToFileLicense = 2 Then
                            ' For licences 4, 131072 and 2 the four-digit year is stored followed
                            ' by one quarter digit. (Month + 2) / 3 is a floating division whose
                            ' first character is the quarter: month 5 gives 7 / 3 = 2.33, so '2';
                            ' month 12 gives 4.67, so '4'.
                            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "CheckUpdate", Format(Now, "yyyy") & ((Now.Month + 2) / 3).ToString.Substring(0, 1))
                        End If
                    Catch ex As Exception
                    Finally
                        LogMuted = False
                    End Try
                Else
                    LogValue("Statistics", "False-1")
                End If
            Else
                LogValue("Statistics", "False-2")
            End If

            Dim inspectorCount As Integer = 0
            ' inspectorCount stays 0 when GetOLInspectors(False) returns Nothing, which skips both
            ' the caption loop and the inspector wrapping below.
            If AddIn.GetOLInspectors(False) IsNot Nothing Then inspectorCount = AddIn.GetOLInspectors(False).Count
            LogInspectorCount()
            Dim captions As String = ""
            For i As Integer = 1 To inspectorCount
                captions += AddIn.GetOLInspectors(False)(i).Caption & ";"
            Next
            LogValue("Inspector Captions", captions)

            If inspectorCount > 0 Then
                If Cnt = 0 Then
                    LogMessage("No Explorer and 1 or more Inspectors! Doubleclicked on msg file")
                Else
                    LogMessage("Inspector during startup, possibly recovering from Outlook crash")
                End If
                ' DoEvents processes pending window messages before the startup inspectors are
                ' wrapped.
                System.Windows.Forms.Application.DoEvents()
                ' Without an explorer only the active inspector is wrapped and x0799 is set. With
                ' explorers every open inspector is wrapped, each in its own Try, so one failing
                ' inspector does not stop the rest.
                If Cnt = 0 Then
                    x0799 = True
                    ' Passing 0 as the third argument makes AddInspector set x0462 to True. With
                    ' explorers present, Cnt is passed below and x0462 becomes False.
                    AddInspector(AddIn.Application.ActiveInspector, 0, 0, True)
                Else
                    Try
                        With AddIn.GetOLInspectors(False)
                            For i As Integer = 1 To inspectorCount
                                Try
                                    LogMessage("x0145. " & i.ToString & " caption: " & .Item(i).Caption)
                                    AddInspector(.Item(i), 0, Cnt, True)
                                Catch ex As Exception
                                    LogError(ex.Message, "Error in inspector " & i.ToString)
                                End Try
                            Next
                        End With
                    Catch ex As Exception
                        LogError(ex.Message, "Get inspectors")
                    End Try
                End If
            Else
                LogMessage("Inspector was started from outside Outlook")
            End If

            ' DatabaseController.DBE runs only when UseDB is set; either way UseDB is copied as
            ' text, 'True' or 'False', to the ColDBRef user setting.
            If LanReg.REG.UseDB Then DatabaseController.DBE()
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.FileOpen_USER_SETTINGS, "ColDBRef", LanReg.REG.UseDB.ToString)

            Dim startTimer As Boolean = False
            If Cnt > 0 Then
                ' Auto-archive settings are read only when an explorer exists and AutoArchive is
                ' 'true' in any letter case; otherwise startTimer stays False and AARunAgain keeps
                ' its earlier value.
                If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AutoArchive", "").ToLower = "true" Then
                    ' GetAASettings needs at least two characters. A first character of '1' starts the
                    ' timer, and the second character sets AARunAgain. A shorter value throws, and the
                    ' outer handler skips the rest of OnStartup.
                    If AutoArchive.GetAASettings.Substring(0, 1) = "1" Then
                        startTimer = True
                    End If
                    AARunAgain = (AutoArchive.GetAASettings.Substring(1, 1) = "1")
                End If
            End If

            M2FLib.SetResiliencyEtc()
            LogMessage("Resiliency Etc set.")
            ' InitMeta builds the metadata with copy style Copy; RunInteractorNET gets it with
            ' OnlyInitialize only when an explorer exists. FixRibbonCaption runs either way and
            ' uses up one of its limited attempts.
            Dim meta As mcInterface.FCMeta = ManyToFile.InitMeta(False, CopyStyle.Copy)
            If Cnt > 0 Then InteropForms.RunInteractorNET(meta, False, OnlyInitialize:=True)
            FixRibbonCaption()

            ' Uses the same CommandBars filter as the count above, so each explorer counted in Cnt
            ' gets a wrapper through AddExplorer.
            For i As Integer = 1 To AddIn.Application.Explorers.Count
                If AddIn.Application.Explorers(i).CommandBars IsNot Nothing Then
                    LogMessage("Adding explorer no. " & i.ToString)
                    AddExplorer(AddIn.Application.Explorers(i))
                End If
            Next

            ' Keeps only the major part of the version string: '16.0.0.1234' becomes '16'. A
            ' version with no dot, or one starting with a dot, is not stored.
            Dim olVersion As String = AddIn.Application.Version
            Dim dotPosition As Integer = olVersion.IndexOf(".")
            If dotPosition > 0 Then
                olVersion = olVersion.Substring(0, dotPosition)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.FileOpen_SETTINGS, "OLVersion", olVersion)
            End If

            ' The auto-archive timer is flagged only on the explorer wrapper at index 0, and only
            ' when at least one wrapper exists; AATimerOn is set with it.
            If startTimer = True Then
                If AddIn.GetOLActiveIExplorers(False).Count > 0 Then
                    AddIn.GetOLActiveIExplorers(False)(0).TimerStarted = True
                    AATimerOn = True
                End If
            End If
            If x0761 Then
                MsgBox(LanReg.LAN().ResString(52, ILang.ResStringType.RSConstants, Split(vbCrLf & "%&^" & vbCrLf & vbCrLf, "%&^")), MsgBoxStyle.Information, "MailToFile")
            End If
            LogValue("x0805", x0805)

            ' pINIFile holds the full path of the INI file in the add-in's base folder only when
            ' that file exists; otherwise it is set to an empty string.
            pINIFile = GoodPath(System.AppDomain.CurrentDomain.BaseDirectory, True) & "mailtofile.ini"
            Dim iniExists As Boolean = File.Exists(pINIFile)
            If iniExists = False Then pINIFile = ""
            LogMessage("mailtofile.ini " & IIf(iniExists, "IS", "is NOT") & " present")

            SaveProcedures.MoveAllFromTempToDestination()
            LogValue("DirectSend", pDirectSend.ToString)
        Catch ex As Exception
            LogError(ex.Message, "OnStartup (user message)")
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <remarks>Check start Explorer</remarks>
    Friend Sub x0275()
        'ONSTARTUP
        Try
            ' DaysTillExp (default 7) must be numeric: CInt throws otherwise, and the outer Catch
            ' logs the error and skips every later step of this method.
            Dim daysTillExp As Integer = CInt(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "DaysTillExp", "7"))
            ' Stops with a system message, registering nothing, when AddIn.Application is not of
            ' the Outlook application class.
            If AddIn.Application.Class <> OlObjectClass.olApplication Then
                LogError("x0275: Class is not Outlook", "")
                MsgBox("Systemerror JU 1784: The add-in was started, but no reference to Outlook was supplied!")
                Exit Sub
            End If

            LogMethod("x0275")
            LanReg.LAN().DetermineLanguage()

            'Tell the user the license is about to expire
            If M2FLib.LicenseHasEndDate = True Then
                ' daysLeft counts whole days from now to the licence end date. With DaysTillExp 7:
                ' daysLeft 7, 5 or 0 shows message 44; -3 shows message 21; -7 and 8 show nothing,
                ' because the lower bound is strict and the upper bound inclusive.
                Dim daysLeft As Long = DateAndTime.DateDiff(DateInterval.Day, Now, LicenseExpiryDate())
                Dim expiryText As String = LicenseExpiryDate().ToString("d MMMM yyyy", New System.Globalization.CultureInfo(LanguageModule.LanguageUICode))
                If daysLeft > daysTillExp * -1 And daysLeft < 0 Then
                    MsgBox(LanReg.LAN().ResString(21, ILang.ResStringType.RSMsgBoxes, expiryText), MsgBoxStyle.Information, "MailToFile")
                ElseIf daysLeft <= daysTillExp And daysLeft >= 0 Then
                    MsgBox(LanReg.LAN().ResString(44, ILang.ResStringType.RSMsgBoxes, expiryText), MsgBoxStyle.Information, "MailToFile")
                End If
            End If

            Dim configKey As String = LanReg.REG.ConfigKey
            If configKey <> "" Then
                ' Whether a stored ConfigKey survives depends on the licence value. For 131072 it
                ' is always kept. For 4 it is deleted only when it equals LicenseString(131072).
                ' For 2 it is deleted when it equals LicenseString(131072) or LicenseString(4).
                ' For any other licence it is always deleted. An empty ConfigKey skips all of
                ' this.
                Select Case M2FLib.MailToFileLicense
                    Case 131072
                    Case 4
                        If configKey <> LanReg.REG.LicenseString(131072) Then
                        Else
                            INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ConfigKey")
                        End If
                    Case 2
                        If configKey = LanReg.REG.LicenseString(131072) Then
                            INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ConfigKey")
                        End If
                        If configKey <> LanReg.REG.LicenseString(4) Then
                        Else
                            INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ConfigKey")
                        End If
                    Case Else
                        INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ConfigKey")
                End Select
            End If

            ' Register_Event_Handlers registers the temp folder only when the Outbox holds items.
            ' The block right below registers it whenever ActionOnSend is on and an explorer
            ' exists. A second call costs little, because Register_M2FTemp returns at once when
            ' pM2FTempRegistered is True.
            Register_Event_Handlers()

            If LanReg.REG.ActionOnSend And AddIn.GetOLExplorers(False).Count > 0 Then
                ' Register_M2FTemp returns True at once in direct-send mode, and
                ' Register_SentItems_Folder does work only in that mode, so the sent-items source
                ' is registered only when pDirectSend is True.
                If Register_M2FTemp(False) Then
                    Register_SentItems_Folder()
                    RegisterM2F_SavedItems()
                End If
            End If

            LogMessage("MailToFile is geladen")
            LogAddIns()
            Try
                Const settingKey = "x0340"
                Dim reader As New ReadFolder
                ' Setting x0340 (default 3) selects the folder ReadFolder returns. A non-numeric
                ' value throws in CInt and leaves pOneDriveFolder unchanged, but only this inner
                ' block is skipped.
                Dim oneDriveSetting As Integer = CInt(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, settingKey, "3"))
                LogValue(settingKey, oneDriveSetting.ToString)
                pOneDriveFolder = reader.getOneDriveFolderPath(oneDriveSetting)
                LogValue("OneDriveFolder", pOneDriveFolder)
            Catch ex As Exception
                LogError(ex.Message, "ReadFolder class error")
            End Try
            Try
                ' FlexCentralDB is True only for the text 'true' in any letter case;
                ' FlexDBConfigFile is copied as is and is empty when unset.
                pFlexCentralDB = (INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "FlexCentralDB", "").ToLower = "true")
                LogValue("FlexCentralDB", pFlexCentralDB.ToString)
                pFlexDBConfigFile = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "FlexDBConfigFile", "")
                LogValue("FlexDBConfigFile", pFlexDBConfigFile)
            Catch ex As Exception
                LogError(ex.Message, "FlexCentralDB error")
            End Try

            ' The configured root folders and the shortcut folder from the registry wrapper are
            ' collected into one list and checked together by CheckDrives.
            Dim driveList As List(Of String) = LocalNetwork.DriveList(LanReg.REG.RootKlPr, LanReg.REG.RootCorr, LanReg.REG.RootFldr, LanReg.REG.ShortcutFolder)
            LocalNetwork.CheckDrives(driveList)

            If LanReg.REG IsNot Nothing Then
                pSaveAsXml = SaveAsXml()
                LogMessage("SaveAsXml = " & pSaveAsXml.ToString)
                ' SaveAsXml is refused when GetOLVersionShort() is 9 or lower: the user sees
                ' message 93 and pSaveAsXml is forced back to False for this session.
                If pSaveAsXml AndAlso GetOLVersionShort() <= 9 Then
                    MsgBox(LanReg.LAN().ResString(93, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "MailToFile")
                    pSaveAsXml = False
                    LogMessage("SaveAsXml = " & pSaveAsXml.ToString & " na usermessage")
                End If
            Else
                LogError("REG Is Nothing", "")
            End If

            If pIxtetro Then
                Dim saveUnreadKey As String = "SaveUnread"
                If INIRegistryLib.M2FRegSetting(saveUnreadKey) = True Then
                    ' EventTime (default 100) is read only when pIxtetro and the SaveUnread
                    ' setting are both on; otherwise it keeps its earlier value.
                    EventTime = CInt(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "EventTime", "100"))
                    LogValue("EventTime", EventTime.ToString)
                End If
            End If

            ' Everything from here on needs an explorer. Without one, temp folder items stay where
            ' they are, and DisableInlineReplies and HideTryNewOutlook are not called.
            If AddIn.GetOLExplorers(False).Count = 0 Then Exit Sub
            M2FLib.DisableInlineReplies()
            M2FLib.HideTryNewOutlook()

            Dim tempFolder As MAPIFolder
            pTmpSaveDir = M2FMetaCollect.GetTmpSavedir
            tempFolder = AddIn.GetOLMailTempFolder(False, Nothing)
            ' Items left in the temp folder by an earlier session are processed in a single pass
            ' (Repeat False).
            FileTempFolderItems(tempFolder, False, False)
            ' The user is then told what remains. DeleteItems stays False, so nothing is deleted at
            ' startup.
            CheckTempFolder(AddIn.GetOLMailTempFolder(False, Nothing), True)
            tempFolder = AddIn.GetOLMailTempFolder(False, Nothing)
            ' CheckReg_EmailInfo only logs whether the freshly fetched temp folder still holds
            ' items.
            CheckReg_EmailInfo(tempFolder)

        Catch ex As Exception
            ' The HResult is logged with the message; Finally writes the end trace on every path,
            ' including the early exits.
            LogError("x0275 error: " & ex.Message, ex.HResult)
        Finally
            LogMethod("x0275", False)
        End Try
    End Sub

    ''' <remarks>Close stuff</remarks>
    Friend Sub OnShutdown()
        Try
            ' The start trace is written only when a Logger exists. CloseOutlook then releases the
            ' add-in's objects and StopLogging runs last. Any exception is swallowed, so shutdown
            ' never shows a message.
            If Logger IsNot Nothing Then LogMethod("OnShutdown", True)

            'ONDISCONNECTION
            CloseOutlook()

            StopLogging("OnShutdown")
        Catch ex As Exception
            'Pas wel op met de aanpassing om bij close te loggen.
            'Als hierna gelogd (en geflusht) moet worden, moeten ook netwerkbestanden nog gesloten
            'worden. Als netwerkverbinding in deze fase niet meer te gebruiken is, is er een
            'probleem, wat niet gevonden kan/zal worden.
        End Try
    End Sub

    ''' <remarks>Initialize the statusscreen</remarks>
    Private Sub InitializeStatusScreen()
        Try
            StScr.Initialize()
        Catch ex As Exception
            LogError(ex.Message, "x0279 > StatusScreen.Initialize")
        End Try
    End Sub

    ''' <remarks>Close the statusscreen</remarks>
    Private Sub CloseStatusScreen()
        DestroyStScr()
    End Sub

    ''' <summary>
    ''' Checks the Outbox of the default store. When it is missing, the method only logs and exits.
    ''' When it holds items, and ActionOnSend is on with an explorer open, the temp folder and
    ''' sent-items sources are registered in the same order x0275 uses.
    ''' </summary>
    Private Sub Register_Event_Handlers()
        Try
            LogMethod("Register_Event_Handlers")
            If GetMAPIDefaultFolder(OlDefaultFolders.olFolderOutbox) Is Nothing Then
                LogError("GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderOutbox) Is Nothing !!", "")
                Exit Sub
            End If

            If GetMAPIDefaultFolder(OlDefaultFolders.olFolderOutbox).Items.Count > 0 Then
                LogMessage("Outbox.Items.Count>0")
                If LanReg.REG.ActionOnSend And AddIn.GetOLExplorers(False).Count > 0 Then
                    If Register_M2FTemp(False) Then
                        Register_SentItems_Folder()
                        RegisterM2F_SavedItems()
                    End If
                End If
            Else
                LogMessage("Outbox.Items.Count=0")
            End If
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            ' Runs in Finally, so GetOLInspectors(False, True) is called even after the early exit
            ' for a missing Outbox or after an exception.
            AddIn.GetOLInspectors(False, True)
            LogMethod("Register_Event_Handlers", False)
        End Try
    End Sub

    ''' <summary>
    ''' Gets the temp folder from AllocFolder2 under the Drafts folder of pM2FDefaultStoreID, stores
    ''' it through GetOLMailTempFolder and hands its Items to GetOLMailToArchiveItems. Returns True
    ''' when the folder is registered or already registered, in direct-send mode, or when no
    ''' explorer exists. Returns False when the folder cannot be allocated or read back, or on an
    ''' exception; only then, and only if x0345 is True, message 27 is shown.
    ''' </summary>
    Friend Function Register_M2FTemp(ByVal x0345 As Boolean) As Boolean
        'ONSTARTUP
        Dim tempFolder As MAPIFolder

        ' flow gathers one letter per step and is written with the end trace. 'abcD' means the
        ' folder could not be allocated, an uppercase G marks the exception path, and each '1' or
        ' '2' stands for one item subject logged or failed.
        Dim flow As String = "a"
        Try
            LogMethod("Register_M2FTemp")

            If pDirectSend Then
                Return True
            Else
                If pM2FTempRegistered Then Return True
            End If

            LogValue("x0345", x0345.ToString)
            ' With no explorer the function reports success without setting pM2FTempRegistered, so
            ' a later call tries again.
            If AddIn.GetOLExplorers(False).Count = 0 Then Return True
            flow += "b"

            tempFolder = AllocFolder2("MailToFile_temp", GetMAPIDefaultFolder(OlDefaultFolders.olFolderDrafts, pM2FDefaultStoreID))
            flow += "c"

            If tempFolder Is Nothing Then
                flow += "D"
                LogError("Folder MailToFile_temp not created", "Register_M2FTemp")
                Return False
            End If

            ' The folder is stored first and then read back; pM2FTempRegistered reflects the
            ' read-back value, not the local variable.
            AddIn.GetOLMailTempFolder(False, tempFolder)
            flow += "e"

            pM2FTempRegistered = AddIn.GetOLMailTempFolder(False) IsNot Nothing
            LogValue("pM2FTempRegistered", pM2FTempRegistered.ToString)

            If pM2FTempRegistered = False Then Return False

            flow += "f"
            ' The Items collection handed over here is the source of the ItemRemove event that
            ' OnArchiveItemRemove logs.
            AddIn.GetOLMailToArchiveItems(, AddIn.GetOLMailTempFolder.Items)
            flow += "g"

            LogValue("AddIn.GetOLMailTempFolder.FolderPath", AddIn.GetOLMailTempFolder.FolderPath)
            LogValue("x0644.Count", AddIn.GetOLMailToArchiveItems.Count)
            For i As Integer = 1 To AddIn.GetOLMailToArchiveItems.Count
                Try
                    flow += "1"
                    LogValue("OLMailToArchiveItem(" & i.ToString & ").Subject", AddIn.GetOLMailToArchiveItems.Item(i).Subject)
                Catch ex As Exception
                    flow += "2"
                End Try
            Next
            flow += "f"
            Return True
        Catch ex As Exception
            flow += "G"
            If x0345 Then
                flow += "H"
                MsgBox(LanReg.LAN().ResString(27, ILang.ResStringType.RSCommon), MsgBoxStyle.Exclamation, "MailToFile")
                LogMessage("User message:  " & LanReg.LAN().ResString(27, ILang.ResStringType.RSCommon))
            End If
            LogError(ex.Message, "")
            Return False
        Finally
            LogMethod("Register_M2FTemp (" & flow & ")", False)
        End Try
    End Function

    Friend Function RegisterM2F_SavedItems() As Boolean  'Deze specifieke routine doet voor MailToFile niets !
        Return True
    End Function

    Friend Sub Register_SentItems_Folder(Optional ByVal varStoreID As String = "")
        Try
            'ONSTARTUP
            If pDirectSend = False Then Exit Sub
            ' Does nothing unless pDirectSend is True. Without a StoreID, the store of the active
            ' explorer's current folder is used, so which Sent Items folder is registered depends
            ' on the folder open at the time. Its Items collection is handed to GetOLSentItems;
            ' any failure is only logged.
            If varStoreID = "" Then varStoreID = AddIn.Application.ActiveExplorer.CurrentFolder.StoreID

            Dim sentFolder As MAPIFolder = GetMAPIDefaultFolder(OlDefaultFolders.olFolderSentMail, varStoreID)
            AddIn.GetOLSentItems(, sentFolder.Items)
            LogValue("Registered SentItems folder", sentFolder.FolderPath)
        Catch ex As Exception
            LogError(ex.Message, "Register_SentItems_Folder")
        End Try
    End Sub

    ''' <summary>
    ''' Hands each item in Folder to FileTempItem, highest index first, and repeats passes while Repeat is
    ''' True.
    ''' </summary>
    Friend Sub FileTempFolderItems(ByRef Folder As MAPIFolder, Optional Repeat As Boolean = False, Optional WithPropertyUpdates As Boolean = True, Optional ByVal SlowDown As Boolean = False)
        Dim currentItem As Object = Nothing
        Try
            LogMethod("FileTempFolderItems")

            If Folder Is Nothing Then
                LogMessage("No folder present to process", CLogger.LogCommandType.ValueTrace_Command)
                Exit Sub
            End If

            Dim loopCount As Int32 = 1
            Dim itemCount As Integer
            Dim processedIDs As New List(Of String)
            Dim entryID As String

            Do
                itemCount = Folder.Items.Count
                LogValue("Loop " & loopCount.ToString & " - FileTempFolderItems->Folder.Items.Count", itemCount.ToString)

                ' Walks the items from last to first because FileTempItem may remove an item from the
                ' folder, and that would shift the indexes of the items after it.
                For i As Int32 = itemCount To 1 Step -1
                    currentItem = Folder.Items(i)
                    entryID = TryCast(currentItem, MailItem).EntryID

                    ' processedIDs lasts across all passes, so each EntryID reaches FileTempItem at most
                    ' once per call. When an item already seen is the only one left in the folder,
                    ' another pass cannot change anything, so processing ends.
                    If processedIDs.Contains(entryID) Then
                        If itemCount <> 1 Then Continue For
                        Repeat = False
                        Exit For
                    Else
                        processedIDs.Add(entryID)
                    End If

                    ' ArchiveID -1 is passed, but FileTempItem replaces it with the ID read from
                    ' the item; the RemoveFromOL output is not requested here.
                    FileTempItem(currentItem, WithPropertyUpdates, SlowDown, ArchiveID:=-1)
                Next
                ' A pass with Repeat False, or one that found the folder empty, ends the loop.
                ' Otherwise the pass count rises and is compared with MaxProcess (default 10):
                ' after pass 10 loopCount becomes 11 and processing stops, so at most 10 passes
                ' run.
                If Repeat = False OrElse itemCount <= 0 Then Exit Do
                loopCount += 1
            Loop While loopCount <= CInt(LanReg.REG.RegINIValue(IReg.RegKey.Settings, "MaxProcess", "10"))

        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            If currentItem IsNot Nothing Then currentItem = Nothing
            LogMethod("FileTempFolderItems", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the item is an email, InReg accepts its archive ID, a wrapper can be
    ''' built, an ID exists for it and FCBewaar.Phase4 succeeds. RemoveFromOL is an output: it gets
    ''' the wrapper's RemoveFromOL after Phase4 on both the success and the failure path. Any
    ''' exception is logged and gives False.
    ''' </summary>
    Friend Function FileTempItem(ByRef Item As Object, Optional WithPropertyUpdates As Boolean = True, Optional SlowDown As Boolean = False, Optional ByRef RemoveFromOL As Boolean = False, Optional ByVal ArchiveID As Int32 = -1) As Boolean
        'ONMESSAGE
        Dim result As Boolean
        Dim mail As M2F_Mail

        Try
            LogMethod("FileTempItem")

            result = True
            If IsEmail(Item) = False Then
                LogValue("IsEmail(Item)", "False")
                Return False
            End If
            LogValue("IsEmail(Item)", "True")

            If SlowDown Then
                System.Windows.Forms.Application.DoEvents()
                ' Waits SlowdownTime milliseconds (default 1000) between two DoEvents calls, and
                ' only when SlowDown is set.
                Threading.Thread.Sleep(CLng(LanReg.REG.RegINIValue(IReg.RegKey.Settings, "SlowdownTime", "1000")))
                System.Windows.Forms.Application.DoEvents()
                LogMessage("After SlowDown")
            End If

            ' The ArchiveID parameter is replaced here by the ID read from the item, so the value
            ' passed by callers has no effect.
            ArchiveID = OLMail_getID(Item)

            LogValue("ArchiveID", ArchiveID.ToString)
            LogValue("OLMail_getID(Item)", ArchiveID.ToString)

            ' An ID that InReg rejects is not treated as an error: result becomes False and the
            ' function returns normally after logging.
            If InReg(ArchiveID) Then
                LogValue("InReg(OLMail_getID(Item))", "True")
                mail = New M2F_Mail
                If mail.Make(Item, False, True) = False Then
                    LogMessage("Creating m2f-Item failed!")
                    Return False
                End If

                ' When the item carries no ID, FindArchiveIDInRegistry looks for a registry entry
                ' with the same subject and receivers, and addID attaches whatever it returns, -1
                ' when nothing matches. existsID then decides whether processing goes on.
                If OLMail_existsID(Item) = False Then
                    LogMessage("OLMail_existsID(Item) = False --> Search Registry")
                    ArchiveID = FindArchiveIDInRegistry(mail)
                    LogValue("ArchiveID", ArchiveID.ToString)
                    addID(mail, ArchiveID)
                End If

                If existsID(mail) Then
                    LogValue("OLMail_existsID(Item)", "True")
                    LogValue("getID(x0362)", getID(mail).ToString)

                    Dim itemToEnd As Boolean
                    itemToEnd = False
                    ' Phase4 gets the wrapper and may set itemToEnd. On failure the wrapper's
                    ' RemoveFromOL is still passed back and DoEvents runs before False is
                    ' returned.
                    If FCBewaar.Phase4(mail, WithPropertyUpdates, itemToEnd) Then
                        If itemToEnd Then RemoveFromOL = True
                    Else
                        RemoveFromOL = mail.RemoveFromOL
                        mail = Nothing
                        System.Windows.Forms.Application.DoEvents()
                        Return False
                    End If
                    RemoveFromOL = mail.RemoveFromOL
                    mail = Nothing
                Else
                    LogMessage("--> (OLMail_)existsID = FALSE!")
                    Return False
                End If
            Else
                LogValue("InReg(OLMail_getID(Item))", "False")
                LogMessage("[Object not found in Registry. Made by other (Exchange) user using same account?]")
                result = False
            End If

            Return result

        Catch ex As Exception
            LogError(ex.Message, "")
            Return False
        Finally
            LogMethod("FileTempItem", False)
        End Try
    End Function

    ''' <remarks>Reports items left in the temp folder and deletes them when DeleteItems is set</remarks>
    Friend Function CheckTempFolder(ByVal Folder As MAPIFolder, Optional Melding As Boolean = False, Optional DeleteItems As Boolean = False) As Boolean
        'ONCLOSE
        'ONQUITTING
        Try
            LogMethod("CheckTempFolder")
            ' A missing or empty folder counts as success. Otherwise the message gives the count
            ' (resource 38 for one item, 39 with the count for several) plus the Sent Items and
            ' temp folder names. It is shown only when Melding is True. Items are deleted only
            ' when DeleteItems is True, from the last index down, and a failed delete is ignored.
            ' False is returned only on an exception.
            If Folder Is Nothing Then Return True

            Dim itemCount As Integer = Folder.Items.Count
            LogValue("Number of items in M2F_Temp folder", itemCount.ToString)
            If itemCount = 0 Then Return True

            Dim sentFolder As MAPIFolder = GetMAPIDefaultFolder(OlDefaultFolders.olFolderSentMail)
            Dim MessageText As String = IIf(itemCount = 1, LanReg.LAN().ResString(38, ILang.ResStringType.RSMsgBoxes), LanReg.LAN().ResString(39, ILang.ResStringType.RSMsgBoxes, itemCount))
            MessageText = MessageText & vbCrLf & LanReg.LAN().ResString(71, ILang.ResStringType.RSMsgBoxes, sentFolder.Name & "\" & Folder.Name)
            sentFolder = Nothing
            If Melding Then
                MsgBox(MessageText, MsgBoxStyle.OkOnly, "MailToFile")
                LogMessage("The user got a message about items in the temp folder!")
            End If
            If DeleteItems Then
                For i As Int32 = itemCount To 1 Step -1
                    Try
                        Folder.Items(i).delete()
                    Catch ex As Exception
                    End Try
                Next
            End If
            Return True
        Catch ex As Exception
            LogError(ex.Message, "")
            Return False
        Finally
            LogMethod("CheckTempFolder", False)
        End Try
    End Function

    ''' <summary>
    ''' Only logs: that ActionOnSend is off, that the folder is missing, or whether it holds items.
    ''' It changes no state.
    ''' </summary>
    Private Sub CheckReg_EmailInfo(ByRef x0388 As MAPIFolder)
        Try
            LogMethod("CheckReg_EmailInfo")
            If LanReg.REG.ActionOnSend Then
                If x0388 IsNot Nothing Then
                    If x0388.Items.Count > 0 Then
                        LogMessage("Er staan mailitems in de Temp-folder!")
                    Else
                        LogMessage("Er staan GEEN mailitems in de Temp-folder!")
                    End If
                Else
                    LogMessage("Me.x0388 Is Nothing")
                End If
            Else
                LogMessage("ActionOnSend=False")
            End If
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("CheckReg_EmailInfo", False)
        End Try
    End Sub

    ''' <summary>
    ''' Teardown order: pending saved messages are checked while the objects still exist; then all
    ''' inspectors are closed with olSave; then the wrapper lists and add-in objects are released;
    ''' last, the main add-in object is unregistered. Risky steps have their own Try, so one failure
    ''' does not stop the later ones.
    ''' </summary>
    Friend Sub CloseOutlook()
        'ONDISCONNECTION
        Try
            LogMethod("CloseOutlook")

            SaveProcedures.CheckSavedMsgs()
            Legacy.SetDirDateTime("2")
            ' When a filing was still marked busy at shutdown, SetCheckDebugMode runs and the
            ' event is logged.
            If pMailToFileBusy Then
                LogMessage("MailToFileBusy = True")
                SetCheckDebugMode()
                LogMessage("Ready")
            End If

            Try
                CloseAllInspectors(OlInspectorClose.olSave)
            Catch ex As Exception
            End Try
            Try
                AddIn.GetOLActiveIInspectors(True)
            Catch ex As Exception
            End Try
            DestroyAddInObjects()
            DestroyOVC()
            Try
                AddIn.GetOLExplorers(True)
            Catch ex As Exception
            End Try

            LogMessage("unregister mainaddinn.")
            Try
                Logged_Unregister_Object(AddIn, "Main AddIn")
                LogMessage("ready unregistering mainaddinn.")
            Catch ex As Exception
                LogError("error unregistering mainaddinn", "")
            End Try

        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("CloseOutlook", False)
        End Try
    End Sub

    ''' <summary>
    ''' Walks Inspectors from the last index down, because a closed inspector leaves the collection
    ''' and would shift the indexes not yet visited. A failing Close is ignored and the loop goes
    ''' on.
    ''' </summary>
    Private Sub CloseAllInspectors(closeMode As OlInspectorClose)
        Try
            LogMethod("x0285")
            If AddIn Is Nothing Then Exit Sub
            'ONQUITTING
            For i As Int32 = AddIn.Application.Inspectors.Count To 1 Step -1
                LogMessage("Closing inspector (nr " & i & ") " & AddIn.Application.Inspectors(i).Caption)
                Try
                    AddIn.Application.Inspectors(i).Close(closeMode)
                Catch
                End Try
            Next
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("x0285", False)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves a backslash path whose first segment must match inboxName or sentMailName as a Like
    ''' pattern; the walk starts at the default Inbox or Sent Items folder. Each later segment goes
    ''' to AllocFolder under the folder found so far. With inboxName 'Inbox', the path
    ''' 'Inbox\Projects\A' starts at the Inbox, then calls AllocFolder for 'Projects', then for 'A'.
    ''' A path with no backslash, or a first segment that matches neither name, gives Nothing.
    ''' </summary>
    Private Function FindFolderByPath(ByVal folderPath As String, ByVal inboxName As String, sentMailName As String) As MAPIFolder
        'folderPath = Pad, inboxName = Naam Inbox in default Outlook taal, sentMailName = Idem Sent Mail
        Try
            Dim folder As MAPIFolder = Nothing, separatorPosition As Int32

            separatorPosition = InStr(folderPath, "\")
            If separatorPosition = 0 Then Return Nothing
            Dim folderName As String = Left(folderPath, separatorPosition - 1)

            If folderName Like inboxName Then
                folder = GetMAPIDefaultFolder(OlDefaultFolders.olFolderInbox)
            ElseIf folderName Like sentMailName Then
                folder = GetMAPIDefaultFolder(OlDefaultFolders.olFolderSentMail)
            Else
                Return Nothing
            End If
            If folder Is Nothing Then
                LogError("Basis Outlook folder object '" & folderName & "' kon niet aangemaakt worden!", "")
                Return Nothing
            End If
            Do While separatorPosition > 0
                folderPath = Mid(folderPath, separatorPosition + 1)
                separatorPosition = InStr(folderPath, "\")
                If separatorPosition = 0 Then
                    folderName = folderPath
                Else
                    folderName = Left(folderPath, separatorPosition - 1)
                End If
                folder = AllocFolder(folderName, folder, False)
            Loop

            Return folder
        Catch ex As Exception
            LogError(ex.Message, "x0256")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Depth-first search by Like pattern: the parent is tested first, then each child in order,
    ''' with each child's subtree searched before the next child. Returns the first match, or
    ''' Nothing when none matches or an error is logged.
    ''' </summary>
    Private Function FindSubFolder(ByVal folderName As String, ByVal parentFolder As MAPIFolder) As MAPIFolder
        Dim subFolder As MAPIFolder = Nothing
        Try
            If parentFolder.Name Like folderName Then Return parentFolder
            For i As Long = 1 To parentFolder.Folders.Count
                subFolder = parentFolder.Folders(i)
                If subFolder.Name Like folderName Then Return subFolder
                subFolder = FindSubFolder(folderName, subFolder)
                If subFolder IsNot Nothing Then Return subFolder
            Next
            Return Nothing
        Catch ex As Exception
            LogError(ex.Message, "x0257")
            Return Nothing
        Finally
            subFolder = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Scans the registry entries from counter EmailCounter down to 0, so the highest-numbered
    ''' match wins; an entry equal to StrRegDefReply() counts as absent. A match needs FileTitle
    ''' followed by FileRef to match the mail's subject, and the receiver names to match in order.
    ''' The subject is the Like pattern, so * or ? in it act as wildcards. On a match, the counter
    ''' and the current time are written as user properties and the counter is returned; otherwise
    ''' -1.
    ''' </summary>
    Private Function FindArchiveIDInRegistry(ByRef mail As M2F_Mail) As Long
        Try
            LogMethod("x0258")
            Dim senderAddress As String = mail.MySenderAddress()
            Dim senderName As String = mail.MySenderName()

            Dim saveInfo As M2F_Mail.SaveInformation
            Dim subject As String = mail.MySubject()

            Dim receivers As List(Of String) = OntvangersEMailWeergaveList(mail, EmailBewerkingen.EMailWeergave.Naam, True, False, False)
            Dim setting As String
            Dim subjectMatches As Boolean, receiversMatch As Boolean, fileText As String

            LogValue("REG.EmailCounter", LanReg.REG.EmailCounter)
            LogValue("x0411", subject)
            For counter As Long = LanReg.REG.EmailCounter To 0 Step -1
                setting = LanReg.REG.GetUserSetting(LanReg.REG.StrRegAppName, LanReg.REG.StrRegInfoSection, CStr(counter), StrRegDefReply())
                If setting = StrRegDefReply() Then Continue For
                saveInfo = Str2SaveInformation(setting)
                fileText = saveInfo.Data.FileTitle & saveInfo.Data.FileRef
                LogValue("x0415", fileText)
                LogValue("x0408.Data.Receivers(0)", saveInfo.Data.Receivers(0))
                subjectMatches = fileText Like subject

                receiversMatch = AddInCode.ReceiversMatch(saveInfo.Data.Receivers, receivers)
                LogValue("x0413", subjectMatches)
                LogValue("x0414", receiversMatch)
                If subjectMatches And receiversMatch Then
                    mail.UserProperties.Add(UserPropsModule.UserProp_ArchNr, Outlook.OlUserPropertyType.olNumber)
                    mail.UserProperties.Item(UserPropsModule.UserProp_ArchNr).Value = counter
                    mail.UserProperties.Add(DateString, Outlook.OlUserPropertyType.olDateTime)
                    mail.UserProperties.Item(DateString).Value = Now
                    Return counter
                End If
            Next
            Return -1
        Catch ex As Exception
            LogError(ex.Message, "")
            Return -1
        Finally
            LogMethod("x0258", False)
        End Try
    End Function

    Private Sub DestroyAddInObjects()
        ' flow reaches the log only when an exception gets to the outer Catch. By then it also
        ' shows which inner groups failed: for example 'abce1Yf' means DestroyRDO_S threw after
        ' PropReaderDestroy succeeded. Each group has its own Try, so later releases still run.
        Dim flow As String = "a"
        Try
            Try
                AddIn.GetOLInspectors(True)
            Catch ex As Exception
            End Try
            flow += "b"

            pM2FDefaultStoreSavedItemsFolder = Nothing

            AddIn.GetOLMailTempFolder(True)
            flow += "c"

            Try
                ClearTheHandles()
            Catch ex As Exception
            End Try

            flow += "e"
            Try
                DSO21Properties.PropReaderDestroy()
                flow += "1"
                DestroyRDO_S()
            Catch ex As Exception
                flow += "Y"
            End Try
            flow += "f"
            Try
                DestroySScr()
                DestroyStScr()
                flow += "g"
                DestroyLanReg()
            Catch ex As Exception
                flow += "Z"
            End Try
            Try
                DestroyExtLicense()
            Catch ex As Exception
                flow += "0"
            End Try
            Try
                DestroyExtShell()
            Catch ex As Exception
                flow += "1"
            End Try

            flow += "h"

            AddIn.GetOLMailToArchiveItems(True)
            AddIn.GetOLSentItems(True)
        Catch ex As Exception
            LogError(ex.Message, "x0286 (" & flow & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Array overload: both arrays must span the same UBound - LBound. offset lines up different
    ''' lower bounds: Recv1 0..2 against receivers 1..3 gives offset 1, so Recv1(0) is compared with
    ''' receivers(1). Comparison ignores case. An error jumps to the handler, which logs, and the
    ''' function returns its default False.
    ''' </summary>
    Private Function ReceiversMatch(ByVal Recv1 As String(), ByVal receivers As String()) As Boolean
        Select Case UBound(Recv1) - LBound(Recv1)
            Case UBound(receivers) - LBound(receivers)
                'Ga door
            Case Else
                Return False
        End Select
        On Error GoTo ErrorHandler
        Dim offset As Integer = LBound(receivers) - LBound(Recv1)
        For i As Integer = LBound(Recv1) To UBound(Recv1)
            If StrComp(Recv1(i), receivers(i + offset), CompareMethod.Text) <> 0 Then Return False
        Next
        Return True
ErrorHandler:
        LogError("x0259: " & Err.Description, Err.Number)
    End Function

    ''' <summary>
    ''' List overload: the array length must equal the list count, and elements are compared in
    ''' order, ignoring case, with Recv1 read from its lower bound and the list from index 0.
    ''' Example: {'Sales','Support'} matches a list 'sales','SUPPORT' but not 'Support','Sales'.
    ''' </summary>
    Private Function ReceiversMatch(ByVal Recv1 As String(), ByVal receivers As List(Of String)) As Boolean
        Try
            If UBound(Recv1) - LBound(Recv1) + 1 <> receivers.Count Then Return False
            Dim listIndex As Int32 = 0

            For i As Integer = LBound(Recv1) To UBound(Recv1)
                If i > receivers.Count - 1 Then Return False
                If StrComp(Recv1(i), receivers(listIndex), CompareMethod.Text) <> 0 Then Return False
                listIndex += 1
            Next
            Return True
        Catch ex As Exception
            LogError(ex.Message, "x0259")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Wraps a new explorer in an ExplorerWrapper. The list is searched from the last index down,
    ''' and the first slot marked RemoveThis found is reused; otherwise the wrapper is appended.
    ''' Either way ExplorerID is set to the wrapper's list index, and hWnd to the handle from
    ''' GetSafeExplorerHandle.
    ''' </summary>
    Friend Sub AddExplorer(NewExplorer As Outlook.Explorer)
        Dim flow As String = "a"
        Dim explorerInfo As ExplorerWrapper
        Try
            LogMethod("AddExplorer")
            If NewExplorer Is Nothing Then
                LogError("AddExplorer > NewExplorer Is Nothing", 345345)
                Exit Sub
            End If

            Dim freeIndex As Int32 = -1
            explorerInfo = New ExplorerWrapper
            explorerInfo.ThisExplorer = NewExplorer

            For i As Int32 = AddIn.GetOLActiveIExplorers(False).Count - 1 To 0 Step -1
                flow += "f"
                If AddIn.GetOLActiveIExplorers(False)(i) IsNot Nothing Then
                    flow += "g"
                    If AddIn.GetOLActiveIExplorers(False)(i).RemoveThis Then
                        flow += "h"
                        LogMessage("Explorer " & i.ToString & " will be replaced with new explorer")
                        AddIn.GetOLActiveIExplorers(False)(i) = Nothing
                        freeIndex = i
                        Exit For
                    End If
                End If
            Next
            If NewExplorer Is Nothing Then
                flow += "x"
            Else
                Dim explorerHandle As Integer = InteropForms.GetSafeExplorerHandle(NewExplorer)
                LogValue("x0422 (Safe)", explorerHandle.ToString)

                If freeIndex >= 0 Then
                    flow += "i"
                    AddIn.GetOLActiveIExplorers(False)(freeIndex) = explorerInfo
                    AddIn.GetOLActiveIExplorers(False)(freeIndex).ExplorerID = freeIndex
                    AddIn.GetOLActiveIExplorers(False)(freeIndex).hWnd = explorerHandle
                Else
                    flow += "j"
                    AddIn.GetOLActiveIExplorers(False).Add(explorerInfo)
                    AddIn.GetOLActiveIExplorers(False)(AddIn.GetOLActiveIExplorers(False).Count - 1).ExplorerID = AddIn.GetOLActiveIExplorers(False).Count - 1
                    AddIn.GetOLActiveIExplorers(False)(AddIn.GetOLActiveIExplorers(False).Count - 1).hWnd = explorerHandle
                End If
                flow += "l"
            End If
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("AddExplorer (" & flow & ")", False)
        End Try
    End Sub

    ''' <remarks>Points the sent-message folder back to Sent Items when it is the temp folder</remarks>
    Public Sub RestoreSentFolder(Optional ByRef EMail As M2F_Mail = Nothing, Optional ByRef Item As Object = Nothing)
        Dim flow As String = "a"
        Try
            LogMethod("RestoreSentFolder")
            Dim sentFolderPath As String = ""
            ' The Sent Items path is read only for logging; if reading it fails, it stays empty
            ' and the reset below still runs.
            Try
                sentFolderPath = GetMAPIDefaultFolder(OlDefaultFolders.olFolderSentMail).FolderPath
                flow += "b"
            Catch ex As Exception
                flow += "C"
            End Try
            ' EMail takes precedence; Item is looked at only when EMail is Nothing. In both cases
            ' the save-sent folder is reset to the default Sent Items only when its EntryID equals
            ' the registered temp folder's. The EMail path also copies the result to
            ' ItemDefaultSaveSentMessageFolder.
            If EMail IsNot Nothing Then
                flow += "d"
                If EMail.SaveSentMessageFolder IsNot Nothing Then
                    flow += "e"
                    If MyCompareEntryIDs(EMail.SaveSentMessageFolder.EntryID, AddIn.GetOLMailTempFolder(False).EntryID) Then
                        flow += "f"
                        LogValue("De nieuwe SaveSentMessageFolder (1)", sentFolderPath)
                        EMail.SaveSentMessageFolder = GetMAPIDefaultFolder(OlDefaultFolders.olFolderSentMail)
                        EMail.ItemDefaultSaveSentMessageFolder = EMail.SaveSentMessageFolder
                        flow += "g"
                    End If
                End If
            Else
                If Item IsNot Nothing Then
                    flow += "h"
                    ' Item is late-bound, so an object without SaveSentMessageFolder throws here,
                    ' and the outer Catch logs it.
                    If MyCompareEntryIDs(Item.SaveSentMessageFolder.EntryID, AddIn.GetOLMailTempFolder(False).EntryID) Then
                        flow += "i"
                        LogValue("De nieuwe SaveSentMessageFolder (2)", sentFolderPath)
                        Try
                            flow += "1"
                            Item.SaveSentMessageFolder = GetMAPIDefaultFolder(OlDefaultFolders.olFolderSentMail)
                        Catch ex As Exception
                            flow += "2"
                        End Try
                        flow += "j"
                    End If
                End If
            End If
            flow += "k"
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("RestoreSentFolder (" & flow & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the Outlook item first unless DontSave is set. A failed save is logged and the wrapper is
    ''' still built. Returns Nothing when Make fails.
    ''' </summary>
    Friend Function Make_M2F_Mail(ByVal Item As Object, Optional DontSave As Boolean = False) As M2F_Mail
        Try
            If DontSave = False Then
                Try
                    Item.Save()
                Catch ex As Exception
                    LogError(ex.Message, "Save object before 'make new m2f_mail'")
                End Try
            End If

            ' DontSave is passed on to Make as well. The third Make argument is False here,
            ' whereas FileTempItem passes True.
            Dim mail As New M2F_Mail
            If mail.Make(Item, DontSave, False) = True Then
                Return mail
            End If
            Return Nothing
        Catch ex As Exception
            LogError(ex.Message, "Make_M2F_Mail")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Send hook whose result is used as Cancel. It returns False without filing in these cases:
    ''' licence 128 on Outlook above 12, ConfigKey equal to ConfigKeyValue2, no item, ManyToFile or
    ''' item-add running, inline sending when reading-pane compose is off, AutoArchive.AATimerOff
    ''' False, and meeting items. Under licence 4096 the last demo month does the same. Otherwise
    ''' the item's wrapper is found and M2FMain.Mail2File decides Cancel.
    ''' </summary>
    Friend Function OnItemSend(ByRef Item As Object) As Boolean
        ' tosAccepted is Static and keeps its value across sends. Nothing sets it back to False,
        ' so once True it stays True for the session.
        Static tosAccepted As Boolean
        Dim inspectorIndex As Integer
        Dim flow As String = "a", cancel As Boolean = False, hWnd As Int32 = 0, inspectorInfo As InspectorWrapper = Nothing
        ' pSkipSave is cleared at the start of each send, so an unsaved item is always saved here.
        ' At the end it is set again only in direct-send mode, where it suppresses the saves in
        ' x0302 until the next send.
        pSkipSave = False

        Try
            ' This first save is outside the main Try, so a failing save is logged and send
            ' handling still goes on.
            If Not Item.Saved Then
                If Not pSkipSave Then Item.Save()
            End If
        Catch ex As Exception
            LogError(ex.Message, "itemsend item save")
        End Try

        Try
            LogMethod("OnItemSend")
            LogValue("REG.ActionOnSend", LanReg.REG.ActionOnSend.ToString)
            ' m_ItemSendRunning and pMailToFileBusy are both cleared in Finally on every exit path.
            m_ItemSendRunning = True
            Dim subject As String = ""
            If M2FLib.MailToFileLicense = 128 AndAlso GetOLVersionShort() > 12 Then Return False
            flow += "0"
            If LanReg.REG.ConfigKey = LanReg.REG.ConfigKeyValue2 Then Return False
            flow += "b"
            If Item Is Nothing Then Return False
            flow += "c"
            ' pMailToFileBusy is set only after these early exits; Finally clears it on every path
            ' anyway.
            If pManyToFileRunning Or pItemAddRunning Then Return False
            Dim otherWindow As Boolean = False
            pMailToFileBusy = True

            flow += "d"

            Logger.TimerReset()
            flow += "e"

            Dim noUser32 As Boolean = False
            Try
                ' hWnd starts as the foreground window. When that window's title does not contain
                ' the subject, the handle is looked up by the inspector caption instead, and
                ' otherWindow records that the two differ. A window titled 'Draft - Report' with
                ' subject 'Report' keeps the foreground handle. An empty subject always counts as
                ' contained, because InStr returns 1 for it.
                hWnd = GetForegroundWindowHandle()
                LogValue("GetForegroundWindow", LogHandle(hWnd))
            Catch ex As Exception
                ' Without user32 (Mono) the window of the mail being sent stands for the foreground one.
                noUser32 = True : hWnd = InteropForms.GetSafeInspectorHandle(Item.GetInspector, False) : subject = Item.subject
            End Try
            flow += "f"
            If hWnd <> 0 And Not noUser32 Then
                flow += "g"
                Dim foregroundTitle As String = WindowTitle(hWnd)
                subject = Item.subject
                Dim foregroundHandle As Int32 = hWnd
                LogValue("WindowTitle(hWnd)", foregroundTitle)
                LogValue("Item.subject", subject)

                ' When reading-pane compose is off, or EnableCrash is 'true', a foreground title
                ' equal to the active explorer's caption (ignoring case) marks an inline send, and
                ' nothing is filed.
                If GetReadingPaneCompose() = False Or INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "EnableCrash", "").ToLower = "true" Then
                    flow += "h"
                    If StrComp(foregroundTitle, AddIn.Application.ActiveExplorer.Caption, CompareMethod.Text) = 0 Then
                        LogMessage("ReadingPaneCompose not enabled and also sending from inline mail > no mailtofile")
                        Return False
                    End If
                End If
                If InStr(1, foregroundTitle, subject) < 1 Then
                    flow += "i"
                    LogValue("hWnd (voor)", LogHandle(hWnd))
                    hWnd = GetWindowHandle(Item.GetInspector.Caption, False)
                    LogValue("hWnd (na)", LogHandle(hWnd))
                End If
                flow += "j"
                otherWindow = (hWnd <> foregroundHandle)
            End If
            flow += "k"
            LogValue("x0439", otherWindow.ToString)
            If AutoArchive.AATimerOff = False Then Return False
            If True = IsMeetingItem(Item) Then
                flow += "l" : Return False
            End If
            flow += "m"
            ' FindInspector matches by hWnd. When no wrapper has that handle it appends a new
            ' InspectorWrapper, so inspectorInfo is not Nothing even for an inspector that
            ' AddInspector never wrapped.
            inspectorInfo = FindInspector(hWnd, Item, inspectorIndex)
            LogValue("x0435", inspectorIndex.ToString)

            flow += "n"
            ' Under licence 4096 the last demo month blocks filing, and a seen REG.TOSeen sets
            ' tosAccepted; any other licence sets it at once.
            If M2FLib.MailToFileLicense = 4096 Then
                flow += "o"
                If M2FMain.LaatsteMaandIngegaan = True Then
                    flow += "p"
                    LogMessage("Entered last month of demo period")
                    Return False
                ElseIf LanReg.REG.TOSeen Then
                    tosAccepted = True
                End If
            Else
                flow += "q"
                tosAccepted = True
            End If
            LogValue("x0441", tosAccepted.ToString) : LogValue("pM2FTempRegistered", pM2FTempRegistered.ToString)
            ' With ActionOnSend off nothing is filed, and cancel, still False, is returned.
            If LanReg.REG.ActionOnSend = False Then
                flow += "r" : Return cancel

            ElseIf LanReg.REG.ActionOnSend = True Or tosAccepted = False Then
                ' Reached whenever ActionOnSend is True. If the temp folder was not registered at
                ' startup, registration is tried again under Drafts of pM2FDefaultStoreID. If it
                ' still fails, the user answers message 36, and pressing Cancel cancels the send.
                flow += "s"
                If pM2FTempRegistered = False Then
                    Try
                        flow += "t"
                        AddIn.GetOLMailTempFolder(False, AllocFolder2("MailToFile_temp",
                                    GetMAPIDefaultFolder(OlDefaultFolders.olFolderDrafts, pM2FDefaultStoreID, False)))
                        flow += "u"
                        pM2FTempRegistered = AddIn.GetOLMailTempFolder(False) IsNot Nothing
                        LogValue("pM2FTempRegistered (after registering)", pM2FTempRegistered.ToString)
                    Catch ex As Exception
                        LogError(ex.Message, "ItemSend > alsnog registreren")
                    End Try
                End If

                If LanReg.REG.ActionOnSend = True And pM2FTempRegistered = False Then
                    flow += "v" : LogMessage("User message: '" & LanReg.LAN().ResString(36, ILang.ResStringType.RSCommon) & "'")
                    cancel = MsgBox(LanReg.LAN().ResString(36, ILang.ResStringType.RSCommon), MsgBoxStyle.Critical + MsgBoxStyle.OkCancel, "MailToFile") = MsgBoxResult.Cancel
                ElseIf IsEmail(Item) Then
                    flow += "w"
                    ' Filing runs only while M2FMain.EindDatumBereikt is False and FindInspector
                    ' gave an index of 0 or more.
                    If M2FMain.EindDatumBereikt = False Then
                        flow += "x"
                        tosAccepted = True
                        Logger.Value("x0435 (1)", inspectorIndex.ToString)
                        If inspectorIndex >= 0 Then
                            flow += "y"
                            If AddIn.Application.Explorers.Count = 0 Then  'Event triggered by e.g. fax
                                LogMessage("No Explorer found, is probably a fax")
                                inspectorInfo.IsFax = True
                                Return False
                            End If

                            Try
                                If inspectorInfo.CV_Item IsNot Nothing Then
                                    flow += "z"
                                    If inspectorInfo.CV_Item.OLMail.Saved = False Then
                                        Try
                                            flow += "a"
                                            If Not pSkipSave Then inspectorInfo.CV_Item.OLMail.Save()
                                        Catch ex As Exception
                                            LogError(ex.Message, "x0437.CV_Item.x0383.Save()")
                                        End Try
                                    End If
                                End If
                                flow += "b"
                            Catch ex As Exception
                                LogError(ex.Message, "Saving x0383")
                            End Try
                            flow += "c"
                            ' LatestBody takes the wrapper's current body just before filing.
                            inspectorInfo.CV_Item.LatestBody = inspectorInfo.CV_Item.Body
                            If subject <> inspectorInfo.CV_Item.MySubject() Then inspectorInfo.CV_Item.MySubject() = subject
                            If inspectorInfo.ParentEntryID <> "" Then
                                flow += "d"
                            End If
                            LogValue("x0435 (3)", inspectorIndex.ToString)

                            If inspectorInfo.CV_Item Is Nothing Then
                                LogError("x0437.CV_Item Is Nothing", "")
                            Else
                                flow += "e"
                                delete_M2FInfo(inspectorInfo.CV_Item)
                            End If
                            inspectorInfo.CV_Item.NewMail = True
                            Dim senderBefore As String = inspectorInfo.CV_Item.MySenderAddress()
                            ' The sender address is read twice, the second time with both flags
                            ' True, and a difference between the two results is logged.
                            Dim senderAfter As String = inspectorInfo.CV_Item.MySenderAddress(True, True)
                            If senderBefore <> senderAfter Then
                                LogMessage("Sender address Changed from '" & senderBefore & "' to '" & senderAfter & "'")
                            Else
                                LogValue("Sender Address", senderBefore)
                            End If
                            Try
                                LogValue("SentOnBehalfOfName", inspectorInfo.CV_Item.SentOnBehalfOfName)
                                If inspectorInfo.CV_Item.OLMail.SendUsingAccount Is Nothing Then
                                    flow += "f"
                                    LogValue("SendUsingAccount", "Nothing")
                                Else
                                    flow += "g"
                                    LogValue("SendUsingAccount", inspectorInfo.CV_Item.OLMail.SendUsingAccount.SmtpAddress)
                                End If
                            Catch ex As Exception
                                LogError(ex.Message, "Account logging")
                            End Try
                            If pIxtetro Then
                                Try
                                    ItemSendStopwatch.StartTimer()
                                Catch
                                End Try
                            End If
                            If inspectorInfo.CV_Item.MyRecipients().Count = 0 Then
                                LogMessage("No recipients found! [BEFORE]")
                            Else
                                LogValue("x0437.CV_Item.MyRecipients.Item(0) [BEFORE]", inspectorInfo.CV_Item.MyRecipients().Item(0))
                            End If

                            ' Filing happens here with SendStatus BackupSent and the parent IDs
                            ' kept in the wrapper. The FCOutput of the result decides Cancel and
                            ' whether the subject is reset.
                            Dim result As mcInterface.FCMeta = M2FMain.Mail2File(hWnd, Nothing, inspectorInfo.CV_Item, inspectorInfo.ParentEntryID, inspectorInfo.ParentStoreID, M2FMain.SendStatus.BackupSent)

                            If inspectorInfo.CV_Item.MyRecipients().Count = 0 Then
                                LogMessage("No recipients found! [AFTER]")
                            Else
                                LogValue("x0437.CV_Item.MyRecipients.Item(0) [AFTER]", inspectorInfo.CV_Item.MyRecipients().Item(0))
                            End If

                            cancel = result.FCOutput.Cancel
                            LogValue("x0447.ItemSending", result.ItemSending.ToString)
                            LogValue("MailToFile interact Cancel", cancel)

                            ' On Cancel the wrapper's save-sent folder is pointed back to Sent
                            ' Items if it was the temp folder. On DontSave, the Outlook subject is
                            ' set to MySubject(True) when the two differ.
                            If cancel = True Then
                                LogMessage("M2FResult=Cancel")
                                flow += "h"
                                RestoreSentFolder(EMail:=inspectorInfo.CV_Item)
                            Else
                                flow += "i"
                                If result.FCOutput.Save Then
                                    LogMessage("M2FResult=Save")
                                Else
                                    LogMessage("M2FResult=DontSave")
                                    If inspectorInfo.CV_Item.OLMail.Subject <> inspectorInfo.CV_Item.MySubject(True) Then
                                        flow += "j"
                                        inspectorInfo.CV_Item.OLMail.Subject = inspectorInfo.CV_Item.MySubject(True)
                                    End If
                                End If
                            End If
                            LogMailSaved(inspectorInfo.CV_Item, "ISC1")
                            ' The item is saved once more after filing if Outlook reports it
                            ' unsaved; ProcessRecoveryList and CheckSavedMsgs then run after each
                            ' filed send.
                            Try
                                If inspectorInfo.CV_Item.OLMail.Saved = False Then
                                    flow += "k"
                                    If Not pSkipSave Then inspectorInfo.CV_Item.OLMail.Save()
                                End If
                            Catch ex As Exception
                                LogError(ex.Message, "Trying to save child mail object")
                            End Try
                            LogMailSaved(inspectorInfo.CV_Item, "ISC2")

                            SaveProcedures.ProcessRecoveryList()
                            SaveProcedures.CheckSavedMsgs()
                            flow += "l"
                        End If
                    End If
                Else
                    ' A non-email item is not filed; RestoreSentFolder only resets its save-sent
                    ' folder when it points at the temp folder.
                    flow += "m"
                    Dim noMail As M2F_Mail = Nothing
                    RestoreSentFolder(EMail:=noMail, Item:=Item)
                End If
            End If
            If pDirectSend Then pSkipSave = True
            Return cancel
        Catch ex As Exception
            LogError(ex.Message, "")
            Return False
        Finally
            m_ItemSendRunning = False

            pMailToFileBusy = False
            LogValue("Cancel", cancel.ToString)
            LogMethod("OnItemSend (" & flow & ")", False)
        End Try

    End Function

    ''' <summary>
    ''' Returns the delivery store of the first account whose delivery store ID matches StoreID by
    ''' MyCompareEntryIDs; Nothing when none matches or an error is logged.
    ''' </summary>
    Private Function GetStoreOfAccount(ByVal StoreID As String) As Outlook.Store
        Try
            For Each account As Outlook.Account In AddIn.Application.Session.Accounts
                If MyCompareEntryIDs(account.DeliveryStore.StoreID, StoreID) Then Return account.DeliveryStore
            Next
            Return Nothing
        Catch ex As Exception
            LogError(ex.Message, "x0262")
            Return Nothing
        End Try
    End Function

    ''' <remarks>ONMESSAGE</remarks>
    Friend Sub OnArchiveItemAdd(ByVal Item As Object)
        ' Does nothing without an explorer or an item, or while pManyToFileRunning or pItemAddRunning is set.
        Try
            LogMethod("OnArchiveItemAdd")
            If AddIn.GetOLExplorers(False) Is Nothing Then Exit Sub
            If AddIn.GetOLExplorers(False).Count = 0 Then Exit Sub
            If Item Is Nothing Then Exit Sub
            If pManyToFileRunning Or pItemAddRunning Then Exit Sub

            LogValue("Item Is Nothing", Item Is Nothing)
            LogValue("Me.x0388.Items.Count", AddIn.GetOLMailTempFolder(False).Items.Count)

            ' Any SlowdownTime other than the "-1" default turns the slowdown on. FileTempItem then waits
            ' for the SlowdownTime value itself.
            Dim slowDown As Boolean = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SlowdownTime", "-1") <> "-1"
            Logger.TimerReset()

            Dim removed As Boolean = False

            ' Once FileTempItem has handled the new item, the whole temp folder is swept with repeated
            ' passes (Repeat True). Then CheckTempFolder deletes every item still in the folder (DeleteItems True)
            ' and shows no message.
            If FileTempItem(Item, True, slowDown, removed) = False Then Exit Sub
            FileTempFolderItems(AddIn.GetOLMailTempFolder(False), True, True, slowDown)
            CheckTempFolder(AddIn.GetOLMailTempFolder(False), , True)
        Catch ex As Exception
            ' The error message box appears only while logging is on; otherwise the failure is
            ' only logged.
            If Logger.LoggerOn Then MsgBox("Error in OnArchiveItemAdd!" & vbCrLf & LanReg.LAN().ResString(53, ILang.ResStringType.RSErrors), MsgBoxStyle.Critical, "MailToFile")
            LogError(ex.Message, "")
        Finally
            ' The status screen is hidden on every path, including the early exits.
            StScr.Verberg()
            LogMethod("OnArchiveItemAdd", False)
        End Try
    End Sub

    Friend Sub OnArchiveItemRemove()
        LogMessage("OLMailToArchiveItems_ItemRemove event triggered from MailToFile_Temp folder")
    End Sub

    Friend Sub AddInspector(ByVal NewInspector As Outlook.Inspector, x0466 As Int32, x0467 As Int32, Optional x0056 As Boolean = False)
        Dim inspectorIndex As Integer
        Try
            Dim itemClass As Integer = NewInspector.CurrentItem.Class
            LogValue("x0464", itemClass.ToString)
            ' Only items whose Class is one of the eight listed values get a wrapper; any other
            ' class returns with nothing changed.
            If Not (itemClass = 43 Or itemClass = 46 Or itemClass = 53 Or itemClass = 54 Or itemClass = 181 Or itemClass = 55 Or itemClass = 56 Or itemClass = 57) Then Exit Sub
            Dim inspectorHandle As Int32 = -1

            inspectorHandle = InteropForms.GetSafeInspectorHandle(NewInspector, False)
            ' ReuseEmpty True lets an empty record be reused instead of appending a new one.
            Dim inspectorInfo As InspectorWrapper = FindInspector(inspectorHandle, Nothing, inspectorIndex, True)
            ' An existing InspectorObject is kept, while the other fields are overwritten on each
            ' call. ExtraActiesInsp_Add runs last, after all fields are set.
            If IsNothing(inspectorInfo.InspectorObject) Then inspectorInfo.InspectorObject = NewInspector
            inspectorInfo.IIndex = x0466
            inspectorInfo.NoActiveExplorer = (x0467 = 0)
            inspectorInfo.SkipParentLookup = x0056
            inspectorInfo.InspectorHandle = inspectorHandle
            If pIxtetro Then
                Try
                    InspectorStopwatch.StartTimer()
                Catch ex As Exception
                End Try
            End If
            inspectorInfo.ExtraActiesInsp_Add()
        Catch ex As Exception
            LogError(ex.Message, "AddInspector")
        End Try
    End Sub

    ''' <remarks>Finds the registered inspector with this handle, reuses an empty one or adds a new one</remarks>
    Public Function FindInspector(ByVal hWnd As Int32, ByVal Item As Object, Optional ByRef Index As Int32 = -1, Optional ByVal ReuseEmpty As Boolean = False) As InspectorWrapper
        Dim flow As String = "a" : Dim found As InspectorWrapper = Nothing

        Try
            LogMethod("FindInspector")
            ' First pass: the first non-null wrapper whose InspectorHandle equals hWnd wins, slot
            ' 0 included. The second pass runs only with ReuseEmpty: from slot 1 on, the first
            ' wrapper with neither CV_Item nor InspectorObject is reused, so slot 0 is never
            ' reused. Null slots are skipped in both passes.
            For i As Integer = 0 To AddIn.GetOLActiveIInspectors(False).Count - 1
                flow += "b"
                found = AddIn.GetOLActiveIInspectors(False)(i)
                If found IsNot Nothing Then
                    flow += "c"
                    If found.InspectorHandle <> hWnd Then Continue For
                    LogMessage("Found matching, current inspector at place # " & CStr(i))
                    Index = i : Return found
                Else
                    LogMessage("!! x0641[1](" & i.ToString & ") Is Nothing !!")
                End If
            Next
            If ReuseEmpty Then
                For i As Integer = 1 To AddIn.GetOLActiveIInspectors(False).Count - 1
                    flow += "d"
                    found = AddIn.GetOLActiveIInspectors(False)(i)
                    If found IsNot Nothing Then
                        flow += "e"
                        If IsNothing(found.CV_Item) And IsNothing(found.InspectorObject) Then
                            LogMessage("Found empty Inspector, will use this")
                            Index = i : Return found
                        End If
                    End If
                    flow += "f"
                Next
            End If
            ' With no match and no reusable slot, a new record is appended and Index gets its
            ' index, Count - 1.
            found = New InspectorWrapper
            AddIn.GetOLActiveIInspectors(False).Add(found)
            Index = AddIn.GetOLActiveIInspectors(False).Count - 1
            Return found
        Catch ex As Exception
            LogError(ex.Message, "")
            Return found
        Finally
            LogMethod("FindInspector (" & flow & ") with Index=" & Index, False)
        End Try
    End Function

    ''' <summary>
    ''' Both subjects are cut to the shorter length, a bracket suffix starting at the same place in
    ''' both is dropped, and the rest is compared ignoring case. Example: 'Offer (2)' and 'offer
    ''' (3)' both have their last '(' at 6, so 'Offer ' and 'offer ' are compared and match. A
    ''' bracket at position 0 is never dropped, and a blank subject never matches.
    ''' </summary>
    Private Function SubjectsMatch(ByVal firstSubject As String, ByVal secondSubject As String) As Boolean
        Try
            If firstSubject.Trim = "" Or secondSubject.Trim = "" Then Return False
            'Compare both subjects over the length of the shortest one
            Dim compareLength As Int32 = firstSubject.Length : If secondSubject.Length < compareLength Then compareLength = secondSubject.Length
            If firstSubject.Length > compareLength Then firstSubject = firstSubject.Substring(0, compareLength)
            If secondSubject.Length > compareLength Then secondSubject = secondSubject.Substring(0, compareLength)
            'Ignore a suffix in brackets that starts at the same position in both subjects
            Dim bracketPosition As Integer = firstSubject.LastIndexOf("(")
            If bracketPosition > 0 Then
                If bracketPosition = secondSubject.LastIndexOf("(") Then
                    firstSubject = firstSubject.Substring(0, bracketPosition)
                    secondSubject = secondSubject.Substring(0, bracketPosition)
                End If
            End If
            Return StrComp(firstSubject, secondSubject, CompareMethod.Text) = 0
        Catch ex As Exception
            LogError(ex.Message, "x0267")
            Return False
        End Try
    End Function

    ''' <remarks>Gets the open Inspector object matching the m2f_mail</remarks>
    Friend Function FindMailInspector(ByVal Item As M2F_Mail) As Outlook.Inspector
        Try
            ' First looks for the wrapper that holds this very M2F_Mail object with the same
            ' SavedArchiveID, setting x0752 when found. Failing that, any wrapper whose mail has
            ' the same non-negative SavedArchiveID is accepted; a negative ID ends the search with
            ' Nothing.
            For i As Integer = 0 To AddIn.GetOLActiveIInspectors(False).Count - 1
                If AddIn.GetOLActiveIInspectors(False)(i) Is Nothing Then Continue For
                If AddIn.GetOLActiveIInspectors(False)(i).CV_Item IsNot Item Then Continue For
                If AddIn.GetOLActiveIInspectors(False)(i).CV_Item.SavedArchiveID <> Item.SavedArchiveID Then Continue For
                x0752 = True
                Return AddIn.GetOLActiveIInspectors(False)(i).InspectorObject
            Next
            Dim archiveID As Int32 = Item.SavedArchiveID
            If archiveID < 0 Then Return Nothing
            For i As Integer = 0 To AddIn.GetOLActiveIInspectors(False).Count - 1
                If AddIn.GetOLActiveIInspectors(False)(i) Is Nothing Then Continue For
                If AddIn.GetOLActiveIInspectors(False)(i).CV_Item Is Nothing Then Continue For
                If AddIn.GetOLActiveIInspectors(False)(i).CV_Item.SavedArchiveID = archiveID Then
                    LogMessage("Op basis van de ArchivedID kon (met FindMailInspector) een inspector gevonden worden bij dit item")
                    Return AddIn.GetOLActiveIInspectors(False)(i).InspectorObject
                End If
            Next
            LogMessage("Could not find inspector with this item (using FindMailInspector)")
            Return Nothing
        Catch ex As Exception
            LogError(ex.Message, "FindMailInspector")
            Return Nothing
        End Try
    End Function

    Private Sub SetLanguageFromLCID()
        Try
            Dim language As String = ""
            Dim lcid As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LCID", "")
            ' An LCID setting, when present, overrides the Office UI language. The four listed
            ' LCIDs map to Lang codes 0, 2, 3 and 4, and any other value gives 1. Lang is
            ' rewritten on every start.
            If lcid = "" Then lcid = AddIn.Application.LanguageSettings(MsoAppLanguageID.msoLanguageIDUI)
            LogValue("LCID", lcid)

            Select Case lcid
                Case "1043"
                    language = "0"
                Case "1031"
                    language = "2"
                Case "1036"
                    language = "3"
                Case "1045"
                    language = "4"
                Case Else
                    language = "1"
            End Select
            LogValue("Lang", language)
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "Lang", language)
        Catch ex As Exception
            LogError(ex.Message, "x0294")
        End Try
    End Sub

    Private Sub CorrectSaveXmlSetting()
        Try
            Dim defaultValue As String = LocalNetwork.GetRegKeyValue(".DEFAULT\Software\MailToFile\SETTINGS", "SaveXml", LocalNetwork.HKeys_Enum.Users, "-1")
            ' SaveXml is copied from the .DEFAULT user hive only when the current user has no
            ' value ('-1' is the default used for absent) and the .DEFAULT hive has one. Once the
            ' user value exists the copy is skipped, so it happens at most once per user.
            If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SaveXml", "-1") = "-1" Then
                If defaultValue <> "-1" Then
                    LogMessage("SaveXml registry value onetime correction!")
                    INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SaveXml", defaultValue)
                End If
            End If
        Catch ex As Exception
            LogError(ex.Message, "x0295")
        End Try
    End Sub

    Friend Sub LogAddIns()
        Try
            Dim addIns As COMAddIns = AddIn.Application.COMAddIns
            Dim addInLines As New List(Of String)
            LogMessage("addIns:")
            For i As Integer = 1 To addIns.Count
                ' Each line holds the description, ENABLED or DISABLED from Connect, and the
                ' ProgId.
                addInLines.Add(addIns.Item(i).Description & IIf(addIns.Item(i).Connect, " [ENABLED", " [DISABLED") & "; PROGID = " & addIns.Item(i).ProgId & "]")
            Next
            ' Lines are sorted as text before numbering, so add-ins appear by description with
            ' two-digit numbers from 01.
            addInLines.Sort()

            For i As Int32 = 0 To addInLines.Count - 1
                LogMessage(" " & (i + 1).ToString("00") & " " & addInLines(i))
            Next
        Catch ex As Exception
            LogError(ex.Message, "LogAddIns")
        End Try
    End Sub

    ''' <remarks>Saves the items selected in the active explorer</remarks>
    Public Sub x0271()
        Dim flow As String = "a"
        Dim mail As New M2F_Mail
        Try
            LogMethod("x0271")
            ' Files the items selected in the active explorer. It stops at once when
            ' AutoArchive.AATimerOff is False, for licence 128 on Outlook above 12, and while
            ' ManyToFile runs.
            If AutoArchive.AATimerOff = False Then Exit Sub
            If M2FLib.MailToFileLicense = 128 And GetOLVersionShort() > 12 Then
                LogMessage("[Evsadex met OL>2007!!]")
                flow += "b" : Exit Sub
            End If

            If pManyToFileRunning Then
                LogMessage("(ManyToFile running)")
                flow += "d" : Exit Sub
            End If

            Logger.TimerReset()

            Dim notOutbox As Boolean, selectionCount As Integer
            Dim outboxMessage As String = LanReg.LAN().ResString(8, ILang.ResStringType.RSMsgBoxes)
            Dim activeExplorer As Explorer = AddIn.Application.ActiveExplorer
            Dim currentFolder As MAPIFolder = activeExplorer.CurrentFolder
            Dim selection As Object = activeExplorer.Selection
            Dim storeId As String = currentFolder.StoreID
            ' notOutbox is True when the store has no Outbox or the current folder is not the
            ' Outbox; selections in the Outbox are refused with message 8.
            If Not MAPIDefaultFolderExists(storeId, OlDefaultFolders.olFolderOutbox) Then
                notOutbox = True
            Else
                notOutbox = Not MyCompareEntryIDs(currentFolder.EntryID, GetMAPIDefaultFolder(OlDefaultFolders.olFolderOutbox, storeId).EntryID)
            End If
            LogValue("x0497", notOutbox.ToString)
            If Not notOutbox Then
                LogMessage("x0497=False, msg To user")
                MsgBox(outboxMessage, MsgBoxStyle.OkOnly, "MailToFile")
                flow += "g"
                Exit Sub
            End If
            LogMessage("Voor 'x0499 = SelectionCount(OLExplorers(ExplID).ThisExplorer.Selection)'")
            selectionCount = selection.count
            LogMessage("Na 'x0499 = SelectionCount(OLExplorers(ExplID).ThisExplorer.Selection)'")
            If selectionCount = 0 Then
                flow += "h"
                LogMessage("Na 'If OLExplorers(ExplID).ThisExplorer.Selection Is Nothing Then' (True)")
                MsgBox(LanReg.LAN().ResString(22, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Exclamation, "MailToFile")
            End If
            If selectionCount > 0 Then
                ' A single selected item is accepted only if it is an email, report or meeting
                ' item. A post item gets message 92, anything else message 22, and selectionCount
                ' drops to 0 so the method exits.
                If selectionCount = 1 Then
                    If IsPostItem(selection.Item(1)) Then
                        MsgBox(LanReg.LAN().ResString(92, ILang.ResStringType.RSMsgBoxes, Split(vbCrLf & vbCrLf & "%&^" & vbCrLf & "%&^" & vbCrLf, "%&^")), MsgBoxStyle.Exclamation, "MailToFile")
                        selectionCount = 0
                    ElseIf IsEmail(selection.Item(1)) Or IsReport(selection.Item(1)) Or IsMeetingItem(selection.Item(1)) Then
                    Else
                        flow += "i"
                        MsgBox(LanReg.LAN().ResString(22, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Exclamation, "MailToFile")
                        selectionCount = 0
                    End If
                End If
            End If
            If selectionCount = 0 Then Exit Sub

            If selectionCount <> 1 Then
                flow += "j"
                LogValue("ExpSelection.Count <> 1", "True") : Dim legacyKey As String = "LegacySaveAs"
                Dim legacySaveAs As Boolean = M2FRegSetting(legacyKey)
                ' And binds tighter than Or here, so licence 4096 is always limited to 3 items,
                ' and licence 2 only without LegacySaveAs. The next test limits licence 4 to 50
                ' items always, and licence 2 to 50 with LegacySaveAs. Example: licence 2 without
                ' LegacySaveAs and 4 items shows message 24. Other licences have no limit.
                If (M2FLib.MailToFileLicense = 4096 Or M2FLib.MailToFileLicense = 2 And Not legacySaveAs) And selectionCount > 3 Then
                    MsgBox(LanReg.LAN().ResString(24, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Information, "MailToFile")
                ElseIf (M2FLib.MailToFileLicense = 4 Or M2FLib.MailToFileLicense = 2 And legacySaveAs) And selectionCount > 50 Then
                    MsgBox(LanReg.LAN().ResString(25, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Information, "MailToFile")
                Else
                    ' notOutbox is reused as a flag: it becomes True when at least one selected
                    ' item is an email, report or meeting item, and only then does Mail2File get
                    ' the whole selection.
                    notOutbox = False
                    For i As Int32 = 1 To selection.Count
                        If IsEmail(selection.Item(i)) Then
                            notOutbox = True
                            Exit For
                        ElseIf IsReport(selection.Item(i)) Then
                            notOutbox = True
                            Exit For
                        ElseIf IsMeetingItem(selection.Item(i)) Then
                            notOutbox = True
                            Exit For
                        End If
                    Next

                    If notOutbox = True Then
                        ' pMailToFileBusy brackets the Mail2File call; if Mail2File throws,
                        ' Finally clears it.
                        pMailToFileBusy = True
                        M2FMain.Mail2File(0, selection, Nothing,
                                          "",
                                          "",
                                          M2FMain.SendStatus.AlreadySent)
                        pMailToFileBusy = False
                        SaveProcedures.ProcessRecoveryList()
                        SaveProcedures.CheckSavedMsgs()
                    Else
                        MsgBox(LanReg.LAN().ResString(22, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Exclamation, "MailToFile")
                    End If
                    flow += "k"
                End If
            Else
                Try
                    Dim makeFailed As Boolean = False
                    Dim makeInfo As String = ""
                    ' Make also fills makeInfo. That text is appended to message 243 when building
                    ' the wrapper fails, or when no store ID is found even through StoreIDViaRDO;
                    ' that lookup adds ' - S' to makeInfo.
                    If mail.Make(selection.Item(1), False, False, makeInfo) = True Then
                        If storeId = "" Then
                            storeId = mail.StoreIDViaRDO
                            LogHashCode(storeId, "StoreIDViaRDO of single item", False)
                            makeInfo += " - S"
                        End If
                        If storeId = "" Then
                            flow += "x"
                            makeFailed = True
                        Else
                            flow += "y"
                            pMailToFileBusy = True
                            flow += "m"
                            M2FMain.Mail2File(0, Nothing, mail,
                                              "",
                                              "",
                                              M2FMain.SendStatus.AlreadySent)
                            pMailToFileBusy = False
                            LogValue("Na Mail2File()", "True")
                        End If
                    Else
                        makeFailed = True
                    End If

                    If makeFailed Then
                        flow += "z"
                        LogMessage("Make failed: Critical user message")
                        MsgBox(LanReg.LAN().ResString(243, ILang.ResStringType.RSCaptions, Split(vbCrLf & vbCrLf & "%&^" & makeInfo, "%&^")), MsgBoxStyle.Critical, "MailToFile")
                        Exit Sub
                    End If

                    If Not pIxtetro Then LogMailSaved(mail, "MC")

                Catch ex As Exception
                    LogError(ex.Message, "Item.Make(x0494.Item(1))")
                End Try
                flow += "n"
                SaveProcedures.ProcessRecoveryList()
                SaveProcedures.CheckSavedMsgs()
            End If

            Try
                flow += "o"
                flow += "p"
                ' Releases the wrapper and the selection, then clears the local references; a
                ' failure is logged with the flow reached so far.
                KillM2F_Mail(mail)
                flow += "q"
                mail = Nothing : flow += "r"
                KillObject(selection, True)
                flow += "s"
                If selection IsNot Nothing Then selection = Nothing
                flow += "t"
                If currentFolder IsNot Nothing Then currentFolder = Nothing
                flow += "u"
                If activeExplorer IsNot Nothing Then activeExplorer = Nothing
                flow += "v"
            Catch ex As Exception
                LogError(ex.Message, "Trying to set objects to Nothing, flow =" & flow)
            End Try
        Catch ex As Exception
            MsgBox(LanReg.LAN().ResString(7, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Critical, LanReg.REG.StrRegAppName)
            LogError(ex.Message, "")
        Finally
            ' The status screen is left visible while pManyToFileRunning is set.
            If Not pManyToFileRunning Then StScr.Verberg()

            pMailToFileBusy = False
            LogMethod("x0271 (" & flow & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the inspector list from the end down to slot 1, leaving slot 0 alone. A wrapper with
    ''' no CV_Item has its objects killed and its slot set to Nothing but kept, and a slot that is
    ''' already Nothing is removed. An idle wrapper therefore takes two calls to disappear.
    ''' </summary>
    Friend Sub x0297()
        Try
            For i As Int32 = AddIn.GetOLActiveIInspectors(False).Count - 1 To 1 Step -1
                If AddIn.GetOLActiveIInspectors(False)(i) IsNot Nothing Then
                    If IsNothing(AddIn.GetOLActiveIInspectors(False)(i).CV_Item) Then
                        AddIn.GetOLActiveIInspectors(False)(i).KillIInspObjects()
                        AddIn.GetOLActiveIInspectors(False)(i) = Nothing
                        LogMessage("Cleanup, iinp nothing gemaakt, position " & i)
                    End If
                Else
                    AddIn.GetOLActiveIInspectors(False).RemoveAt(i)
                    LogMessage("Cleanup, iinp deleted, position " & i)
                End If
            Next
        Catch ex As Exception
            LogError(ex.Message, "' 21-2-22 niet meer doen, we moeten x0465 herbruiken x0297")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first wrapper whose InspectorHandle equals x0501; with no match the list stays
    ''' unchanged.
    ''' </summary>
    Friend Sub x0298(x0501 As Int32)
        Try
            Dim foundIndex As Int32 = -1
            For i As Int32 = 0 To AddIn.GetOLActiveIInspectors(False).Count - 1
                If AddIn.GetOLActiveIInspectors(False)(i) Is Nothing Then Continue For
                If AddIn.GetOLActiveIInspectors(False)(i).InspectorHandle = x0501 Then
                    foundIndex = i
                    Exit For
                End If
            Next
            If foundIndex >= 0 Then
                LogMessage("Removing from list of x0465 at " & foundIndex.ToString)
                ' RemoveAt moves every later record down by one. Indexes that FindInspector handed out
                ' earlier for those records no longer point at them.
                AddIn.GetOLActiveIInspectors(False).RemoveAt(foundIndex)
            End If
        Catch ex As Exception
            LogError(ex.Message, "x0298")
        End Try
    End Sub

    Friend Sub FixRibbonCaption()
        Dim flow As String = "a"
        'ONSTARTUP
        Static attempts As Integer = 0
        ' attempts is Static and counts only calls made while Explorers is not Nothing. A call
        ' does its work only while attempts is at most 10, so the 11th counted call is the last
        ' one that does anything.
        If attempts <= 10 Then
            Try
                LogMethod("FixRibbonCaption")
                If AddIn.Application.Explorers Is Nothing Then
                    Exit Sub
                Else
                    flow += "b"
                    attempts += 1
                    LogMessage("Attempt nr. " & attempts.ToString)

                    If AddIn.Application.Explorers.Count > 0 Then
                        flow += "c"
                        If pRibbon IsNot Nothing Then
                            flow += "d"
                            LogMessage("Fixing Ribbon Menu Caption")
                            flow += "e"
                            Try
                                pRibbon.ActivateTabMso("TabMail")
                            Catch
                            End Try
                            flow += "f"
                            Try
                                pRibbon.InvalidateControl("M2F_More")
                            Catch
                            End Try
                            flow += "g"
                            ' Unlike the two steps above, a failure here goes to the outer Catch
                            ' and skips DoEvents; the attempt is still counted.
                            pRibbon.InvalidateControl("M2F_Open")
                            pRibbon.InvalidateControl("M2F_Drop")
                            System.Windows.Forms.Application.DoEvents()
                        Else : flow += "h"
                            LogMessage("x0059 is still Nothing!")
                        End If
                    Else : flow += "i"
                        LogMessage("No Explorers found!")
                    End If
                End If
            Catch ex As Exception
                LogError(ex.Message, "")
            Finally
                LogMethod("FixRibbonCaption (" & flow & ")", False)
            End Try
        End If
    End Sub

    Friend Sub LogInspectorCount()
        Try
            Dim inspectorCount As Int32 = 0
            If AddIn.GetOLInspectors(False) Is Nothing Then inspectorCount = 0 Else inspectorCount = AddIn.GetOLInspectors(False).Count
            LogValue("Number of Inspectors", inspectorCount.ToString)
        Catch ex As Exception
            LogError(ex.Message, "LogInspectorCount")
        End Try
    End Sub

    Friend Sub x0301()
        Try
            'ONSTARTUP
            Try
                ' Creates a mail item whose subject ends with x0272's random text, keeps it in
                ' x0308 and adds an inspector for it. If Inspectors.Add fails, the error is logged
                ' and x0308 still holds the item.
                x0308 = AddIn.Application.CreateItem(OlItemType.olMailItem)
                x0308.Subject = "system mailtofile invisible mailitem " & x0272()
                AddIn.Application.Inspectors.Add(x0308)
            Catch ex As Exception
                LogError(ex.Message, "x0301")
            End Try
        Catch
        End Try
    End Sub

    Public Function x0272() As Object
        Dim characters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
        Try
            Dim random As New Random()
            Dim builder As New StringBuilder
            Dim position As Int32

            ' The length is random from 0 to 60, because Next's upper bound is exclusive, so the
            ' text can be empty. Each character comes from the 62 letters and digits.
            For i As Int32 = 1 To random.Next(0, 61)
                position = random.Next(0, characters.Length)
                builder.Append(characters.Substring(position, 1))
            Next
            Return builder.ToString
        Catch ex As Exception
            LogError(ex.Message, "x0272")
            ' If anything throws, the whole character set is returned instead of a random string.
            Return characters
        End Try
    End Function

    ''' <summary>
    ''' Logs each Outlook inspector with its Saved state, whether its caption is among the open
    ''' windows, and its caption; then logs each wrapper in the add-in's list. As a side effect, an
    ''' unsaved inspector whose caption is not among the open windows is saved, unless pSkipSave is
    ''' set or no open window was found.
    ''' </summary>
    Friend Sub x0302(Optional x0510 As String = "")
        Dim flow As String = "a"
        Dim visibleCaptions As List(Of String)
        Dim handle As Int32
        Try
            LogMethod(String.Concat("x0302 ", x0510).Trim)
            LogMessage("Outlook Inspectors:")

            visibleCaptions = New List(Of String)
            ' Captions come from ObvoTor.OpenWindowList; an inspector counts as visible only when
            ' its trimmed caption equals one of them exactly.
            For Each openWindow As ObvoTor.OpenWindowList.SingleWindow In ObvoTor.OpenWindowList.GetOpenWindows
                visibleCaptions.Add(openWindow.sCaption)
            Next

            With AddIn
                Dim savedText As String = ""
                Dim visibleText As String = ""
                Dim caption As String = ""
                flow += "b"
                For i As Integer = 1 To .GetOLInspectors(False).Count
                    Try
                        savedText = .GetOLInspectors(False).Item(i).CurrentItem.Saved.ToString : flow += "c"
                        ' 'True' gets one space so it is as long as 'False' and the log columns
                        ' line up.
                        If savedText.Length = 4 Then savedText += " "
                        caption = .GetOLInspectors(False).Item(i).Caption.Trim
                        visibleText = visibleCaptions.Contains(caption).ToString
                        If visibleText.Length = 4 Then visibleText += " "
                        flow += "d"
                    Catch ex As Exception
                        flow += "E"
                    End Try

                    LogMessage(i.ToString & " Saved=" & savedText & " Visible=" & visibleText & " Caption=" & caption)
                    flow += "f"

                    Try
                        If visibleCaptions.Count > 0 Then
                            flow += "g"
                            If visibleCaptions.Contains(caption) Then
                            Else : flow += "h"
                                If Not .GetOLInspectors(False).Item(i).CurrentItem.Saved Then
                                    Try
                                        flow += "i"
                                        LogMessage("Trying to save invisible inspector")
                                        If pSkipSave = False Then .GetOLInspectors(False).Item(i).CurrentItem.Save()
                                        flow += "j"
                                    Catch ex As Exception
                                        flow += "K"
                                    End Try
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        flow += "L"
                    End Try
                    flow += "m"
                Next

                LogMessage("MailToFile IInspectors:")
                flow += "n"
                ' The wrapper list is zero-based, unlike Outlook's Inspectors collection above, so
                ' it is read from index 0 and numbered from 1 in the log.
                For i As Int32 = 0 To .GetOLActiveIInspectors(False).Count - 1
                    Try
                        flow += "o"
                        savedText = .GetOLActiveIInspectors(False).Item(i).InspectorObject.CurrentItem.Saved.ToString
                        If savedText.Length = 4 Then savedText += " "
                        caption = .GetOLActiveIInspectors(False).Item(i).InspectorObject.Caption.Trim
                        handle = .GetOLActiveIInspectors(False).Item(i).InspectorHandle
                        flow += "p"
                    Catch ex As Exception
                        flow += "Q"
                    End Try

                    flow += "r"
                    LogMessage((i + 1).ToString & " Saved=" & savedText & "               Caption=" & caption & "  hWnd= " & handle)
                Next
            End With
            flow += "s"

        Catch ex As Exception
            flow += "T"
            LogError(ex.Message, "")
        Finally
            LogMethod("x0302 (" & flow & ")", False)
        End Try
    End Sub

    Friend Sub LogMailSaved(ByRef EMail As M2F_Mail, ByVal Tag As String)
        Try
            ' Message-file wrappers are skipped. For Outlook mail, report and meeting wrappers,
            ' the Saved flag of the matching Outlook object is logged with Tag, so calls before
            ' and after a save can be told apart.
            If EMail.IsMsgFile = True Then Exit Sub
            Select Case EMail.M2F_ObjectType
                Case M2F_Mail.ObjectType.OutlookEmail : If EMail IsNot Nothing Then LogMessage("== " & Tag & " MailItem.Saved=" & EMail.OLMail.Saved.ToString & " Subject=" & EMail.MySubject)
                Case M2F_Mail.ObjectType.OutlookReport : If EMail IsNot Nothing Then LogMessage("== " & Tag & " MailItem.Saved=" & EMail.OLReport.Saved.ToString & " Subject=" & EMail.MySubject)
                Case M2F_Mail.ObjectType.OutlookMeeting : If EMail IsNot Nothing Then LogMessage("== " & Tag & " MailItem.Saved=" & EMail.OLMeeting.Saved.ToString & " Subject=" & EMail.MySubject)
            End Select
        Catch ex As Exception
            LogError(ex.Message, "LogMailSaved (" & Tag & ")")
        End Try
    End Sub

    ''' <remarks>Adds the handle to OLHandles</remarks>
    Friend Sub AddOLHandle(ByVal hWnd As Int32)
        Try
            OLHandles.AddToHandles(hWnd)
        Catch ex As Exception
            LogError(ex.Message, "AddOLHandle")
        End Try
    End Sub

    ''' <summary>
    ''' Writes two DWORD values under the current user's Office 16.0 keys: EnableSingleLineRibbon 0
    ''' and QuickAccessToolbarStyleExplorer 16. A failure is only logged.
    ''' </summary>
    Friend Sub x0305()
        Try
            modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, "SOFTWARE\Microsoft\Office\16.0\Outlook\Preferences", "EnableSingleLineRibbon", 0, Microsoft.Win32.RegistryValueKind.DWord)
            modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, "SOFTWARE\Microsoft\Office\16.0\Common\Toolbars\Outlook", "QuickAccessToolbarStyleExplorer", 16, Microsoft.Win32.RegistryValueKind.DWord)
        Catch ex As Exception
            LogError(ex.Message, "x0305")
        End Try
    End Sub
End Module
