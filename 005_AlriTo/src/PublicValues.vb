' Holds the add-in's process-wide state in one module: flags, constants, settings read from the
' registry when the module starts, and lazily created shared objects such as the logger, status
' and info screens, the external-function helper and the handle pool. Callers reach the shared
' objects through accessor functions that create them on first use and through Destroy routines
' that close and clear them, so the next accessor call builds a fresh one. StartLogging must run
' before the Log helpers produce anything, because each helper returns quietly while no logger
' exists. Outlook and Windows version, language and resource-string lookups are cached after their
' first success. SaveXml records saved message files, either into a per-session in-memory list or
' into a folder index, depending on the legacy flags.
Imports Microsoft.Win32
Imports M2FRoutines.M2FLib
Imports OutlApp = Microsoft.Office.Interop.Outlook

Module PublicValues
    Public x0650 As Boolean = False 'PSTCopy
    Public pRunCollect As Boolean = True
    Public pManyToFileRunning As Boolean 'RunWithoutSupportFiles
    Public pLegacyRunning As Boolean = False 'M2F.XmlSave
    Public AARunning As Boolean = False 'EasyArchive
    Public AARunAgain As Boolean = False 'EvernoteMail
    Public pArchiveFailed As Boolean = False 'RepliesOnOneLine
    Public AATimerOn As Boolean = False 'SkipAutoRefresh
    Public pItemAddRunning As Boolean 'PSTChanged - for MCI, but can be used by others
    Public x0660 As Boolean 'MappingsChanged - for MCI, but can be used by others
    Public x0661 As Boolean 'SettingsChanged - for MCI, but can be used by others
    Public x0662 As Boolean 'AttachChanged - for MCI, but can be used by others
    Public pDBErrorShown As Boolean 'MailChanged - for MCI, but can be used by others
    Public x0664 As Boolean 'AttachDBClosedError - for MCI, but can be used by others
    Public pDBNotFoundLogged As Boolean 'DebugDDE for DB-problems
    Public pMailToFileBusy As Boolean 'RecalcTimes; True to see counters and timers
    Public Const x0667 As Boolean = True
    ''' <summary>
    ''' Set by StartLogging and cleared by StopLogging; every Log helper below checks it for Nothing
    ''' first, so it alone decides whether logging happens.
    ''' </summary>
    Public Logger As CLogger
    Friend LogMuted As Boolean = False

    ''' <summary>
    ''' Private backing fields for the lazy accessors further down; each stays Nothing or empty
    ''' until its accessor's first call, and an empty string or zero means "not yet computed", so a
    ''' failed lookup is retried on the next call.
    ''' </summary>
    Private m_MCI As mcInterface                'Als MasterClass wordt dit de mci()-object
    Private m_OLHandles As HwndPool = Nothing   'lijst met gesloten Outlook-handles, enkel voor retrieval in class M2FForm
    Private m_EF As ExternalFunctions
    Private m_StatusScreen As clsStatusScreen
    Private m_InfoScreen As clsInfoScreen
    Private m_WindowsVersion As String          'Windows Version
    Private m_OutlookVersion As String          'Outlook Version
    Private m_OLVersionShort As Short           'Outlook Version for REG_DWORD VersionCheck
    Private m_OLVersion4Reg As String = ""      'value for application in registry

    Public Const x0679 As String = "d"          'Const for Date Seperater
    Public Const x0680 As String = "M"          'Const for Month Seperater
    Public Const x0681 As String = "y"          'Const for Year Seperater
    Public Const x0682 As String = "h"          'Const for Hour Seperater
    Public Const x0683 As String = "m"          'Const for Minute Seperater
    Public Const x0684 As String = "s"          'Const for Second Seperater
    Public Const x0685 As String = "d-M-y h.m.s"             'Format that is used for saving dates
    Public Const x0686 As String = "JU"        'Prefix that is used before each Event
    Public Const x0687 As String = "Brarano Performance"  'CompanyName
    Public Const x0688 As String = "F:\JU\BB database\sysadresdata.mdb" 'copy ultimately from actual LAN_SETTINGS.AddressBook!!
    Public Const x0689 As String = "F:\huisstyl\data\imagine\Cmstoev.mdb"
    Public Const x0690 As String = "(E-mail)"
    Public Const x0691 As String = "(E-mail 2)"
    Public Const x0692 As String = "(E-mail 3)"
    Public Const x0693 As String = "Brarano Performance bv"
    Public Const x0694 As String = "^" 'Vervangt :
    Public Const x0695 As String = "," 'Vervangt /
    Public Const x0696 As String = "#$%&" 'ex. OnStartup wordt vervangen door dit symbool - conditie: OnStartup <> Recipient
    Public Const x0697 As String = "DelimiterToken"
    Public Const x0698 As String = "MandatoryTokens"
    Public Const x0699 As String = "InfoTokens"
    Public Const x0700 As String = "TokenListDelimiter"
    Public Const x0701 As String = "InputDelimiter"
    Public Const x0702 As String = "OutputDelimiter"
    Public Const x0703 As String = "DetectionType"

    '---------Used in DefaultParserType() and StrRegDefReply()---------
    Private m_DefaultParserType As String 'Default ParserType
    Private m_DefaultParserTypeSet As Boolean
    Private m_DefReply As String 'Default Reply
    Private m_DefReplySet As Boolean
    '------------------------------------------------------------------

    Public Const x0708 As String = ";"  'Default x0708
    Public Const x0709 As String = ";"  'Default x0709
    Public Const x0710 As String = ";"  'Default StrRegDefOutputDelimiter
    Public Const x0711 As String = ";"  'Default x0711
    Public Const x0712 As String = "|"  'Default char[] x0286
    Public pMRUMax As Int32
    '---------Used in AttachmentsAvailable()----------
    Private m_AttachmentsAvailable As String
    Private m_AttachmentsAvailableSet As Boolean
    '-------------------------------------------------

    '-------Used in ReceivedSender()----------
    Private m_ReceivedSender As String
    Private m_ReceivedSenderSet As Boolean
    '-----------------------------------------

    '-------Used in SentReceiver()----------
    Private m_SentReceiver As String
    Private m_SentReceiverSet As Boolean
    '---------------------------------------
    Public Const x0720 As String = "SysMailToFilearchief" '@depricated
    Public Const x0721 As Short = 225       'Default MaxFolderLength
    Public Const x0722 As Short = 40       'Default MaxSubjectLength
    Public Const x0723 As String = "m2f" 'M2FExt1
    Public Const x0724 As String = "txt" 'M2FExt2
    Public Const x0725 As String = "pdf" 'M2FExt3
    Public Const x0726 As String = "rtf" 'M2FExt4
    Public Const x0727 As String = "htm" 'M2FExt5
    Public Const x0728 As String = "log" 'M2FExt6
    Public Const x0729 As String = "zip" 'M2FExt8
    Public Const x0730 As String = "#$%^" 'x0223
    Public Const x0731 As String = ";" 'ItemDelim
    Public Const x0732 As String = "~%~" 'SubItemDelim
    Public Const x0733 As String = "*$&#" 'AltItemDelim1
    Public Const x0734 As String = "@*&%" 'AltItemDelim2
    Public Const x0735 As String = "%&*~" 'AltSubItemDelim1
    Public Const M2FTempMapName As String = "MailToFile_temp"  'moved from EventsClass to prevent multiple instances
    Public Const x0738 As String = "SavedItems" 'StringToCheckForMapName
    Public Const x0739 As Short = 240   'M2F form width 
    Public Const x0740 As Short = 195   'M2Fform height 
    Public pSignTo As String
    Public pSignFrom As String 'ExternalFunctions ligt ook een pSignFrom
    Public pNoSave As Boolean
    Public x0744 As Boolean = False 'Request Read/Delivery Receipt
    ''' <summary>
    ''' The upper bound 26 gives 27 slots, indexed 0 to 26.
    ''' </summary>
    Public pUncPathLengths(26) As Integer
    Public pUncPathLengthsRead As Boolean
    Public pSaveAsXml As Boolean
    Public x0749 As Boolean
    Public x0750 As Boolean = False 'Ribbon.ExtractMSGMenuCall
    Public pOneDriveFolder As String = "" 'REG_Setting: ProcessRecurringCalendarItems
    Public x0752 As Boolean = False 'REG_Setting: SkipContactAttachments
    Public pFlexCentralDB As Boolean 'REG_Setting: PreviewReceive
    Public pFlexDBConfigFile As String 'REG_Setting: CLogger.FlushEventCounter
    Public x0755 As Boolean = True 'REG_Setting: MSGBeforeMove
    Public x0756 As Boolean = True 'REG_Setting: AutoMapSubjects
    Public pDragDropOpen As Boolean = False 'whether this installation is an Outlook Express installation
    Public pM2FDefaultStoreID As String = ""  'Default store ID for M2F
    Public pM2FDefaultStoreSavedItemsFolder As OutlApp.MAPIFolder = Nothing 'M2F temp store Saved items folder
    Public x0760 As Boolean = True 'Naar False als onderstaande mapname<>'Saved Items' zodat GEEN volledige subject in naam komt
    Public x0761 As Boolean = False 'RegSettings("MergeConversations")
    Public x0762 As Boolean = False 'RegSettings("FDSearchConv")
    Public x0763 As Integer = -1   'RecalcMapping - used for recalculating mappings when X0763>=0
    Public x0764 As String = "Word" 'Waarmee de .msg wordt geopend
    Public pTmpSaveDir As String = "" 'moved from mGeneralRibbon
    Public pFirstFixedDrive As String = ""    'Registry calls: CodeModules.INIRegistryLib.IdentifyM2FStringsADM
    Public x0768 As String
    Public x0769 As New List(Of String) 'm2f file names to compare with current recycle bin
    Public x0770 As New List(Of String) 'eml file names to compare with current recycle bin
    Public pInlineResponse As Boolean = False
    Public pInlineParent As Object = Nothing     'Used for storing parent
    Public x0772 As Object = System.Environment.OSVersion.Version.Major  '6=Vista, 7=W7
    Public pSharepoint As Boolean = False
    Public x0774 As String = ""

    Public Const x0775 As Int32 = 24  'Constante voor het aantal uur uit RegSetting OffsetHoursEventlog
    Public Const x0776 As Int32 = 3   'Constante voor het aantal uur uit RegSetting OffsetHoursEventlog
    ''' <summary>
    ''' Module field initializers run once, the first time any member of this module is used, so
    ''' this and the other registry-backed fields below keep their start-up values until the code
    ''' assigns them; later registry changes are not seen.
    ''' </summary>
    Public pMerkel As Boolean = INIRegistryLib.M2FRegSetting("MarkNotArchivedEmail", False) 'Setting MarkNotArchivedEmail
    Public EventTime As Integer = 100              'Time to look back in the Eventlog
    Private m_Logged As Boolean = False            'Only log EventTime ones per session
    Public pSkipSave As Boolean = False 'SaveItem() will be skipped if True
    Public pDirectSend As Boolean = INIRegistryLib.M2FRegSetting("DirectSend", False) 'Reg Direct_Send
    Public pAdditionalShortcuts As String = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "AdditionalShortcuts", "")
    Public pDSOUserMsg As Boolean = True
    Public pSortDescend11 As Boolean = CBool(GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "DescendingSort11", "false"))
    Public pSortDescend21 As Boolean = CBool(GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "DescendingSort21", "false"))
    Private m_SavedList As String            'AlreadyAdded
    Public x0782 As String        'IsLocalDBWithPath
    Public x0783 As String        'ConvertStringToFileFriendly
    Public pSavingUnread As Boolean = False    'SaveManyHasBeenExecuted
    Public x0785
    Public pSimpleFolderBrowser As Boolean   'SaveMoreClass_FormClosed
    Public x0787 As String         'SaveMoreClass_FormClosed
    Public x0788 As Boolean     'SaveMoreClass_Fileopen
    Public pReadPromptSaving As Boolean     'ExportItem
    Public Const x0790 As String = "MailToFile"
    Public x0791 As String            'ExportItem
    Public pLegacyAttachmentsSave As Boolean    'ExportItem
    Public pLegacyFast As Boolean    'ExportItem
    Public pLegacyFiles As Boolean = False    'SaveItem
    Public x0795 As String               'SaveItem
    Public pM2FTempRegistered As Boolean 'SaveItem  'Is M2FTemp registered as Non-default store?
    Public x0798 As String = ""          'SaveItem
    Public x0059 As Microsoft.Office.Core.IRibbonUI   'x0641
    Public x0799 As Boolean = False      'x0641
    Public pContinueManyToFile As Boolean = BasicFunctions.StringToBoolean(GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "ContinueManyToFile", "False"))      'x0641 
    Public x0801 As Boolean = False       'x0641
    Public x0802 As String = "??"         'x0641
    Public x0803 As String = "??"         'x0641
    Public x0804 As String = ""          'x0641
    Public x0805 As String = "" 'Log currently used in DB-calls
    Public x0806 As Boolean = BasicFunctions.StringToBoolean(GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "AlwaysSaveMailItem", "True"))
    Public x0807 As Boolean = False
    Public pSavedMsgs As New List(Of SaveProcedures.SavedMsg)
    Public pDragDropX As Integer = 0
    Public pDragDropY As Integer = 0
    Public pINIFile As String = ""       'Het pad/bestand van het INI-file
    ''' <summary>
    ''' The registry value comes back as a string and is converted to Integer on assignment; a
    ''' non-numeric value would throw while the module is being initialized.
    ''' </summary>
    Public pTitleMinLength As Integer = LanReg.REG().RegINIValue(IReg.RegKey.Settings, "TitleMinLength", "3")  'the absolute minimum actual conversation topic length; absolute minimum for the conversationtopic is: Prefix+MinLength+Postfix 
    Public pSPUploadUserMsg As Boolean = True 'common message after upload to SharePoint

    ''' <summary>
    ''' Win32 import: writes the language name for wLang into the caller-supplied ANSI buffer szLang
    ''' of nSize characters and returns an integer result.
    ''' </summary>
    Private Declare Ansi Function VerLanguageName Lib "kernel32" Alias "VerLanguageNameA" (ByVal wLang As Integer, ByVal szLang As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Loads resource string 4 once and caches it with a leading space. A separate Set flag is kept
    ''' because the cached string is never empty (it always has the leading space), so only the flag
    ''' can show whether the load has happened.
    ''' </summary>
    Public Function AttachmentsAvailable() As String
        If Not m_AttachmentsAvailableSet Then
            m_AttachmentsAvailable = " " & Trim(LanReg.LAN().ResString(4, ILang.ResStringType.RSConstants, Nothing))
            m_AttachmentsAvailableSet = True
        End If
        Return m_AttachmentsAvailable
    End Function

    ''' <summary>
    ''' Caches resource string 5 padded with one space on each side, so it can be placed between two
    ''' names without adding separators.
    ''' </summary>
    Public Function ReceivedSender() As String
        If Not m_ReceivedSenderSet Then
            m_ReceivedSender = " " & Trim(LanReg.LAN().ResString(5, ILang.ResStringType.RSConstants, Nothing)) & " "
            ' Like with no wildcard characters acts as an exact match here: when the resource
            ' yields exactly that padded character it is replaced by the padded « sign.
            If m_ReceivedSender Like " ¯ " Then
                m_ReceivedSender = " « "
            End If
            m_ReceivedSenderSet = True
        End If
        Return m_ReceivedSender
    End Function

    ''' <summary>
    ''' Same pattern as ReceivedSender, using resource string 6 and the » sign as the replacement.
    ''' </summary>
    Public Function SentReceiver() As String
        If Not m_SentReceiverSet Then
            m_SentReceiver = " " & Trim(LanReg.LAN().ResString(6, ILang.ResStringType.RSConstants, Nothing)) & " "
            If m_SentReceiver Like " ¯ " Then
                m_SentReceiver = " » "
            End If
            m_SentReceiverSet = True
        End If
        Return m_SentReceiver
    End Function

    ''' <summary>
    ''' Reads resource string 7 once; the Set flag, not the string value, marks it as loaded, so an
    ''' empty resource string is not reread on every call.
    ''' </summary>
    Public Function StrRegDefReply() As String
        If Not m_DefReplySet Then
            m_DefReply = LanReg.LAN().ResString(7, ILang.ResStringType.RSConstants, Nothing)
            m_DefReplySet = True
        End If
        Return m_DefReply
    End Function

    ''' <summary>
    ''' Same lazy pattern as StrRegDefReply, using resource string 11.
    ''' </summary>
    Public Function DefaultParserType() As String
        If Not m_DefaultParserTypeSet Then
            m_DefaultParserType = LanReg.LAN().ResString(11, ILang.ResStringType.RSConstants, Nothing)
            m_DefaultParserTypeSet = True
        End If
        Return m_DefaultParserType
    End Function

    ''' <summary>
    ''' Item is passed ByRef so that Unregister_Object can act on the caller's variable; the log
    ''' line then records ObjName with the text "Nothing".
    ''' </summary>
    Public Sub Logged_Unregister_Object(ByRef Item As Object, ObjName As String)
        Unregister_Object(Item)
        LogValue(ObjName, "Nothing")
    End Sub

    ''' <summary>
    ''' These five checks compare the same configuration key with a different configured value,
    ''' ignoring case; the shown code does not keep two of them from being true together.
    ''' </summary>
    Public Function UseSimpleSave() As Boolean
        Return StrComp(REG.ConfigKey, REG.ConfigKeyValue2, CompareMethod.Text) = 0
    End Function

    Public Function UseFull() As Boolean
        Return StrComp(REG.ConfigKey, REG.ConfigKeyValue1, CompareMethod.Text) = 0
    End Function

    Public Function UseEasyVersie() As Boolean
        Return StrComp(REG.ConfigKey, REG.ConfigKeyValue3, CompareMethod.Text) = 0
    End Function

    Public Function UseSmartVersie() As Boolean
        Return StrComp(REG.ConfigKey, REG.ConfigKeyValue4, CompareMethod.Text) = 0
    End Function

    Public Function UseSharepointVersie() As Boolean
        Return StrComp(REG.ConfigKey, REG.ConfigKeyValue5, CompareMethod.Text) = 0
    End Function

    ''' <summary>
    ''' Clears the three flags that track whether a database error was shown or logged, so the next
    ''' failure is reported again.
    ''' </summary>
    Public Sub ResetDBErrors()
        pDBErrorShown = False
        x0664 = False
        pDBNotFoundLogged = False
    End Sub

    ''' <summary>
    ''' Builds one start-up line holding app version, language, bitness, licence, Windows and
    ''' Outlook versions and languages, then logs it together with the flushing state and the log
    ''' folder.
    ''' </summary>
    Public Sub StartLogging()       'Creates Logger-object, enables Logging
        Dim sMessage As String = "" 'Trace the StartLogging message to Logger after the behaviour is established
        Try
            ' Returns at once when a logger already exists, so repeated calls do not open a second
            ' log.
            If Logger IsNot Nothing Then Exit Sub
            Logger = New CLogger
            ' When the first CLogger reports a creation error it is dropped and exactly one new
            ' attempt is made; the second result is kept whether it succeeded or not.
            If CBool(Logger.CreationError) Then
                Logger = Nothing
                Logger = New CLogger
            End If
            ' The message is built before any of it is logged, so the Catch block below can still
            ' write whatever part had been assembled when a lookup threw.
            sMessage = "MailToFile Version " & CurrentAppVersion() & " " & M2FLanguage(True).ToUpper & " " & x0768 & "-bit - " & M2FLicenseString()
            sMessage &= " - Windows " & WindowsVersion().ToString() & " (" & M2FLib.GetOSVersion() & ")"
            sMessage &= " " & x0198(False, True, True)
            sMessage &= " - Outlook " & x0203(False, True, True) & " " & OutlookLanguageID(True)
            LogMessage(sMessage)
            LogMessage("Logger switched on!")
            If Logger.Flushing Then
                LogMessage("Flushing switched on")
            Else
                LogMessage("Flushing switched off")
            End If
            LogMessage("The location of log files is: " & MailToFilePad.GetLogDir)

        Catch ex As Exception
            LogError(ex.Message, "StartLogging")
            ' The error is added to whatever part of the startup message was built, and logged
            ' through LogMessage. LogMessage is a no-op if the logger itself could not be created.
            sMessage &= vbNewLine & " - [Error] " & ex.Message
            LogMessage(sMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Waar names the caller in the closing line; the default text is used at shutdown.
    ''' </summary>
    Public Sub StopLogging(Optional Waar As String = "OnShutdown") 'wordt aangeroepen bij OnShutdown
        Try
            ' Logs before closing, because LogMessage does nothing once Logger is Nothing.
            LogMessage("Closing logfile, this time inside " & Waar)
            If Logger IsNot Nothing Then Logger.Close()
            Logger = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Logs, with code 13, when either of the two shared objects is missing, then runs the
    ''' debug-mode check; any exception is swallowed so start-up continues.
    ''' </summary>
    Public Sub InitRegEnLan()
        Try
            If LAN() Is Nothing Then LogError("x0488 Is Nothing!", 13)
            If REG() Is Nothing Then LogError("REG Is Nothing!", 13)
            CheckDebugMode()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the user setting CheckDebugMode is true. The first time, it stores the
    ''' current debug mode; later it compares the stored value with the current one and, on a
    ''' change, tells the user, stores the new value and appends a timestamp entry to DebugChanges.
    ''' </summary>
    Public Sub CheckDebugMode() ' Debugging waarde wordt bewaard in niet-centraal register
        Try
            If REG() Is Nothing Then Exit Sub
            Dim sTimestamp As String
            If BasicFunctions.StringToBoolean(GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "CheckDebugMode", "false")) Then
                LogMessage("calling CheckDebugMode...")
                ' An empty stored value means nothing has been saved yet, so the current mode is
                ' recorded without any warning.
                If GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "SaveDebugMode", "") Like "" Then
                    SetCheckDebugMode()
                ElseIf REG().DebugMode <> CBool(GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "SaveDebugMode", "")) Then
                    MsgBox("DebugMode is gewijzigd t.o.v. vorige sessie." & vbNewLine & "Huidige waarde = " & REG().DebugMode, vbExclamation)
                    SetCheckDebugMode()
                    ' Each entry is the date-time formatted as yyyyMMdd-hhmmss followed by the new
                    ' mode, for example "...-True"; entries after the first are joined with
                    ' semicolons.
                    sTimestamp = Format(Now, "yyyyMMdd-hhmmss-") & REG().DebugMode
                    If GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "DebugChanges", "") Like "" Then
                        SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "DebugChanges", sTimestamp, RegistryValueKind.String)
                    Else
                        SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "DebugChanges", GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "DebugChanges", "") & ";" & sTimestamp, RegistryValueKind.String)
                    End If
                End If
            End If
        Catch ex As Exception
            LogError(ex.Message, "CheckDebugMode")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current debug mode as text into SaveDebugMode, but only while the CheckDebugMode
    ''' setting is on, so CheckDebugMode has a baseline to compare against next session.
    ''' </summary>
    Public Sub SetCheckDebugMode()
        Try
            If BasicFunctions.StringToBoolean(GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "CheckDebugMode", "false")) Then
                SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "SaveDebugMode", CStr(REG.DebugMode), RegistryValueKind.String)
            End If
        Catch ex As Exception
            LogError(ex.Message, "SetCheckDebugMode")
        End Try
    End Sub

    ''' <summary>
    ''' Prefers the major version from the running Outlook application; the registry lookup runs
    ''' when that is empty or when the full version is asked for. Any error yields "0".
    ''' </summary>
    Private Function cGetOLVersion(Optional FullVersion As Boolean = False) As String
        Try
            cGetOLVersion = GetOLVersionMainAddin()
            ' The VB Or here evaluates both sides, which is harmless since both are plain values.
            If cGetOLVersion = "" Or FullVersion Then cGetOLVersion = GetOLVersionRegistry(FullVersion)
        Catch ex As Exception
            LogError(ex.Message, "cGetOLVersion")
            cGetOLVersion = "0"
        End Try
    End Function

    ''' <summary>
    ''' The string from cGetOLVersion is converted to Short on return, for example "16" gives 16; a
    ''' non-numeric string throws and gives 0.
    ''' </summary>
    Private Function iGetOLVersion() As Short
        Try
            Return cGetOLVersion()
        Catch ex As Exception
            LogError(ex.Message, "iGetOLVersion")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Caches the Windows version string; an empty result is not cached, so it is asked for again
    ''' on the next call.
    ''' </summary>
    Public Function WindowsVersion() As String
        Try
            If m_WindowsVersion = "" Then m_WindowsVersion = GetWindowsVersion()
            Return m_WindowsVersion
        Catch ex As Exception
            LogError(ex.Message, "WindowsVersion")
            m_WindowsVersion = ""
            Return m_WindowsVersion
        End Try
    End Function

    ''' <summary>
    ''' The full version is never cached and is looked up from the registry on each call; only the
    ''' short form is kept in m_OutlookVersion.
    ''' </summary>
    Public Function OutlookVersion(Optional FullVersion As Boolean = False) As String
        Try
            If FullVersion Then
                Return cGetOLVersion(True)
            Else
                If m_OutlookVersion = "" Then m_OutlookVersion = cGetOLVersion()
                Return m_OutlookVersion
            End If
        Catch ex As Exception
            LogError(ex.Message, "OutlookVersion")
            m_OutlookVersion = ""
            Return m_OutlookVersion
        End Try
    End Function

    ''' <summary>
    ''' Zero doubles as "not yet computed", so when the lookup fails and gives 0 it is retried on
    ''' every call.
    ''' </summary>
    Public Function GetOLVersionShort() As Short
        Try
            If m_OLVersionShort = 0 Then m_OLVersionShort = iGetOLVersion()
            Return m_OLVersionShort
        Catch ex As Exception
            LogError(ex.Message, "x0232")
            m_OLVersionShort = 0
            Return m_OLVersionShort
        End Try
    End Function

    ''' <summary>
    ''' Finds the Outlook version from the registry. With FullVersion it reads the install path and
    ''' takes the file version of outlook.exe; otherwise, or if that gives nothing, it reads the
    ''' CurVer ProgID from two registry places and then falls back to the running application's
    ''' version, keeping only the major number.
    ''' </summary>
    Private Function GetOLVersionRegistry(Optional FullVersion As Boolean = False) As String
        Try
            Dim sD As String = ""
            If FullVersion Then
                ' The App Paths entry gives the folder; GoodPath is applied before the file name
                ' so the folder and "outlook.exe" join into one path.
                sD = GetRegistryValue(RegistryHive.LocalMachine, "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Outlook.exe", "Path", Nothing, RegistryValueKind.Unknown)
                If sD <> "" Then sD = GetFileVersion(GoodPath(sD, True, "\") & "outlook.exe")
            End If
            ' This branch runs when FullVersion was False, or when the full file version could not
            ' be found.
            If sD = "" Then
                sD = GetRegistryValue(RegistryHive.ClassesRoot, "Outlook.Application\CurVer", "", Nothing, RegistryValueKind.Unknown)
                If sD = "" Then sD = GetRegistryValue(RegistryHive.LocalMachine, "SOFTWARE\Classes\Outlook.Application\CurVer", "", Nothing, RegistryValueKind.Unknown)
                If sD = "" Then sD = AddIn.Application.Version
                If sD <> "" Then
                    ' A ProgID such as "Outlook.Application.16" keeps the text after the last dot
                    ' ("16"); a dotted version such as "16.0.1234.1000" keeps the text before the
                    ' first dot ("16"). Text with no dot in the second case makes IndexOf return
                    ' -1 and Substring throw, which the outer Catch turns into "".
                    If sD.StartsWith("Outlook.Application") Then
                        sD = sD.Substring(sD.LastIndexOf(".") + 1)
                    Else
                        sD = sD.Substring(0, sD.IndexOf("."))
                    End If
                End If
            End If
            ' Only a four-part version reaches the check below; a short major number has no third
            ' part, so the index fails and the inner Catch leaves sD as it is.
            If sD <> "" Then
                Try
                    Dim SplitD() As String = sD.Split("."c)
                    ' When the third and fourth parts both have five digits, for example
                    ' "16.0.12345.20000", the tag " [Office365]" is appended. And evaluates both
                    ' sides, but any index error is caught.
                    If SplitD(2).Length = 5 And SplitD(3).Length = 5 Then
                        sD &= " [Office365]"
                    End If
                Catch ex As Exception
                End Try
            End If
            Return sD
        Catch ex As Exception
            LogError(ex.Message, "GetOLVersionRegistry")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Takes the running Outlook application's version and keeps the part before the first dot, for
    ''' example "16.0.0.1234" gives "16". When AddIn is Nothing it returns "".
    ''' </summary>
    Private Function GetOLVersionMainAddin() As String
        Try
            Dim sD As String = ""
            If Not AddIn Is Nothing Then
                sD = AddIn.Application.Version
                ' InStr is 1-based; iPos = 1 (dot in first place) or 0 (no dot) leaves the whole
                ' string as it is.
                Dim iPos As Short = InStr(sD, ".")
                If iPos > 1 Then sD = Left(sD, iPos - 1)
            End If
            Return sD
        Catch ex As Exception
            LogError(ex.Message, "GetOLVersionMainAddin")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds and caches the "major.0" form, for example 16 gives "16.0". A failed lookup gives
    ''' "0.0", which is cached too, since only an empty string causes a rebuild.
    ''' </summary>
    Friend Function GetOLVersion4Reg() As String
        Try
            If m_OLVersion4Reg <> "" Then Return m_OLVersion4Reg

            m_OLVersion4Reg = GetOLVersionShort().ToString & ".0"
            Return m_OLVersion4Reg

        Catch ex As Exception
            LogError(ex.Message, "GetOLVersion4Reg")
            Return ""
        End Try
    End Function

    'Gets OL version string for M2F: ex. OL2007 (12.0 - 1250.5707.5020.4011; full) OL2007-UL-32b (12.0.1000.1; long) OL2007-32b (12; short)
    Public Function x0203( _
            Optional Official As Boolean = False, _
            Optional FullVersion As Boolean = False, _
            Optional bBitness As Boolean = False _
            ) As String
        Dim OVersion As Object
        Dim sReturn As String
        Try
            ' Official returns RegisteredOLVersion in its "N.0" form at once, for example "16.0",
            ' and skips the year mapping.
            OVersion = RegisteredOLVersion(Official)
            If Official = True Then
                Return OVersion.ToString
            End If
            ' Maps the major version to the last two digits of the Office release year, so "12"
            ' gives "OL2007" and "16" gives "OL2016".
            Select Case OVersion
                Case "9"
                    OVersion = "00"
                Case "10"
                    OVersion = "02"
                Case "11"
                    OVersion = "03"
                Case "12"
                    OVersion = "07"
                Case "14"
                    OVersion = "10"
                Case "15"
                    OVersion = "13"
                Case "16"
                    OVersion = "16"
                Case Else
                    OVersion = OVersion.ToString.Chars("00")
            End Select
            sReturn = "OL20" & OVersion
            ' With FullVersion the bitness text (when asked for) comes first, then the full
            ' registry version in parentheses, for example "OL2016 64-bit (16.0....)".
            If FullVersion = True Then
                If bBitness = True Then
                    If x0768 = "" Then
                        sReturn &= " {bitness unknown}"
                    Else
                        sReturn &= " " & x0768 & "-bit"
                    End If
                End If
                sReturn &= " (" & GetOLVersionRegistry(True) & ")"
            End If

            Return sReturn
        Catch ex As Exception
            LogError(ex.Message, "x0203")
            Return "OL??"
        End Try
    End Function

    ''' <summary>
    ''' Reads the Outlook ProgID version from the registry once per process and returns the major
    ''' number, or "N.0" when Official is set.
    ''' </summary>
    Public Function RegisteredOLVersion(Optional Official As Boolean = False) As String
        Try
            ' The Static local keeps its value between calls; an empty result is read again on
            ' every call until a value is found.
            Static COVersion As String = ""
            Dim CompNo As Short
            If COVersion Like "" Then
                COVersion = INIRegistryLib.ReadRegString(Registry.ClassesRoot, "Outlook.Application\CurVer", "", "")
                ' Falls back to the ProgID registered under the Outlook application CLSID when
                ' CurVer is empty or the read helper returned text containing "error".
                If COVersion Like "" Or COVersion.ToLower.Contains("error") Then COVersion = INIRegistryLib.ReadRegString(Registry.ClassesRoot, "CLSID\{0006F03A-0000-0000-C000-000000000046}\ProgID", "", "")
                If Not COVersion Like "" Then
                    ' Removes the "Outlook.Application." prefix and then everything from the next
                    ' dot on, so "Outlook.Application.16" becomes "16" and "16.0" also becomes
                    ' "16".
                    If Left(COVersion, Len("Outlook.Application.")) Like "Outlook.Application." Then
                        COVersion = Mid(COVersion, Len("Outlook.Application.") + 1) '+1 ==> na het punt
                    End If
                    CompNo = InStr(COVersion, ".")
                    If CompNo > 0 Then COVersion = Left(COVersion, CompNo - 1)
                End If
            End If
            ' The Official flag affects only the returned form, not the cached value; when nothing
            ' was found it returns "00.0".
            If Official = True Then
                If COVersion Like "" Then Return "00.0"
                Return COVersion & ".0"
            Else
                Return COVersion
            End If
        Catch ex As Exception
            LogError(ex.Message, "RegisteredOLVersion")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the numeric Lang setting to a two-letter code: 0 to 4 give nl, en, de, fr, pl; the
    ''' default -1 gives "--", and any other value gives "??".
    ''' </summary>
    Public Function M2FLanguage(Optional SkipPre As Boolean = False) As String
        Dim GTaal As String
        Try
            GTaal = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "Lang", "-1")
            Select Case GTaal
                Case "0"
                    GTaal = "nl"
                Case "1"
                    GTaal = "en"
                Case "2"
                    GTaal = "de"
                Case "3"
                    GTaal = "fr"
                Case "4"
                    GTaal = "pl"
                Case "-1"
                    GTaal = "--"
                Case Else
                    GTaal = "??"
            End Select
            ' Without SkipPre the code is prefixed with x0723, so setting "1" gives "m2fen"; with
            ' SkipPre it gives "en".
            If SkipPre = True Then
                M2FLanguage = GTaal
            Else
                M2FLanguage = x0723 & GTaal
            End If
        Catch ex As Exception
            LogError(ex.Message, "M2FLanguage")
            Return "??"
        End Try
    End Function

    'Returns registry value for Windows language: InstallLanguage
    Public Function x0198(Optional bShort As Boolean = False, Optional LCID As Boolean = False, Optional Brackets As Boolean = False) As String
        Try
            ' "-1" is the default returned when the InstallLanguage value is missing, and the
            ' branch below uses it to tell that case apart.
            Dim sL As String = GetRegistryValue(RegistryHive.LocalMachine, "SYSTEM\CurrentControlSet\Control\Nls\Language", "InstallLanguage", "-1", RegistryValueKind.Unknown)
            ' When the value is missing, bShort gives "0" or "[0]"; otherwise a readable "not
            ' found" text is returned.
            If sL = "-1" Then
                If bShort = True Then
                    If Brackets Then
                        Return "[0]"
                    Else
                        Return "0"
                    End If
                Else
                    Return "[Language Not Found]"
                End If
            Else
                ' The stored value is hexadecimal text; it is returned as its decimal number,
                ' optionally in brackets.
                If Brackets Then
                    Return "[" & HexToInteger(sL) & "]"
                Else
                    Return HexToInteger(sL)
                End If
            End If

        Catch ex As Exception
            LogError(ex.Message, "x0198")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Parses hexadecimal text from the right, multiplying each digit by a place value that starts
    ''' at 1 and grows sixteen times per position. For example "2F" gives 15 + 2 × 16 = 47.
    ''' </summary>
    Private Function HexToInteger(sHex As String) As Integer
        Dim HexNo As Integer
        Dim i, HexWaarde, NibbleWaarde As Short
        ' The place value starts at 0 so that the first pass of the loop sets it to 1.
        i = Len(sHex) : NibbleWaarde = 0
        Do While i >= 1
            If NibbleWaarde = 0 Then
                NibbleWaarde = 1
            Else
                NibbleWaarde = NibbleWaarde * 16
            End If
            Dim sChar As String = Mid(sHex, i, 1)
            ' Digits 0-9 keep their own value; a-f and A-F map to 10-15 through their character
            ' codes; any other character counts as 0 instead of raising an error.
            If Asc(sChar) >= 48 And Asc(sChar) <= 57 Then
                HexWaarde = CShort(sChar)
            ElseIf Asc(sChar) >= 97 And Asc(sChar) <= 102 Then
                HexWaarde = Asc(sChar) - 87
            ElseIf Asc(sChar) >= 65 And Asc(sChar) <= 70 Then
                HexWaarde = Asc(sChar) - 55
            Else
                HexWaarde = 0
            End If
            ' The place value is a Short, so text with more than four significant hex digits
            ' overflows it; the method has no handler, and the exception goes to the caller.
            HexNo += HexWaarde * NibbleWaarde
            i -= 1
        Loop
        HexToInteger = HexNo
    End Function

    ''' <summary>
    ''' Returns the hexadecimal form padded to at least two characters, for example 10 gives "0A"
    ''' and 255 gives "FF".
    ''' </summary>
    Public Function Hex2Str(oHex As Object) As String
        Hex2Str = Hex(oHex)
        If Hex2Str.Length = 0 Then Hex2Str = "0" & Hex2Str
        If Hex2Str.Length = 1 Then Hex2Str = "0" & Hex2Str
    End Function

    ''' <summary>
    ''' Records one saved message file for XML indexing. In legacy mode the file name is added to
    ''' the in-memory legacy list unless it was already saved this session; otherwise its properties
    ''' are loaded into the helper and the folder's XML index is written, with the folder directory
    ''' file created first when needed.
    ''' </summary>
    Public Sub SaveXml(ByVal FullName As String, ByRef Props As DSO21Properties.PropertiesToUpdate, _
                       Optional ByVal PropsAlreadySet As Boolean = False)

        ' Does nothing unless pSaveAsXml is set, so callers may call it on every save without
        ' checking the flag.
        If pSaveAsXml = False Then Exit Sub

        Try
            LogMethod("SaveXml", True)

            Dim iFullName As String = FullName
            ' Unless the caller has set them already, the properties are filled from the file; if
            ' that fails the method stops and nothing is indexed.
            If PropsAlreadySet = False Then
                If DSO21Properties.EFSetProps(iFullName, Props) = False Then Exit Sub
            End If

            ' Cuts the path after its last backslash, for example "C:\a\b.msg" gives "C:\a\",
            ' which is the folder the legacy GZ check looks at.
            Dim FileName As String = FullName 'A working variable, that will be converted to the xml directory or file name
            Dim iiSaveAsXml As Int32 = InStrRev(FileName, "\")
            If iiSaveAsXml = 0 Then
                FileName = FullName
            Else
                FileName = Left(FullName, iiSaveAsXml)
            End If

            ' And binds tighter than Or, so this reads as pLegacyRunning And (Not pLegacyFast Or (pLegacyFast And no GZ
            ' file in the folder)). When true, the item is added to the in-memory legacy list.
            ' Otherwise the folder index is written.
            If pLegacyRunning And (Not pLegacyFast Or pLegacyFast And Not Legacy.GZFound(FileName)) Then
                ' The check works on the file name alone, so two files with the same name in
                ' different folders count as one within this session.
                If AlreadySaved(FullName) Then 'This msg has already been saved
                    LogMessage("File already saved, not added to Legacy.xml: " & FullName)
                Else
                    If EF.LegacyRunning() = True Then
                        If EF.SaveAsXmlLegacy() = True Then
                            Call AddToSavedList(FullName)
                            LogMessage("SaveXmlLegacy > Saved in memory!")
                            LogValue(FullName, FullName)
                        End If
                    End If
                    If EF.LastError <> "" Then
                        LogError("SaveXML > error: " & EF.LastError)
                    End If
                End If
            Else
                ' Index branch: the subfolder path gives the directory-index file name, which is
                ' "" when the folder does not exist, so File.Exists below is False and
                ' WriteSubdirs runs.
                Dim sSubDir As String = StringManipulations.RemoveFromWhereRev(FullName, "\", False)
                Dim sXmlDirName As String = MailToFileXmlDirFullname(sSubDir)
                LogValue("SaveXml > Subdir", sSubDir)
                LogValue("SaveXml > mailtofile.xml.gz", sXmlDirName)

                ' Only when no destination name is set is the directory index created, and only
                ' when its file is not there yet.
                If Props.GP_DestinationName = "" Then
                    If System.IO.File.Exists(sXmlDirName) = False Then
                        LogMessage("SaveXml > voor 'EF.WriteSubdirs'")
                        If EF.WriteSubdirs(sSubDir, "") = False Then
                            LogError(EF.LastError)
                        End If
                    End If
                End If

                ' LoadProps must run before SaveFileAsXml, which gets no data of its own here and
                ' writes from the helper's loaded state.
                EF.LoadProps(Props, FullName)
                If EF.SaveFileAsXml("") = False Then
                    LogError("SaveXml > SaveAsXml: " & EF.LastError)
                End If
                LogMessage("SaveXml >   na 'EF.SaveAsXml'")
            End If
        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("SaveXml", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder's mail index file path (GoodPath's form of the folder followed by
    ''' mailtofileindex.xml.gz), or "" without logging when the folder does not exist.
    ''' </summary>
    Public Function MailToFileXmlMailFullname(ByVal FolderPath As String) As String
        Try
            Dim sPath As String = GoodPath(FolderPath, True, "\")
            If System.IO.Directory.Exists(sPath) = False Then Return "" 'Function exit, geen error melden
            sPath &= "mailtofileindex.xml.gz"
            Return sPath
        Catch ex As Exception
            LogError(ex.Message, "MailToFileXmlMailFullname")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same as MailToFileXmlMailFullname but for the directory index file mailtofiledir.xml.gz.
    ''' </summary>
    Public Function MailToFileXmlDirFullname(ByVal FolderPath As String) As String
        Try
            Dim sPath As String = GoodPath(FolderPath, True, "\")
            If System.IO.Directory.Exists(sPath) = False Then Return "" 'Function exit, geen error melden
            sPath &= "mailtofiledir.xml.gz"
            Return sPath
        Catch ex As Exception
            LogError(ex.Message, "MailToFileXmlDirFullname")
            Return ""
        End Try
    End Function

    'Let op, m_SavedList is tijdens de geldigheidsduur van M2FFORM, een samenvatting van alle opgeslagen msg-files
    Public Sub InitSavedList()
        ' Empties the session list that AlreadySaved searches, so after this every file counts as
        ' not yet saved.
        m_SavedList = ""
    End Sub

    ''' <summary>
    ''' Appends only the file name after the last backslash, ending with "|", so the list reads like
    ''' "a.msg|b.msg|".
    ''' </summary>
    Private Sub AddToSavedList(ByVal FullName As String)
        Dim ifn As Short = InStrRev(FullName, "\")
        If ifn = 0 Then
            m_SavedList &= FullName & "|"
        Else
            Dim tempstr As String = Mid(FullName, ifn + 1)
            m_SavedList &= tempstr & "|"
        End If
    End Sub

    ''' <summary>
    ''' Checks, without regard to case, whether the file name after the last backslash is in the
    ''' session list. A "|" is put before the list and around the name so only whole entries match:
    ''' "C:\x\B.msg" looks for "|b.msg|" in "|a.msg|b.msg|" and finds it, while "ab.msg" would not
    ''' match "b.msg".
    ''' </summary>
    Private Function AlreadySaved(ByRef FullName As String) As Boolean ' Bepaalt of FullName - tijdens de huidige sessie - al is bestaan
        If m_SavedList Like "" Then
            Return False
        End If
        Dim ifs As Short = InStrRev(FullName, "\")
        If ifs = 0 Then
            Return InStr("|" & LCase(m_SavedList), "|" & LCase(FullName & "|")) > 0
        End If
        Dim tempstr As String = Mid(FullName, ifs + 1)
        Return InStr("|" & LCase(m_SavedList), "|" & LCase(tempstr & "|")) > 0
    End Function

    ''' <summary>
    ''' These four sign functions return the built-in default when ReturnDefault is set and skip the
    ''' registry; otherwise they read the setting, with that same character as the fallback.
    ''' </summary>
    Public Function SignFrom(Optional ReturnDefault As Boolean = False) As String
        If ReturnDefault = True Then
            Return "«"
        Else
            Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SignFrom", "«")
        End If
    End Function
    Public Function SignTo(Optional ReturnDefault As Boolean = False) As String
        If ReturnDefault = True Then
            Return "»"
        Else
            Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SignTo", "»")
        End If
    End Function

    Public Function SignOpen(Optional ReturnDefault As Boolean = False) As String 'allows customisation
        If ReturnDefault = True Then
            Return "["
        Else
            Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SignOpen", "[")
        End If
    End Function

    Public Function SignClose(Optional ReturnDefault As Boolean = False) As String
        If ReturnDefault = True Then
            Return "]"
        Else
            Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SignClose", "]")
        End If
    End Function

    ''' <summary>
    ''' Logs the RDO session's Offline and ExchangeConnectionMode values, then returns Offline; any
    ''' error reports online (False).
    ''' </summary>
    Public Function IsOffline() As Boolean
        Try
            LogValue("RDO_S.Offline", FolderManipulation.RDO_S.Offline.ToString)
            LogValue("RDO_S.ExchangeConnectionMode", FolderManipulation.RDO_S.ExchangeConnectionMode.ToString)
            Return FolderManipulation.RDO_S.Offline
        Catch ex As Exception
            LogError(ex.Message, "IsOffline")
            Return False
        End Try
    End Function

    Public Function CurrentAppVersion() As String
        Dim v As System.Version = My.Application.Info.Version
        Return v.Major & "." & v.Minor & "." & v.Build
    End Function

    'Mapping table: RegSetting(FD9.FolderBrowseInfo) <==> ADDITIONAL      : InfoSourcePath (1 reg value for all ADDITIONAL)
    'Mapping table: RegSetting(FD9.FolderBrowseInfo) <==> MAIL_ACTIONS   : SavePath1 (1 reg value per MAIL_ACTION)
    'Mapping table: RegSetting(FD9.FolderBrowseInfo) <==> MAIL_ATTACHMENT: FilePath1 (1 reg value for all ATTACHMENT1)
    Public Function FolderBrowseInfo() As String
        ' x0772 holds the Windows major version, so any version below 6 always gives "1". From 6
        ' up, pSimpleFolderBrowser chooses between "3" and "2".
        If x0772 < 6 Then
            Return "1"
        ElseIf pSimpleFolderBrowser Then
            Return "3"
        Else
            Return "2"
        End If
    End Function

    ''' <summary>
    ''' Prefixes the user's FOECounter setting with "FO:", giving "FO:0" when the setting is absent.
    ''' </summary>
    Public Function FileOpenCounter() As String
        Dim sReturn As String = "FO:" & GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "FOECounter", "0")
        Return sReturn
    End Function

    ''' <summary>
    ''' Reads the SaveXml setting fresh on each call, logs which value was found, and gives False on
    ''' any error; LogMethod start and end are paired through Finally.
    ''' </summary>
    Public Function SaveAsXml() As Boolean
        Try
            LogMethod("SaveAsXml", True)
            If INIRegistryLib.M2FRegSetting("SaveXml", False) Then
                LogValue("RegSetting('SaveXml')", True.ToString)
                Return True
            End If
            LogValue("RegSetting('SaveXml')", False.ToString)
            Return False
        Catch ex As Exception
            LogError(ex.Message, "SaveAsXml")
            Return False
        Finally
            LogMethod("SaveAsXml", False)
        End Try
    End Function

    'Preventing an event being logged twice for one action, assuming events
    'have been logged before during one initial execution, ex. DBCalls.M2FRegMappingStart
    Public Function GetTimeDifference() As Integer
        Try
            ' The setting is read as a string (default "500") and converted to Integer; a
            ' non-numeric value throws, and the method returns 0. The value is logged only once
            ' per process through m_Logged.
            Dim iDiff As Integer = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "TimeDifference", "500")
            If m_Logged = False Then
                LogValue("TimeDifference", iDiff.ToString)
                m_Logged = True
            End If
            Return iDiff
        Catch ex As Exception
            LogError(ex.Message, "GetTimeDifference")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' True when the stopwatch shows less elapsed time than timeDiff, for example 320 against 500
    ''' gives True; a missing stopwatch or any error gives False.
    ''' </summary>
    Public Function VeryQuickly(ByVal sw As M2FLib.StopWatch, ByVal timeDiff As Long) As Boolean
        Try
            If sw Is Nothing Then Return False
            Dim lElapsed As Integer = sw.Elapsed()
            LogValue("Elapsed", lElapsed.ToString)
            Return lElapsed < timeDiff
        Catch ex As Exception
            LogError(ex.Message, "VeryQuickly")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks for the Office language ID in order: the 32-bit-on-64-bit SKULanguage, the native
    ''' SKULanguage, InstallLanguage, then the first installed UI value name. A result of zero or
    ''' less moves on to the next source, and "0" is returned when all fail or no Outlook version is
    ''' registered.
    ''' </summary>
    Public Function OutlookLanguage(Optional ByVal bShort As Boolean = False, Optional ByVal Brackets As Boolean = False) As String
        Try
            Dim OL As String = RegisteredOLVersion()
            If OL Like "" Then Return "0"
            OL = RegisteredOLVersion(True)
            ' The registry path uses the "N.0" form from RegisteredOLVersion(True), and the -1
            ' default makes a missing value fall through to the next lookup.
            Dim NR As Integer = INIRegistryLib.ReadRegString(Registry.LocalMachine, "SOFTWARE\Wow6432Node\Microsoft\Office\" & OL & "\Common\LanguageResources", "SKULanguage", -1)
            If NR <= 0 Then NR = INIRegistryLib.ReadRegString(Registry.LocalMachine, "SOFTWARE\Microsoft\Office\" & OL & "\Common\LanguageResources", "SKULanguage", -1)
            If NR <= 0 Then NR = INIRegistryLib.ReadRegString(Registry.LocalMachine, "SOFTWARE\Microsoft\Office\" & OL & "\Common\LanguageResources", "InstallLanguage", -1)
            If NR <= 0 Then NR = ReadUIs(OL, True)
            If NR <= 0 Then Return "0"
            Dim sR As String = NR
            If Brackets = True Then
                sR = "[" & sR & "]"
            End If
            Return sR

        Catch ex As Exception
            LogError(ex.Message, "OutlookLanguage")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Asks the running Outlook for its UI language ID; if that throws, for example when AddIn or
    ''' its settings are unavailable, it falls back to the registry search in OutlookLanguage.
    ''' </summary>
    Friend Function OutlookLanguageID(Optional Brackets As Boolean = False) As String
        Try
            Dim iLanguageID As Integer = AddIn.Application.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)
            If Brackets Then
                Return "[" & iLanguageID.ToString & "]"
            End If
            Return iLanguageID.ToString
        Catch ex As Exception
            LogError(ex.Message, "OutlookLanguageID (now trying old function)")
            Return OutlookLanguage(True, Brackets)
        End Try
    End Function

    ''' <summary>
    ''' Returns an InstalledUIs value name as an Integer: the first name when ReturnFirstInstance is
    ''' set, otherwise the last one. A missing key, a non-numeric name or any other error gives -1,
    ''' and an empty key gives -1 from the start value.
    ''' </summary>
    Private Function ReadUIs(ByVal OutlookVersion As String, Optional ByVal ReturnFirstInstance As Boolean = False) As Integer
        Try
            Dim sValueName As String = "-1"

            'Als eerste keys in "SOFTWARE\Microsoft\Office\" & OL & "\Common\LanguageResources"
            Using BaseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, ""), UIsKey As RegistryKey = BaseKey.OpenSubKey("SOFTWARE\Microsoft\Office\" & OutlookVersion & "\Common\LanguageResources\InstalledUIs\")
                ' OpenRemoteBaseKey with an empty machine name opens the local hive; if OpenSubKey
                ' finds no key, UIsKey is Nothing and this line throws into the Catch.
                Dim vNames As String() = UIsKey.GetValueNames
                For Each vs As String In vNames
                    sValueName = vs
                    If ReturnFirstInstance Then Exit For
                Next
            End Using
            Return sValueName
        Catch ex As Exception
            LogError(ex.Message, "ReadUIs")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Because the deadline uses UtcNow, local clock changes such as daylight-saving shifts do not
    ''' shorten or lengthen the pause. The loop keeps a CPU core busy for the whole time.
    ''' </summary>
    Public Sub Wait(ByRef Pause As Single)
        'Pause is een getalwaarde in seconden 
        Dim Finish As Date = Date.UtcNow.AddSeconds(Pause)
        ' This is a busy wait in seconds that keeps the UI responsive through DoEvents.
        Do Until Date.UtcNow >= Finish
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Filters each path segment so only digits, dot, space and the characters in the AllowedChars
    ''' setting remain; an empty setting returns the path unchanged.
    ''' </summary>
    Public Function ApplyAllowedChars(ByRef FullName As String) As String
        Try
            Dim sAllowed As String = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "AllowedChars", "")
            Dim sResult As String = FullName
            ' Pause is passed ByRef elsewhere too; here FullName is ByRef, but it is only read,
            ' never assigned.
            If sAllowed = "" Then Return FullName
            sAllowed = LCase(sAllowed)
            ' Only paths that contain a backslash are filtered; a bare name with no backslash is
            ' returned as it came in.
            If InStr(sResult, "\") > 0 Then
                Dim TempArray As String() = Split(sResult, "\")
                sResult = ""
                For i = LBound(TempArray) To UBound(TempArray)
                    ' The first segment may keep ":" so a drive such as "C:" survives, and the
                    ' last segment is treated as the file name so its ".msg" extension is kept.
                    sResult &= RemoveChars(TempArray(i), sAllowed, i = LBound(TempArray), i = UBound(TempArray)) & "\"
                Next
                ' Removes the backslash added after the last segment, so the result has the same
                ' number of separators as the input.
                sResult = Left(sResult, Len(sResult) - 1)
            End If
            Return sResult
        Catch ex As Exception
            LogError(ex.Message, "ApplyAllowedChars")
            Return FullName
        End Try
    End Function

    ''' <summary>
    ''' Keeps the characters of sInput found in the always-allowed set or in sAllowed (which is
    ''' expected in lower case), comparing in lower case but copying the original character. For
    ''' example, allowed "abc" and a file segment "Cab-12.msg" give "Cab12.msg".
    ''' </summary>
    Private Function RemoveChars(ByRef sInput As String, ByRef sAllowed As String, ByRef RootPath As Boolean, ByRef IsFilename As Boolean) As String
        Dim sAlwaysAllowed As String = "0123456789. "
        If RootPath Then
            sAlwaysAllowed &= ":"
        End If
        On Error GoTo L0
        Dim sTemp As String = sInput
        ' The extension is cut off before filtering and added back after, so the dot and letters
        ' of ".msg" cannot be removed even if those letters are not allowed.
        If IsFilename And Right(LCase(sTemp), 4) Like ".msg" Then
            sTemp = Left(sTemp, Len(sTemp) - 4)
        End If

        RemoveChars = ""
        Dim i As Short
        ' i is a Short, so a segment longer than 32767 characters overflows and goes to the error
        ' handler, which returns the input unchanged.
        For i = 1 To Len(sTemp)
            If InStr(sAlwaysAllowed, Mid(LCase(sTemp), i, 1)) > 0 Then
                'do not remove
                RemoveChars &= Mid(sTemp, i, 1)
            ElseIf InStr(sAllowed, Mid(LCase(sTemp), i, 1)) > 0 Then
                'do not remove
                RemoveChars &= Mid(sTemp, i, 1)
            End If
        Next i
        If IsFilename And Right(LCase(sInput), 4) Like ".msg" Then
            RemoveChars &= Right(sInput, 4)
        End If
        Exit Function
' On any error the original segment is returned so the path still has all its parts.
L0:
        LogError("RemoveChars: " & Err.Description, Err.Number)
        RemoveChars = sInput
    End Function

    ''' <summary>
    ''' Creates the info screen on first use and reuses it until DestroySScr. If creation fails the
    ''' field is returned, which can be Nothing.
    ''' </summary>
    Public Function SScr() As clsInfoScreen
        Try
            If m_InfoScreen Is Nothing Then m_InfoScreen = New clsInfoScreen
            Return m_InfoScreen
        Catch ex As Exception
            LogError(ex.Message, "SScr")
            Return m_InfoScreen
        End Try
    End Function

    ''' <summary>
    ''' Closes the screen and clears the field; even when Close throws the field is cleared, so the
    ''' next SScr call builds a new screen.
    ''' </summary>
    Public Sub DestroySScr()
        Try
            If m_InfoScreen IsNot Nothing Then m_InfoScreen.Close() : m_InfoScreen = Nothing
        Catch ex As Exception
            m_InfoScreen = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same lazy pattern as SScr for the status screen; a failed creation returns Nothing.
    ''' </summary>
    Public Function StScr() As clsStatusScreen
        Try
            If m_StatusScreen Is Nothing Then m_StatusScreen = New clsStatusScreen
            Return m_StatusScreen
        Catch ex As Exception
            LogError(ex.Message, "New clsStatusScreen")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clears the field even when Close throws, so StScr can build a fresh screen afterwards.
    ''' </summary>
    Public Sub DestroyStScr()
        Try
            If m_StatusScreen IsNot Nothing Then m_StatusScreen.Close() : m_StatusScreen = Nothing
        Catch ex As Exception
            m_StatusScreen = Nothing
        End Try
    End Sub

    'Added to identify the current quarter - required for customer-specific functions
    Friend Function YearQuarterNow() As String
        ' Returns the four-digit year followed by the quarter number, for example a date in May
        ' gives the year followed by "2".
        Dim iMonth As Int32 = Now.Month
        Dim Year As String = Now.ToString("yyyy")
        If iMonth >= 1 And iMonth <= 3 Then
            Return Year & "1"
        ElseIf iMonth >= 4 And iMonth <= 6 Then
            Return Year & "2"
        ElseIf iMonth >= 7 And iMonth <= 9 Then
            Return Year & "3"
        ElseIf iMonth >= 9 And iMonth <= 12 Then
            Return Year & "4"
        End If
        Return Year & "?"
    End Function

    'Checks whether a string only contains numbers - required for customer-specific functions, could possibly be used elsewhere
    Friend Function ValidUpdateString(ByVal UpdateString As String) As Boolean
        ' True only for a non-empty string made only of the digits 0-9: "0042" passes, while "4a",
        ' "-1" and " 7" fail.
        If UpdateString = "" Then Return False
        For Each c In UpdateString
            If c < "0" Or c > "9" Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Destroys the two shared objects in that order; if the first call throws, the second is
    ''' skipped and False is returned.
    ''' </summary>
    Friend Function DestroyLanReg() As Boolean
        Try
            DestroyLAN()
            DestroyREG()
            Return True
        Catch ex As Exception
            LogError(ex.Message, "DestroyLanReg")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lazily creates the single ExternalFunctions instance that SaveXml and the rest of the code
    ''' share, so its LastError and loaded properties carry over from one call to the next.
    ''' </summary>
    Public Function EF() As ExternalFunctions
        Try
            If m_EF Is Nothing Then m_EF = New ExternalFunctions
            Return m_EF
        Catch ex As Exception
            LogError(ex.Message, "EF")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lazily creates the shared mcInterface instance; DestroyMCI only drops the reference, so a
    ''' later MCI call creates a new instance.
    ''' </summary>
    Public Function MCI() As mcInterface
        Try
            If m_MCI Is Nothing Then m_MCI = New mcInterface
            Return m_MCI
        Catch ex As Exception
            LogError(ex.Message, "MCI")
            Return Nothing
        End Try
    End Function

    Public Sub DestroyMCI() 'Do not call this until application ends
        Try
            If m_MCI Is Nothing = False Then m_MCI = Nothing
        Catch ex As Exception
            LogError(ex.Message, "DestroyMCI")
        End Try
    End Sub

    ''' <summary>
    ''' LogError to LogValue do nothing while no logger exists or LogMuted is True. They swallow their own
    ''' exceptions so that logging never breaks the caller.
    ''' </summary>
    Public Sub LogError(ErrorMsg As String, Optional FunctionName As String = "")
        Try
            If Logger Is Nothing Then Exit Sub
            If LogMuted = True Then Exit Sub
            Logger.ErrorR(ErrorMsg, FunctionName)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' SaveXml and SaveAsXml call this with Start True on entry and False in Finally, so the trace
    ''' shows a matching pair even when the method fails.
    ''' </summary>
    Public Sub LogMethod(ProcName As String, Optional Start As Boolean = True)
        Try
            If Logger Is Nothing Then Exit Sub
            If LogMuted = True Then Exit Sub
            Logger.MethodTrace(ProcName, Start)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' CommandType is ByRef with a default, so a caller passing a variable lets the logger change
    ''' it.
    ''' </summary>
    Public Sub LogMessage(Message As String, Optional ByRef CommandType As CLogger.LogCommandType = CLogger.LogCommandType.StandardLog_Command)
        Try
            If Logger Is Nothing Then Exit Sub
            If LogMuted = True Then Exit Sub
            Logger.Log(Message, CommandType)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes a name and value pair; callers convert values to text first, for example with
    ''' ToString.
    ''' </summary>
    Public Sub LogValue(Variabele As String, Waarde As String)
        Try
            If Logger Is Nothing Then Exit Sub
            If LogMuted = True Then Exit Sub
            Logger.Value(Variabele, Waarde)
        Catch ex As Exception
        End Try
    End Sub

    'Email Hashcode determination for locating for example conversations
    'Using the StoreID and hashcode of the store to compare the StoreIDs
    Friend Sub LogHashCode(ByVal ID As String, _
                                  Optional IDName As String = "StoreID", Optional ByVal bFull As Boolean = False)
        Try
            ' Logs the .NET string hash of the ID in brackets instead of the ID itself; equal IDs
            ' give equal hashes, so log lines can be matched up. An empty ID is logged as an empty
            ' value.
            If ID = "" Then
                LogValue("Hashcode of " & IDName, "")
            Else
                LogValue("Hashcode of " & IDName, "[" & ID.GetHashCode.ToString & "]")
            End If
        Catch ex As Exception
            LogError(ex.Message, "LogHashCode")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the CopyPST setting on every call, without caching.
    ''' </summary>
    Public Function PSTCopy() As Boolean
        Return INIRegistryLib.M2FRegSetting("CopyPST", False)
    End Function

    'Saving emails split into multiple parts in xml-format, required to 
    'make these xml-files properly displayable by Internet Explorer
    Friend Function ConvertToUnicode(ByVal sInput As String) As String
        Try
            If sInput = "" Then Return ""
            ' Encodes to UTF-16 and decodes again; a well-formed string comes back unchanged,
            ' while lone surrogate characters are replaced during the round trip.
            Dim bytStr() As Byte = System.Text.Encoding.Unicode.GetBytes(sInput)
            Return System.Text.Encoding.Unicode.GetString(bytStr)
        Catch ex As Exception
            LogError(ex.Message, "ConvertToUnicode")
            Return sInput 'No change
        End Try
    End Function

    ''' <summary>
    ''' Adds a quoted pair to the log text kept for database calls, for example "Id" and "7" add
    ''' 'Id'='7'; to the end.
    ''' </summary>
    Friend Sub Add2Log(x0047 As String, KeyValue As String)
        x0805 &= "'" & x0047 & "'='" & KeyValue & "';"
    End Sub

    ''' <summary>
    ''' Lazily creates the shared handle pool; the same instance is returned until the process ends.
    ''' </summary>
    Friend Function OLHandles() As HwndPool 'Haalt een "Outlook-Handles-Pool" op, ter bescherming tegen meerdere Outlook-versies
        Try
            If m_OLHandles Is Nothing Then m_OLHandles = New HwndPool
            Return m_OLHandles
        Catch ex As Exception
            LogError(ex.Message, "OLHandles")
            Return Nothing
        End Try
    End Function

    Friend Sub ClearTheHandles()
        Try 'Be called in DestroySingletons only
            ' If OLHandles was never called the field is Nothing, and the exception this throws is
            ' swallowed, so calling this first is harmless.
            m_OLHandles.ClearHandles()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Pairs a description with a file extension.
    ''' </summary>
    Public Structure FileFilter
        Dim description As String
        Dim Extension As String
    End Structure

    ''' <summary>
    ''' The numeric values 0 and 1 are fixed, so stored or compared values keep their meaning.
    ''' </summary>
    Public Enum CopyStyle
        Move = 0
        Copy = 1
    End Enum

    ''' <summary>
    ''' Holds a message's conversation ID, conversation topic and archive ID; they are set once in
    ''' the constructor and read-only afterwards.
    ''' </summary>
    Friend Class MailIDs
        Private m_MailArchID As String = ""
        Private m_ConvID As String = ""
        Private m_ConvTopic As String = ""
        ''' <summary>
        ''' The constructor takes the conversation ID first and the archive ID last, which is a
        ''' different order from the fields, so callers must pass the arguments in that order.
        ''' </summary>
        Public Sub New(ByVal ConvID As String, ByVal ConvTopic As String, ByVal MailArchID As String)
            m_MailArchID = MailArchID
            m_ConvID = ConvID
            m_ConvTopic = ConvTopic
        End Sub
        Friend ReadOnly Property MailArchID() As String
            Get
                Return m_MailArchID
            End Get
        End Property
        Friend ReadOnly Property ConvID() As String
            Get
                Return m_ConvID
            End Get
        End Property
        Friend ReadOnly Property ConvTopic() As String
            Get
                Return m_ConvTopic
            End Get
        End Property
    End Class
End Module
