Imports M2FRoutines

''' <summary>
''' Cached access to every setting of the add-in. Each value is read once per instance, through
''' policy, registry and INI file in that order, and falls back to a default that may depend on the
''' license; a change in storage after the first read is not seen. Setters store through
''' UpdateSetting or UpdateUserSetting and cache what those return, not what was asked for.
''' ConfigKey, ReFw and ActionOnSend can hold a value the license may not store, but only in memory
''' and only until the shared demo clock runs out.
''' </summary>
Public Class IReg

    Const ExtensieINI As String = "ini"

    ''' <summary>
    ''' These fixed numbers are mapped to the sections SETTINGS, USER_SETTINGS and EMAIL_INFO by
    ''' RegINIValue and SetRegValueW.
    ''' </summary>
    Public Enum RegKey
        ''' <summary>
        ''' Settings is 0, the value any RegKey variable holds before it is assigned, so an
        ''' uninitialised RegKey passed to RegINIValue selects the SETTINGS section.
        ''' </summary>
        Settings = 0
        User_Settings = 1
        Email_Info = 2
    End Enum

#Region " Privates "

    ''' <summary>
    ''' Start times of the demo clock. All four hold the year-100 marker from New until a restricted
    ''' value is set.
    ''' </summary>
    Private ConfigKeyTimer As DateTime
    Private ActionOnSendTimer As DateTime
    Private ReFwTimer As DateTime
    Private GeneralTimer As DateTime
    ''' <summary>
    ''' Register fills this from IGetMailToFileLicense and then calls SetLicenseUnknown, which
    ''' clears ValueIsKnownMailToFileLicense, so right after a registration the flag is False even
    ''' though this field has just been assigned.
    ''' </summary>
    Private ClassVarMailToFileLicense As Integer
    Private ClassVarLogReader As Integer

    Private ClassVarAllowClientRoot As Boolean

    Private ClassVarHernoemAttachments As Boolean
    Private ClassVarAttPostFix As Boolean
    ''' <summary>
    ''' The ConfigKey getter caches whatever text the lookup returns without checking it against the
    ''' five ConfigKeyValue texts, so an unexpected stored text is returned unchanged; only the
    ''' setter filters its input.
    ''' </summary>
    Private ClassVarConfigKey As String
    Private ClassVarConfigKeyChanged As Boolean
    Private ClassVarCheckZip As Boolean
    Private ClassVarForceError As Boolean
    Private ClassVarLanguage As Integer

    Private ClassVarMaxBodyLines As Integer

    Private ClassVarEWImportMap As String
    Private ClassVarEWImportNaam As String
    Private ClassVarEWImportStart As String

    Private ClassVarSubOut As String
    Private ClassVarSubIn As String

    Private ClassVarTrashSubIn As String
    Private ClassVarTrashSubOut As String

    Private ClassVarMailToTrash As Boolean
    Private ClassVarMailMove As Boolean

    Private ClassVarIniFileLocation As String

    Private ClassVarFCBladeren As Integer

    Private ClassVarUNCPathLengths As String

    Private ClassVarFOEMinWidth As Integer
    Private ClassVarFOEFormWidth As Integer
    Private ClassVarFOEFormHeight As Integer
    Private ClassVarFOEFormTop As Integer
    Private ClassVarFOEFormLeft As Integer
    Private ClassVarFOEDirWdth As Integer
    Private ClassVarFOEDrvWdth As Integer
    Private ClassVarFOECol1Wdth As Integer
    Private ClassVarFOECol2Wdth As Integer
    Private ClassVarFOECol3Wdth As Integer
    Private ClassVarFOECol4Wdth As Integer
    Private ClassVarFOECol5Wdth As Integer

    Private ClassVarFileToOpen As String
    Private ClassVarOutlookStarting As Boolean
    Private ClassVarFileMetHwnd As String
    Private ClassVarEmailCounter As Integer

    ''' <summary>
    ''' After a getter read this holds 1 or 0, because the getter turns any other stored text into
    ''' the default "1" before converting.
    ''' </summary>
    Private ClassVarBewaarReFw As Integer
    Private ClassVarBewaarInOutlook As Integer
    Private ClassVarBewaarParentInOutlook As Integer

    Private ClassVarAttachmentsOpslaan As String
    Private ClassVarSaveParentAtts As String

    Private ClassVarDebugMode As Boolean
    Private ClassVarAttsInfo As Boolean
    Private ClassVarReplaceMsgs As Boolean
    Private ClassVarQLogging As Boolean
    Private ClassVarQLogPath As String

    Private ClassVarSSFileOpenDialog As Boolean

    Private ClassVarCheckUpdate As String

    Private ClassVarMapKlPrNames As String
    Private ClassVarMapCorrNames As String

    Private ClassVarEmailFolder As String
    Private ClassVarMAPIFolder As String
    Private ClassVarSavedMAPI As String

    Private ClassVarStdKnopZichtbaar As Boolean

    Private ClassVarUseDB As Boolean
    Private ClassVarBrievenboekINI As Boolean
    Private ClassVarContinueLegacy As Boolean

    Private ClassVarAddProject2Subject As Boolean

    Private ClassVarVoorloop As String
    Private ClassVarGebruikJaar As String
    Private ClassVarGebruikAchterRef As String

    Private ClassVarDBPath As String

    Private ClassVarFlexDB As String

    Private ClassVarShortcutFolder As String

    Private ClassVarInitialSelection As String

    Private ClassVarDotNET_URL As String

    Private ClassVarAutoDirectories As String

    Private ClassVarAutoOLSubFolderIn As String
    Private ClassVarAutoOLSubFolderOut As String

    Private ClassVarDBIDColumn As String
    Private ClassVarBBKlantDirDBVeld As String
    Private ClassVarBBKlantSubdirDBVeld As String
    Private ClassVarBBCorrDirDBVeld As String
    Private ClassVarBBCorrSubdirDBVeld As String
    Private ClassVarBBVoorloopSeparator As String
    Private ClassVarBBJaarnummerSeparator As String
    Private ClassVarBBRestartAtNewYear As String

    Private ClassVarDBTable As String

    Private ClassVarBehouden As String
    Private ClassVarBehoudParent As String

    Private ClassVarPrintMail As String
    Private ClassVarPrintParent As String

    Private ClassVarReFw As String

    Private ClassVarRootCorr As String
    Private ClassVarRootCorrValueDefault As String
    Private ClassVarRootKlPr As String
    Private ClassVarRootKlPrValueDefault As String
    Private ClassVarRootFldr As String
    Private ClassVarRootFldrValueDefault As String

    Private ClassVarInkorten As Integer

    Private ClassVarJaNeeVraag As Integer

    Private ClassVarMidDirKl As String
    Private ClassVarMidDirKlValueDefault As String
    Private ClassVarMidDirCr As String
    Private ClassVarMidDirCrValueDefault As String

    Private ClassVarKlPrFldrTekstvak As String

    ''' <summary>
    ''' Cached as a Boolean, while EvaluateTimer and MaybeUpdated work on text; the ActionOnSend
    ''' getter converts it with BooleanToString before each demo check.
    ''' </summary>
    Private ClassVarActionOnSend As Boolean

    Private ClassVarDateInFilename As Boolean
    Private ClassVarTOSeen As Boolean
    Private ClassVarTip As Short
    Private ClassVarDateFirst As Boolean
    Private ClassVarNoDefaultDir As Boolean
    Private ClassVarNoSuggestionDir As Boolean
    Private ClassVarMaxSubLength As Integer

    Private ClassVarMRUList As String
    Private ClassVarRecoveryList As String

    Private ClassVarSecurityScripting As Boolean
    Private ClassVarSecurityExe As Boolean

    Private ClassVarAutoEndSubdirUse As Boolean
    Private ClassVarAutoEndSubProjectdirUse As Boolean

    Private ClassVarRefDirUse As Boolean
    Private ClassVarAddM2FInfo As Boolean
    Private ClassVarSubForPathIn As String
    Private ClassVarSubForPathOut As String
    Private ClassVarRefRootDir As String
    Private ClassVarRefRootSubdirLevel As Integer

    Private ClassVarAlsoSaveAs As Boolean
    Private ClassVarSaveAtt As Boolean
    Private ClassVarSaveAttParent As Boolean
    Private ClassVarPrintMailYN As Boolean
    Private ClassVarPrintParentYN As Boolean
    Private ClassVarShowLanguage As Boolean
    Private ClassVarShowAtt As Boolean

    Private ClassVarLblCorr As String
    Private ClassVarLblKlPr As String
    Private ClassVarLblFldr As String

    Private ClassVarSSHght As Integer

    Private ClassVarStrRegUsrStgsLoc As String

    Private ClassVarFileOpenActivate As Boolean
    Private ClassVarFileOpenExtended As Boolean

    Private ClassVarDisableItemCloseEvt As Boolean

    Private ClassVarMaxReceivers As Integer

    Private ClassVarUsePrefix As Boolean
    Private ClassVarPrefixDate As String
    Private ClassVarPrefixInBeforeSubject As String
    Private ClassVarPrefixOutBeforeSubject As String
    Private ClassVarPrefixEmailBeforeDate As String
    Private ClassVarPrefixEmailAfterDate As String
    Private ClassVarPrefixAttBeforeDate As String
    Private ClassVarPrefixAttAfterDate As String


    Private ClassVarRegINaam As String
    Private ClassVarRegRCode As String

    Private ClassVarTekenVan As String
    Private ClassVarTekenAan As String
    Private ClassVarTekenOpen As String
    Private ClassVarTekenSluit As String

    Private ClassVarSaveAsMsg As Boolean
    Private ClassVarSaveAsTxt As Boolean

    ''' <summary>
    ''' One flag per cached field. False means the next get reads storage, and True means the field
    ''' is returned as it is. Clearing a flag forces a re-read.
    ''' </summary>
    Private ValueIsKnownMailToFileLicense As Boolean
    Private ValueIsKnownLogReader As Boolean

    Private ValueIsKnownAllowClientRoot As Boolean

    Private ValueIsKnownHernoemAttachments As Boolean
    Private ValueIskNownAttPostFix As Boolean
    Private ValueIsKnownConfigKey As Boolean
    Private ValueIsKnownConfigKeyChanged As Boolean
    Private ValueIsKnownCheckZip As Boolean
    Private ValueIsKnownForceError As Boolean
    Private ValueIsKnownLanguage As Boolean

    Private ValueIsKnownMaxBodyLines As Boolean

    Private ValueIsKnownEWImportMap As Boolean
    Private ValueIsKnownEWImportNaam As Boolean
    Private ValueIsKnownEWImportStart As Boolean

    Private ValueIsKnownSubOut As Boolean
    Private ValueIsKnownSubIn As Boolean

    Private ValueIsKnownTrashSubIn As Boolean
    Private ValueIsKnownTrashSubOut As Boolean

    Private ValueIsKnownMailToTrash As Boolean
    Private ValueIsKnownMailMove As Boolean

    Private ValueIsKnownIniFileLocation As Boolean

    Private ValueIsKnownFCBladeren As Boolean

    Private ValueIsKnownUNCPathLengths As Boolean

    Private ValueIsKnownFOEMinWidth As Boolean
    Private ValueIsKnownFOEFormWidth As Boolean
    Private ValueIsKnownFOEFormHeight As Boolean
    Private ValueIsKnownFOEFormTop As Boolean
    Private ValueIsKnownFOEFormLeft As Boolean
    Private ValueIsKnownFOEDirWdth As Boolean
    Private ValueIsKnownFOEDrvWdth As Boolean
    Private ValueIsKnownFOECol1Wdth As Boolean
    Private ValueIsKnownFOECol2Wdth As Boolean
    Private ValueIsKnownFOECol3Wdth As Boolean
    Private ValueIsKnownFOECol4Wdth As Boolean
    Private ValueIsKnownFOECol5Wdth As Boolean

    Private ValueIsKnownFileToOpen As Boolean
    Private ValueIsKnownOutlookStarting As Boolean
    Private ValueIsKnownFileMetHwnd As Boolean
    Private ValueIsKnownEmailCounter As Boolean

    Private ValueIsKnownBewaarReFw As Boolean
    Private ValueIsKnownBewaarInOutlook As Boolean
    Private ValueIsKnownBewaarParentInOutlook As Boolean

    Private ValueIsKnownAttachmentsOpslaan As Boolean
    Private ValueIsKnownSaveParentAtts As Boolean

    Private ValueIsKnownDebugMode As Boolean
    Private ValueIsKnownAttsInfo As Boolean
    Private ValueIsKnownReplaceMsgs As Boolean
    Private ValueIsKnownQLogging As Boolean
    Private ValueIsKnownQLogPath As Boolean

    Private ValueIsKnownSSFileOpenDialog As Boolean

    Private ValueIsKnownCheckUpdate As Boolean

    Private ValueIsKnownMapKlPrNames As Boolean
    Private ValueIsKnownMapCorrNames As Boolean

    Private ValueIsKnownEmailFolder As Boolean

    Private ValueIsKnownMAPIFolder As Boolean
    Private ValueIsKnownSavedMAPI As Boolean

    Private ValueIsKnownStdKnopZichtbaar As Boolean

    Private ValueIsKnownUseDB As Boolean
    Private ValueIsKnownBrievenboekINI As Boolean
    Private ValueIsKnownContinueLegacy As Boolean

    Private ValueIsKnownAddProject2Subject As Boolean

    Private ValueIsKnownVoorloop As Boolean
    Private ValueIsKnownGebruikJaar As Boolean
    Private ValueIsKnownGebruikAchterRef As Boolean

    Private ValueIsKnownDBPath As Boolean

    Private ValueIsKnownFlexDB As Boolean

    Private ValueIsKnownShortcutFolder As Boolean

    Private ValueIsKnownInitialSelection As Boolean

    Private ValueIsKnownDotNET_URL As Boolean

    Private ValueIsKnownAutoDirectories As Boolean

    Private ValueIsKnownAutoOLSubFolderIn As Boolean
    Private ValueIsKnownAutoOLSubFolderOut As Boolean

    Private ValueIsKnownDBIDColumn As Boolean
    Private ValueIsKnownBBKlantDirDBVeld As Boolean
    Private ValueIsKnownBBKlantSubdirDBVeld As Boolean
    Private ValueIsKnownBBCorrDirDBVeld As Boolean
    Private ValueIsKnownBBCorrSubdirDBVeld As Boolean
    Private ValueIsKnownBBVoorloopSeparator As Boolean
    Private ValueIsKnownBBJaarnummerSeparator As Boolean
    Private ValueIsKnownBBRestartAtNewYear As Boolean

    Private ValueIsKnownDBTable As Boolean

    Private ValueIsKnownBehouden As Boolean
    Private ValueIsKnownBehoudParent As Boolean

    Private ValueIsKnownPrintMail As Boolean
    Private ValueIsKnownPrintParent As Boolean

    Private ValueIsKnownReFw As Boolean

    Private ValueIsKnownRootCorr As Boolean
    Private ValueIsKnownRootCorrValueDefault As Boolean
    Private ValueIsKnownRootKlPr As Boolean
    Private ValueIsKnownRootKlPrValueDefault As Boolean
    Private ValueIsKnownRootFldr As Boolean
    Private ValueIsKnownRootFldrValueDefault As Boolean

    Private ValueIsKnownInkorten As Boolean

    Private ValueIsKnownJaNeeVraag As Boolean

    Private ValueIsKnownMidDirKl As Boolean
    Private ValueIsKnownMidDirKlValueDefault As Boolean
    Private ValueIsKnownMidDirCr As Boolean
    Private ValueIsKnownMidDirCrValueDefault As Boolean

    Private ValueIsKnownKlPrFldrTekstvak As Boolean
    Private ValueIsKnownKlPrFldrTekstvakValueDefault As Boolean

    Private ValueIsKnownActionOnSend As Boolean

    Private ValueIsKnownDateInFilename As Boolean
    Private ValueIsKnownTOSeen As Boolean
    Private ValueIsKnownTip As Boolean
    Private ValueIsKnownDateFirst As Boolean
    Private ValueIsKnownNoDefaultDir As Boolean
    Private ValueIsKnownNoSuggestionDir As Boolean
    Private ValueIsKnownMaxSubLength As Boolean

    Private ValueIsKnownMRUList As Boolean
    Private ValueIsKnownRecoveryList As Boolean

    Private ValueIsKnownSecurityScripting As Boolean
    Private ValueIsKnownSecurityExe As Boolean

    Private ValueIsKnownAutoEndSubdirUse As Boolean
    Private ValueIsKnownAutoEndSubProjectdirUse As Boolean

    Private ValueIsKnownRefDirUse As Boolean
    Private ValueIsKnownAddM2FInfo As Boolean
    Private ValueIsKnownSubForPathIn As Boolean
    Private ValueIsKnownSubForPathOut As Boolean
    Private ValueIsKnownRefRootDir As Boolean
    Private ValueIsKnownRefRootSubdirLevel As Boolean

    Private ValueIsKnownAlsoSaveAs As Boolean
    Private ValueIsKnownSaveAtt As Boolean
    Private ValueIsKnownSaveAttParent As Boolean
    Private ValueIsKnownPrintMailYN As Boolean
    Private ValueIsKnownPrintParentYN As Boolean
    Private ValueIsKnownShowLanguage As Boolean
    Private ValueIsKnownShowAtt As Boolean

    Private ValueIsKnownLblCorr As Boolean
    Private ValueIsKnownLblKlPr As Boolean
    Private ValueIsKnownLblFldr As Boolean

    Private ValueIsKnownSSHght As Boolean

    Private ValueIsKnownStrRegUsrStgsLoc As Boolean

    Private ValueIsKnownFileOpenActivate As Boolean
    Private ValueIsKnownFileOpenExtended As Boolean

    Private ValueIsKnownDisableItemCloseEvt As Boolean

    Private ValueIsKnownMaxReceivers As Boolean

    Private ValueIsKnownUsePrefix As Boolean
    Private ValueIsKnownPrefixDate As Boolean
    Private ValueIsKnownPrefixInBeforeSubject As Boolean
    Private ValueIsKnownPrefixOutBeforeSubject As Boolean
    Private ValueIsKnownPrefixEmailBeforeDate As Boolean
    Private ValueIsKnownPrefixEmailAfterDate As Boolean
    Private ValueIsKnownPrefixAttBeforeDate As Boolean
    Private ValueIsKnownPrefixAttAfterDate As Boolean

    Private ValueIsKnownRegINaam As Boolean
    Private ValueIsKnownRegRCode As Boolean

    Private ValueIsKnownTekenVan As Boolean
    Private ValueIsKnownTekenAan As Boolean
    Private ValueIsKnownTekenOpen As Boolean
    Private ValueIsKnownTekenSluit As Boolean

    Private ValueIsKnownSaveAsMsg As Boolean
    Private ValueIsKnownSaveAsTxt As Boolean

    ''' <summary>
    ''' EvaluateTimer sets m_RestartTimer when the demo period has run out, so the next restricted
    ''' change restarts the clock. m_TSet reports that the clock was started.
    ''' </summary>
    Private m_RestartTimer As Boolean
    Private m_TSet As Boolean

#End Region

    Public ReadOnly Property LogReaderIDString() As String
        Get
            ' LegacyValueDefault also knows the key "LogReader" but gives "1" for it, while
            ' LogReaderValueDefault below gives "31"; the two defaults are separate and do not
            ' follow each other.
            Return "LogReader"
        End Get
    End Property
    Public ReadOnly Property LogReaderValueDefault() As String
        Get
            Return "31"
        End Get
    End Property

    ' Constants and helper functions to maintain persistent values
    Public ReadOnly Property HernoemAttachmentsIDString() As String
        Get
            ' ID strings are the key names under which a value is looked up in policy, registry
            ' and INI file, and under which it is written. Changing one of these texts hides every
            ' value already stored under the old name, and the getter then falls back to its
            ' default. LegacyValueDefault matches this same text.
            Return "HernoemAttachments"
        End Get
    End Property
    Public ReadOnly Property HernoemAttachmentsValue1() As String
        Get
            ' Value1 and Value2 are exactly the texts Boolean.ToString produces, "True" and
            ' "False". The HernoemAttachments setter compares ToString output against them, so a
            ' different spelling such as "true" here would never match and every set would be
            ' dropped.
            Return "True"
        End Get
    End Property
    Public ReadOnly Property HernoemAttachmentsValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property HernoemAttachmentsValueDefault() As String
        Get
            ' The default refers to Value1 instead of repeating the text, so changing Value1 also
            ' changes the default that UpdateSetting compares against and the fallback MyCBool
            ' uses on unreadable text.
            Return HernoemAttachmentsValue1
        End Get
    End Property

    Public ReadOnly Property AllowClientRootIDString() As String
        Get
            ' The stored key is the Dutch "KlantRootToegestaan", not the member name.
            ' LegacyValueDefault maps this same text to "True", which agrees with
            ' AllowClientRootValueDefault.
            Return "KlantRootToegestaan"
        End Get
    End Property
    Public ReadOnly Property AllowClientRootValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AllowClientRootValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AllowClientRootValueDefault() As String
        Get
            Return AllowClientRootValue1
        End Get
    End Property

    Public ReadOnly Property AttPostFixIDString() As String
        Get
            Return "AttachmentPostFix"
        End Get
    End Property
    Public ReadOnly Property AttPostFixValue1() As String
        Get
            ' In this pair Value1 is "False" and Value2 is "True", the reverse of most pairs in
            ' this class, so the default Value1 means the postfix is off. LegacyValueDefault also
            ' gives "False" for "AttachmentPostFix".
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AttPostFixValue2() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AttPostFixValueDefault() As String
        Get
            Return AttPostFixValue1
        End Get
    End Property

    Public ReadOnly Property ConfigKeyIDString() As String
        Get
            Return "ConfigKey"
        End Get
    End Property
    Public ReadOnly Property ConfigKeyValue1() As String
        Get
            Return "MailToFile"
        End Get
    End Property
    Public ReadOnly Property ConfigKeyValue2() As String
        Get
            Return "SaveAs"
        End Get
    End Property
    Public ReadOnly Property ConfigKeyValue3() As String
        Get
            Return "Easy"
        End Get
    End Property

    Public ReadOnly Property ConfigKeyValue4() As String
        Get
            Return "Smart"
        End Get
    End Property

    ' #SharepointNoInt
    Public ReadOnly Property ConfigKeyValue5() As String
        Get
            Return "Sharepoint"
        End Get
    End Property

    ' #Sharepoint
    Public ReadOnly Property ConfigKeyValueDefault() As String
        Get
            ' This is evaluated on each call from the current license. It returns "MailToFile" for
            ' _Vriend, _Relatie, _DocMan, _EasyWare and _Full, and "SaveAs" for _SaveAs. Every
            ' other license, including _Demo and CEasy, gets "Easy". "Smart" and "Sharepoint" are
            ' never defaults.
            Select Case M2FLib.MailToFileLicense(False)
                Case M2FRoutines.M2FLicense.TMailToFileLicense._Vriend, M2FRoutines.M2FLicense.TMailToFileLicense._Relatie, M2FRoutines.M2FLicense.TMailToFileLicense._DocMan, M2FRoutines.M2FLicense.TMailToFileLicense._EasyWare, M2FRoutines.M2FLicense.TMailToFileLicense._Full
                    ' These five licenses are exactly those for which MaybeUpdated answers True
                    ' for every ConfigKey value, so under them any of the five ConfigKey texts is
                    ' written to storage and none of them runs on the demo clock.
                    Return ConfigKeyValue1

                Case M2FRoutines.M2FLicense.TMailToFileLicense._SaveAs
                    ' _SaveAs gets "SaveAs". MaybeUpdated refuses every ConfigKey for _SaveAs, so
                    ' SettingMayBeUpdatedInReg lets only a value equal to this default through.
                    ' Choosing "Easy" under _SaveAs, for example, is held in memory and starts the
                    ' demo clock.
                    Return ConfigKeyValue2
                Case Else
                    ' Reached by _Demo, CEasy and any license not named above. Under _Demo only
                    ' "Easy" itself can be stored, since it equals the default. Under CEasy every
                    ' text except "MailToFile" can be stored, because MaybeUpdated blocks only
                    ' that one value for CEasy.
                    Return ConfigKeyValue3
            End Select
        End Get
    End Property

    Public ReadOnly Property ConfigKeyChangedIDString() As String
        Get
            Return "ConfigKeyChanged"
        End Get
    End Property
    Public ReadOnly Property ConfigKeyChangedValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ConfigKeyChangedValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ConfigKeyChangedValueDefault() As String
        Get
            ' The default is Value2, "False"; the ConfigKeyChanged getter also falls back to it
            ' when the stored text is not a valid Boolean.
            Return ConfigKeyChangedValue2
        End Get
    End Property

    Public ReadOnly Property CheckZipIDString() As String
        Get
            ' The stored key is "ZipCheck", not the member name; only this exact text finds a
            ' saved value.
            Return "ZipCheck"
        End Get
    End Property
    Public ReadOnly Property CheckZipValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property CheckZipValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property CheckZipValueDefault() As String
        Get
            Return CheckZipValue2
        End Get
    End Property

    Public ReadOnly Property ForceErrorIDString() As String
        Get
            Return "ForceError"
        End Get
    End Property
    Public ReadOnly Property ForceErrorValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ForceErrorValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ForceErrorValueDefault() As String
        Get
            Return ForceErrorValue2
        End Get
    End Property

    Public ReadOnly Property MaxBodyLinesIDString() As String
        Get
            Return "MaxBodyLines"
        End Get
    End Property
    Public ReadOnly Property MaxBodyLinesValueDefault() As String
        Get
            ' The default must stay numeric text: MaxBodyLines passes it through CInt whenever
            ' nothing non-empty is stored, and a non-numeric default would make that read throw.
            Return "100"
        End Get
    End Property

    Public ReadOnly Property EWImportMapIDString() As String
        Get
            Return "ImportMap"
        End Get
    End Property
    Public ReadOnly Property EWImportMapValueDefault() As String
        Get
            Return "C:\EASYIMP"
        End Get
    End Property

    Public ReadOnly Property EWImportNaamIDString() As String
        Get
            Return "ImportNaam"
        End Get
    End Property
    Public ReadOnly Property EWImportNaamValueDefault() As String
        Get
            Return "MAIL.IMP"
        End Get
    End Property

    Public ReadOnly Property EWImportStartIDString() As String
        Get
            Return "ImportStart"
        End Get
    End Property
    Public ReadOnly Property EWImportStartValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property SubOutIDString() As String
        Get
            Return "SentItemsSubMap"
        End Get
    End Property
    Public ReadOnly Property SubOutValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property SubInIDString() As String
        Get
            Return "InboxSubMap"
        End Get
    End Property
    Public ReadOnly Property SubInValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property TrashSubInIDString() As String
        Get
            Return "PrullenBakSubIn"
        End Get
    End Property
    Public ReadOnly Property TrashSubInValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property TrashSubOutIDString() As String
        Get
            Return "PrullenBakSubUit"
        End Get
    End Property
    Public ReadOnly Property TrashSubOutValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property MailToTrashIDString() As String
        Get
            Return "MailToTrash"
        End Get
    End Property

    Public ReadOnly Property MailToTrashValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property MailToTrashValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property MailToTrashValueDefault() As String
        Get
            Return MailToTrashValue2
        End Get
    End Property

    Public ReadOnly Property MailMoveValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property MailMoveValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property MailMoveValueDefault() As String
        Get
            Return MailMoveValue2
        End Get
    End Property

    Public ReadOnly Property IniFileLocationIDString() As String
        Get
            Return "IniFileLocation"
        End Get
    End Property
    Public ReadOnly Property IniFileLocationValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property FCBladerenIDString() As String
        Get
            ' The stored key "FileSaveAsDialog" differs from the member name. FCBladeren reads it
            ' from USER_SETTINGS rather than SETTINGS.
            Return "FileSaveAsDialog"
        End Get
    End Property
    Public ReadOnly Property FCBladerenValueDefault() As String
        Get
            ' Numeric text, since FCBladeren converts the stored or default text with CInt; the
            ' setter writes the Integer back as text.
            Return "1"
        End Get
    End Property

    Public ReadOnly Property UNCPathLengthsIDString() As String
        Get
            Return "UNCPathLengths"
        End Get
    End Property
    Public ReadOnly Property UNCPathLengthsValueDefault() As String
        Get
            ' One "letter=number" entry per drive letter a to z, separated by semicolons. The
            ' setter checks only the separator count, not the entries.
            Return "a=3;b=3;c=3;d=3;e=3;f=10;g=10;h=10;" & _
                    "i=10;j=10;k=10;l=10;m=10;n=10;" & _
                    "o=10;p=10;q=10;r=10;s=10;" & _
                    "t=10;u=10;v=10;w=10;x=10;" & _
                    "y=10;z=10"
        End Get
    End Property

    Public ReadOnly Property FOEMinWidthIDString() As String
        Get
            Return "FOEMinWidth"
        End Get
    End Property
    Public ReadOnly Property FOEMinWidthValueDefault() As String
        Get
            ' Each FOE default is numeric text because the matching getter converts with CInt. A
            ' non-numeric default would make the first read throw whenever nothing is stored for
            ' that key.
            Return "660"
        End Get
    End Property

    Public ReadOnly Property FOEFormWidthIDString() As String
        Get
            Return "FOEWidth"
        End Get
    End Property
    Public ReadOnly Property FOEFormWidthValueDefault() As String
        Get
            Return "12645"
        End Get
    End Property

    Public ReadOnly Property FOEFormHeightIDString() As String
        Get
            Return "FOEHeight"
        End Get
    End Property
    Public ReadOnly Property FOEFormHeightValueDefault() As String
        Get
            Return "9795"
        End Get
    End Property

    Public ReadOnly Property FOEFormTopIDString() As String
        Get
            Return "FOETop"
        End Get
    End Property
    Public ReadOnly Property FOEFormTopValueDefault() As String
        Get
            Return "0"
        End Get
    End Property

    Public ReadOnly Property FOEFormLeftIDString() As String
        Get
            Return "FOELeft"
        End Get
    End Property
    Public ReadOnly Property FOEFormLeftValueDefault() As String
        Get
            Return "0"
        End Get
    End Property

    Public ReadOnly Property FOEDirWdthIDString() As String
        Get
            Return "FOEDirWdth"
        End Get
    End Property
    Public ReadOnly Property FOEDirWdthValueDefault() As String
        Get
            Return "3375"
        End Get
    End Property

    Public ReadOnly Property FOEDrvWdthIDString() As String
        Get
            Return "FOEDrvWdth"
        End Get
    End Property
    Public ReadOnly Property FOEDrvWdthValueDefault() As String
        Get
            Return "3375"
        End Get
    End Property

    Public ReadOnly Property FOECol1WdthIDString() As String
        Get
            Return "FOECol1Wdth"
        End Get
    End Property
    Public ReadOnly Property FOECol1WdthValueDefault() As String
        Get
            Return "1710"
        End Get
    End Property

    Public ReadOnly Property FOECol2WdthIDString() As String
        Get
            Return "FOECol2Wdth"
        End Get
    End Property
    Public ReadOnly Property FOECol2WdthValueDefault() As String
        Get
            Return "610"
        End Get
    End Property

    Public ReadOnly Property FOECol3WdthIDString() As String
        Get
            Return "FOECol3Wdth"
        End Get
    End Property
    Public ReadOnly Property FOECol3WdthValueDefault() As String
        Get
            Return "1710"
        End Get
    End Property

    Public ReadOnly Property FOECol4WdthIDString() As String
        Get
            ' The stored key is spelled "FOEColl4Wdth". Saved widths are found only under this
            ' exact name.
            Return "FOEColl4Wdth"
        End Get
    End Property
    Public ReadOnly Property FOECol4WdthValueDefault() As String
        Get
            Return "510"
        End Get
    End Property

    Public ReadOnly Property FOECol5WdthIDString() As String
        Get
            ' The stored key is spelled "FOEColl5Wdth". Saved widths are found only under this
            ' exact name.
            Return "FOEColl5Wdth"
        End Get
    End Property
    Public ReadOnly Property FOECol5WdthValueDefault() As String
        Get
            Return "1010"
        End Get
    End Property


    Public ReadOnly Property FileToOpenIDString() As String
        Get
            Return "FileToOpen"
        End Get
    End Property
    Public ReadOnly Property FileToOpenValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property OutlookStartingIDString() As String
        Get
            Return "OutlookStarting"
        End Get
    End Property
    Public ReadOnly Property OutlookStartingValue1() As String
        Get
            ' Value1 is "False" and Value2 is "True" here, reversed from most pairs, so the
            ' default Value1 means off.
            Return "False"
        End Get
    End Property
    Public ReadOnly Property OutlookStartingValue2() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property OutlookStartingValueDefault() As String
        Get
            Return OutlookStartingValue1
        End Get
    End Property

    Public ReadOnly Property FileMetHwndIDString() As String
        Get
            Return "FileMetHwnd"
        End Get
    End Property
    Public ReadOnly Property FileMetHwndValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property EmailCounterIDString() As String
        Get
            Return "EmailCounter"
        End Get
    End Property
    Public ReadOnly Property EmailCounterValueDefault() As String
        Get
            ' Numeric text; EmailCounter reads it through Val, so a stored text that does not
            ' start with a digit gives 0 rather than an exception.
            Return "0"
        End Get
    End Property

    Public ReadOnly Property BewaarReFwIDString() As String
        Get
            ' The key "HuidigeWaardeReFw" holds "1" or "0". BewaarReFw checks the stored text
            ' against these two values before converting, so no other text ever reaches CInt
            ' there.
            Return "HuidigeWaardeReFw"
        End Get
    End Property
    Public ReadOnly Property BewaarReFwValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property BewaarReFwValue2() As String
        Get
            Return "0"
        End Get
    End Property
    Public ReadOnly Property BewaarReFwValueDefault() As String
        Get
            Return BewaarReFwValue1
        End Get
    End Property

    Public ReadOnly Property BewaarInOutlookIDString() As String
        Get
            ' Stored under "OutlookBewaring". BewaarInOutlook converts the stored text with CInt
            ' and, unlike BewaarReFw, has no guard against other text.
            Return "OutlookBewaring"
        End Get
    End Property
    Public ReadOnly Property BewaarInOutlookValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property BewaarInOutlookValue2() As String
        Get
            Return "0"
        End Get
    End Property
    Public ReadOnly Property BewaarInOutlookValueDefault() As String
        Get
            Return BewaarInOutlookValue1
        End Get
    End Property

    Public ReadOnly Property BewaarParentInOutlookIDString() As String
        Get
            Return "SaveParentInOL"
        End Get
    End Property
    Public ReadOnly Property BewaarParentInOutlookValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property BewaarParentInOutlookValue2() As String
        Get
            Return "0"
        End Get
    End Property
    Public ReadOnly Property BewaarParentInOutlookValueDefault() As String
        Get
            Return BewaarParentInOutlookValue1
        End Get
    End Property

    Public ReadOnly Property DebugModeIDString() As String
        Get
            Return "DebugMode"
        End Get
    End Property
    Public ReadOnly Property DebugModeValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property DebugModeValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property DebugModeValueDefault() As String
        Get
            Return DebugModeValue2
        End Get
    End Property

    Public ReadOnly Property AttsInfoIDString() As String
        Get
            Return "AttsInfo"
        End Get
    End Property
    Public ReadOnly Property AttsInfoValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AttsInfoValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AttsInfoValueDefault() As String
        Get
            Return AttsInfoValue2
        End Get
    End Property

    Public ReadOnly Property ReplaceMsgsIDString() As String
        Get
            Return "ReplaceMsgs"
        End Get
    End Property
    Public ReadOnly Property ReplaceMsgsValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ReplaceMsgsValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ReplaceMsgsValueDefault() As String
        Get
            Return ReplaceMsgsValue2
        End Get
    End Property
    Public ReadOnly Property QLoggingIDString() As String
        Get
            Return "QLogging"
        End Get
    End Property
    Public ReadOnly Property QLoggingValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property QLoggingValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property QLoggingValueDefault() As String
        Get
            Return QLoggingValue2
        End Get
    End Property
    Public ReadOnly Property QLogPathIDString() As String
        Get
            Return "QLogPath"
        End Get
    End Property
    Public ReadOnly Property QLogPathValueDefault() As String
        Get
            Return "C:\Temp\"
        End Get
    End Property

    Public ReadOnly Property SSFileOpenDialogIDString() As String
        Get
            ' Stored as "SimpleSaveDlg". SSFileOpenDialog has no setter in this class, so this
            ' class only reads the key.
            Return "SimpleSaveDlg"
        End Get
    End Property
    Public ReadOnly Property SSFileOpenDialogValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property SSFileOpenDialogValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property SSFileOpenDialogValueDefault() As String
        Get
            Return SSFileOpenDialogValue2
        End Get
    End Property

    Public ReadOnly Property MapKlPrNamesIDString() As String
        Get
            Return "KlantDomein"
        End Get
    End Property
    Public ReadOnly Property MapKlPrNamesValueDefault() As String
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property MapCorrNamesIDString() As String
        Get
            Return "CorrespondentieDomein"
        End Get
    End Property

    Public ReadOnly Property MAPIFolderIDString() As String
        Get
            ' The key names cross over: MAPIFolder is stored under "MAPIFolderConnection", while
            ' SavedMAPI is stored under "MAPIFolder". Both are per-user values kept in
            ' USER_SETTINGS.
            Return "MAPIFolderConnection"
        End Get
    End Property
    Public ReadOnly Property MAPIFolderValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property SavedMAPIIDString() As String
        Get
            Return "MAPIFolder"
        End Get
    End Property
    Public ReadOnly Property SavedMAPIValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property MapCorrNamesValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property EmailFolderValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property StdKnopZichtbaarIDString() As String
        Get
            Return "StandaardKnopZichtbaar"
        End Get
    End Property
    Public ReadOnly Property StdKnopZichtbaarValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property StdKnopZichtbaarValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property StdKnopZichtbaarValueDefault() As String
        Get
            Return StdKnopZichtbaarValue1
        End Get
    End Property


    Public ReadOnly Property UseDBIDString() As String
        Get
            ' The Dutch key name. UseDB reads it together with UseDBIDStringEN and combines the
            ' two results with Or.
            Return "GebruikDataBase"
        End Get
    End Property
    ''' <summary>
    ''' The English key name. UseDB reads it alongside the Dutch UseDBIDString, and either one set
    ''' to True enables the database.
    ''' </summary>
    Public ReadOnly Property UseDBIDStringEN() As String
        Get
            Return "UseDatabase"
        End Get
    End Property
    Public ReadOnly Property UseDBValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property UseDBValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property UseDBValueDefault() As String
        Get
            Return UseDBValue2
        End Get
    End Property

    Public ReadOnly Property BrievenboekINIIDString() As String
        Get
            Return "Brievenboekini"
        End Get
    End Property
    Public ReadOnly Property BrievenboekINIValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property BrievenboekINIValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property BrievenboekINIValueDefault() As String
        Get
            Return BrievenboekINIValue2
        End Get
    End Property

    Public ReadOnly Property ContinueLegacyIDString() As String
        Get
            Return "ContinueLegacy"
        End Get
    End Property
    Public ReadOnly Property ContinueLegacyValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ContinueLegacyValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ContinueLegacyValueDefault() As String
        Get
            Return ContinueLegacyValue2
        End Get
    End Property

    Public ReadOnly Property AddProject2SubjectIDString() As String
        Get
            Return "AddProject2Subject"
        End Get
    End Property
    Public ReadOnly Property AddProject2SubjectValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AddProject2SubjectValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AddProject2SubjectValueDefault() As String
        Get
            Return AddProject2SubjectValue2
        End Get
    End Property

    Public ReadOnly Property GebruikJaarIDString() As String
        Get
            Return "RegistratieGebruikJaar"
        End Get
    End Property
    Public ReadOnly Property GebruikJaarValueDefault() As String
        Get
            ' Plain text rather than a Value1/Value2 pair. GebruikJaar returns the stored String
            ' without conversion, so callers receive "True" or whatever other text is stored.
            Return "True"
        End Get
    End Property
    Public ReadOnly Property GebruikAchterRefIDString() As String
        Get
            Return "RegistratieGebruikAchterRef"
        End Get
    End Property
    Public ReadOnly Property GebruikAchterRefValueDefault() As String
        Get
            Return "False"
        End Get
    End Property

    Public ReadOnly Property DBPathIDString() As String
        Get
            ' Key "DataBaseLocatie". Its default, DBPathValueDefault, is defined next to the
            ' DBPath property and computed from the user folder.
            Return "DataBaseLocatie"
        End Get
    End Property

    Public ReadOnly Property FlexDBIDString() As String
        Get
            Return "FlexDB"
        End Get
    End Property

    Public ReadOnly Property ShortcutFolderIDString() As String
        Get
            Return "ShortcutFolder"
        End Get
    End Property

    Public ReadOnly Property InitialSelectionIDString() As String
        Get
            Return "InitialSelection"
        End Get
    End Property

    Public ReadOnly Property DotNET_URLIDString() As String
        Get
            Return "DotNET_URL"
        End Get
    End Property

    Public ReadOnly Property AutoDirectoriesIDString() As String
        Get
            Return "AutoDirectories"
        End Get
    End Property

    Public ReadOnly Property AutoOLSubFolderInIDString() As String
        Get
            Return "AutoOLSubFolderIn"
        End Get
    End Property
    Public ReadOnly Property AutoOLSubFolderOutIDString() As String
        Get
            Return "AutoOLSubFolderOut"
        End Get
    End Property

    Public ReadOnly Property DBTableIDString() As String
        Get
            Return "DatabaseTabel"
        End Get
    End Property
    Public ReadOnly Property DBTableValueDefault() As String
        Get
            ' Default table name used by DBTable when no non-empty value is found at any level.
            Return "TblDocGeg"
        End Get
    End Property

    Public ReadOnly Property DBIDColumnIDString() As String
        Get
            ' Key "DatabaseIDKolom". Its default "Volgnummer" is defined further down, in
            ' DBIDColumnValueDefault.
            Return "DatabaseIDKolom"
        End Get
    End Property
    Public ReadOnly Property BBKlantDirDBVeldIDString() As String
        Get
            Return "BBKlantDirDBVeld"
        End Get
    End Property
    Public ReadOnly Property BBKlantDirDBVeldValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property BBKlantSubdirDBVeldIDString() As String
        Get
            Return "BBKlantSubdirDBVeld"
        End Get
    End Property
    Public ReadOnly Property BBKlantSubdirDBVeldValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property BBCorrDirDBVeldIDString() As String
        Get
            Return "BBCorrDirDBVeld"
        End Get
    End Property
    Public ReadOnly Property BBCorrDirDBVeldValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property BBCorrSubdirDBVeldIDString() As String
        Get
            Return "BBCorrSubdirDBVeld"
        End Get
    End Property
    Public ReadOnly Property BBCorrSubdirDBVeldValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property BBVoorloopSeparatorIDString() As String
        Get
            Return "BBVoorloopSeparator"
        End Get
    End Property
    Public ReadOnly Property BBVoorloopSeparatorValueDefault() As String
        Get
            ' A single dot for both separators by default. Because an empty stored value counts as
            ' unset, the separators cannot be made empty through storage: a lookup that finds only
            ' empty text returns the dot.
            Return "."
        End Get
    End Property

    Public ReadOnly Property BBJaarnummerSeparatorIDString() As String
        Get
            Return "BBJaarnummerSeparator"
        End Get
    End Property
    Public ReadOnly Property BBJaarnummerSeparatorValueDefault() As String
        Get
            Return "."
        End Get
    End Property

    Public ReadOnly Property BBRestartAtNewYearIDString() As String
        Get
            Return "BBRestartAtNewYear"
        End Get
    End Property
    Public ReadOnly Property BBRestartAtNewYearValueDefault() As String
        Get
            ' Text "False", not a Boolean; BBRestartAtNewYear returns the stored String without
            ' conversion.
            Return "False"
        End Get
    End Property

    Public ReadOnly Property DBIDColumnValueDefault() As String
        Get
            Return "Volgnummer"
        End Get
    End Property

    Public ReadOnly Property BehoudenIDString() As String
        Get
            Return "Emailbehoud"
        End Get
    End Property

    Public ReadOnly Property BehoudenValue1() As String
        Get
            ' The Behouden setter accepts only these three texts.
            Return "1"
        End Get
    End Property
    Public ReadOnly Property BehoudenValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property BehoudenValue3() As String
        Get
            ' The third text is "4", not "3". The setters compare text, so "3" is ignored without
            ' any error.
            Return "4"
        End Get
    End Property
    Public ReadOnly Property BehoudenValueDefault() As String
        Get
            ' Returns "1" for _Full, _Relatie, _Vriend and CEasy, and "2" for every other license.
            ' The license is queried up to four times per call.
            If M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense._Full Or _
            M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense._Relatie Or _
            M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense._Vriend Or _
            M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense.CEasy Then Return BehoudenValue1

            Return BehoudenValue2
        End Get
    End Property

    Public ReadOnly Property BehoudParentIDString() As String
        Get
            Return "SaveEmailParent"
        End Get
    End Property
    Public ReadOnly Property BehoudParentValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property BehoudParentValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property BehoudParentValue3() As String
        Get
            Return "4"
        End Get
    End Property
    Public ReadOnly Property BehoudParentValueDefault() As String
        Get
            ' Uses the same license split as BehoudenValueDefault.
            If M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense._Full Or _
            M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense._Relatie Or _
            M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense._Vriend Or _
            M2FLib.MailToFileLicense(False) = M2FRoutines.M2FLicense.TMailToFileLicense.CEasy Then Return BehoudParentValue1

            Return BehoudParentValue2
        End Get
    End Property

    Public ReadOnly Property PrintMailValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property PrintMailValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property PrintMailValue3() As String
        Get
            Return "4"
        End Get
    End Property
    Public ReadOnly Property PrintMailValueDefault() As String
        Get
            Return PrintMailValue3
        End Get
    End Property

    Public ReadOnly Property PrintParentIDString() As String
        Get
            Return "PrintParent"
        End Get
    End Property
    Public ReadOnly Property PrintParentValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property PrintParentValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property PrintParentValue3() As String
        Get
            Return "4"
        End Get
    End Property
    Public ReadOnly Property PrintParentValueDefault() As String
        Get
            ' PrintParent defaults to Value3, "4", the same text as PrintMailValueDefault.
            Return PrintParentValue3
        End Get
    End Property

    Public ReadOnly Property ReFwIDString() As String
        Get
            ' Key "ReplyForwardVraag". MaybeUpdated has no case for this key, so only the general
            ' per-license rules decide whether a non-default ReFw may be stored.
            Return "ReplyForwardVraag"
        End Get
    End Property
    Public ReadOnly Property ReFwValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property ReFwValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property ReFwValue3() As String
        Get
            Return "4"
        End Get
    End Property
    Public ReadOnly Property ReFwValueDefault() As String
        Get
            ' Because "1" is the default it may always be stored. Example: under _Demo or _SaveAs,
            ' setting "2" differs from the default and MaybeUpdated answers False, so "2" is held
            ' in memory and the demo clock starts; under CEasy or _Full the same "2" is written.
            Return ReFwValue1
        End Get
    End Property

    Public ReadOnly Property AttachmentsOpslaanIDString() As String
        Get
            Return "AttachmentsMeeOpslaan"
        End Get
    End Property
    Public ReadOnly Property AttachmentsOpslaanValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property AttachmentsOpslaanValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property AttachmentsOpslaanValue3() As String
        Get
            Return "4"
        End Get
    End Property
    Public ReadOnly Property AttachmentsOpslaanValueDefault() As String
        Get
            ' AttachmentsOpslaan defaults to Value3, "4", while SaveParentAtts defaults to Value1,
            ' "1", although both accept the same three texts.
            Return AttachmentsOpslaanValue3
        End Get
    End Property

    Public ReadOnly Property SaveParentAttsIDString() As String
        Get
            Return "SaveParentAttachments"
        End Get
    End Property
    Public ReadOnly Property SaveParentAttsValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property SaveParentAttsValue2() As String
        Get
            Return "2"
        End Get
    End Property
    Public ReadOnly Property SaveParentAttsValue3() As String
        Get
            Return "4"
        End Get
    End Property
    Public ReadOnly Property SaveParentAttsValueDefault() As String
        Get
            Return SaveParentAttsValue1
        End Get
    End Property

    Public ReadOnly Property RootKlPrIDString _
                            (Optional ByVal ApplicationName As String = "",
                             Optional ByVal Section As String = "") As String
        Get
            ' The key name is OpslagMapValue1 whatever arguments are passed. RootCorrIDString and
            ' RootFldrIDString likewise use OpslagMapValue2 and OpslagMapValue3, so these values
            ' must stay distinct.
            Return OpslagMapValue1
        End Get

    End Property

    Public ReadOnly Property RootCorrIDString _
                            (Optional ByVal ApplicationName As String = "",
                             Optional ByVal Section As String = "") As String
        Get
            Return OpslagMapValue2
        End Get

    End Property

    Public ReadOnly Property RootFldrIDString _
                            (Optional ByVal ApplicationName As String = "",
                             Optional ByVal Section As String = "") As String
        Get
            Return OpslagMapValue3
        End Get
    End Property

    Public ReadOnly Property InkortenIDString() As String
        Get
            ' Key "EmailInkorting"; Value1 "1" is the default and Value2 "0" the alternative.
            ' Inkorten converts the stored text with CInt.
            Return "EmailInkorting"
        End Get
    End Property
    Public ReadOnly Property InkortenValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property InkortenValue2() As String
        Get
            Return "0"
        End Get
    End Property
    Public ReadOnly Property InkortenValueDefault() As String
        Get
            Return InkortenValue1
        End Get
    End Property

    Public ReadOnly Property JaNeeVraagIDString() As String
        Get
            Return "JaNeeVraag"
        End Get
    End Property
    Public ReadOnly Property JaNeeVraagValue1() As String
        Get
            Return "1"
        End Get
    End Property
    Public ReadOnly Property JaNeeVraagValue2() As String
        Get
            Return "0"
        End Get
    End Property
    Public ReadOnly Property JaNeeVraagValueDefault() As String
        Get
            Return JaNeeVraagValue2
        End Get
    End Property

    Public ReadOnly Property OpslagMapValue1() As String
        Get
            ' These three texts serve as key names, not values: RootKlPrIDString, RootCorrIDString
            ' and RootFldrIDString return them. Changing one hides the folder already saved under
            ' the old name, and the Root property falls back to its computed default.
            Return "DefaultDirectory1"
        End Get
    End Property

    Public ReadOnly Property OpslagMapValue2() As String
        Get
            Return "DefaultDirectory2"
        End Get
    End Property

    Public ReadOnly Property OpslagMapValue3() As String
        Get
            Return "DefaultDirectory3"
        End Get
    End Property

    Public ReadOnly Property MidDirKlIDString() As String
        Get
            ' Key "KlantenTussenfolder". MidDirKlValue reads it, and the setter of
            ' MidDirKlValueDefault writes it.
            Return "KlantenTussenfolder"
        End Get
    End Property
    Public ReadOnly Property MidDirCrIDString() As String
        Get
            ' Key "CorrespondentieTussenfolder". MidDirCrValue only reads it, with an empty
            ' default.
            Return "CorrespondentieTussenfolder"
        End Get
    End Property
    Public ReadOnly Property KlPrFldrTekstvakIDString() As String
        Get
            ' Key "KlantenfolderTekstvak", read by KlPrFldrTekstvakValue as plain text with the
            ' default "False".
            Return "KlantenfolderTekstvak"
        End Get
    End Property

    Public ReadOnly Property ActionOnSendIDString() As String
        Get
            ' MaybeUpdated compares KeyID with this exact text to give _SaveAs the right to store
            ' ActionOnSend, so this ID also controls that license exception.
            Return "ActieBijSend"
        End Get
    End Property

    Public ReadOnly Property ActionOnSendValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ActionOnSendValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ActionOnSendValueDefault() As String
        Get
            ' Returns "True" for _Vriend, _Relatie, CEasy, _EasyWare and _Full, and "False" for
            ' every other license. Of those others, only _Demo is barred by MaybeUpdated from
            ' storing True, so only under _Demo is switching it on held just until the demo period
            ' ends.
            Select Case M2FLib.MailToFileLicense(False)
                Case M2FRoutines.M2FLicense.TMailToFileLicense._Vriend, _
                     M2FRoutines.M2FLicense.TMailToFileLicense._Relatie, _
                     M2FRoutines.M2FLicense.TMailToFileLicense.CEasy, _
                     M2FRoutines.M2FLicense.TMailToFileLicense._EasyWare, _
                     M2FRoutines.M2FLicense.TMailToFileLicense._Full

                    ' Under each of these five licenses MaybeUpdated answers True for
                    ' ActionOnSend, so both switching it on and switching it off are written to
                    ' storage.
                    Return ActionOnSendValue1
                Case Else
                    ' Licenses reaching this default are _Demo, _SaveAs, _DocMan and any not
                    ' listed. _SaveAs and _DocMan may still store True. _Demo, and any license
                    ' with no case in MaybeUpdated, keeps True in memory only, on the demo clock.
                    Return ActionOnSendValue2
            End Select
        End Get
    End Property

    Public ReadOnly Property DateInFilenameIDString() As String
        Get
            ' Key "DatumInBestandsnaam". The default is Value1, "True", so DateInFilename reads
            ' True when nothing non-empty is stored.
            Return "DatumInBestandsnaam"
        End Get
    End Property
    Public ReadOnly Property DateInFilenameValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property DateInFilenameValue2() As String
        Get
            Return "False"
        End Get
    End Property

    Public ReadOnly Property DateInFilenameValueDefault() As String
        Get
            Return DateInFilenameValue1
        End Get
    End Property

    Public ReadOnly Property TOSeenIDString() As String
        Get
            ' Key "ToolsOptionsGezien"; defaults to "False", so TOSeen reads False until a True is
            ' stored.
            Return "ToolsOptionsGezien"
        End Get
    End Property
    Public ReadOnly Property TOSeenValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property TOSeenValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property TOSeenValueDefault() As String
        Get
            Return TOSeenValue2
        End Get
    End Property

    Public ReadOnly Property TipIDString() As String
        Get
            Return "Tip"
        End Get
    End Property
    Public ReadOnly Property TipValueDefault() As String
        Get
            ' Numeric text, because Tip converts the stored or default text with CShort.
            Return "0"
        End Get
    End Property

    Public ReadOnly Property DateFirstIDString() As String
        Get
            Return "DatumEerst"
        End Get
    End Property
    Public ReadOnly Property DateFirstValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property DateFirstValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property DateFirstValueDefault() As String
        Get
            Return DateFirstValue2
        End Get
    End Property

    Public ReadOnly Property NoDefaultDirIDString() As String
        Get
            Return "NoDefaultDir"
        End Get
    End Property
    Public ReadOnly Property NoDefaultDirValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property NoDefaultDirValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property NoDefaultDirValueDefault() As String
        Get
            Return NoDefaultDirValue2
        End Get
    End Property

    Public ReadOnly Property NoSuggestionDirIDString() As String
        Get
            Return "NoSuggestionDir"
        End Get
    End Property
    Public ReadOnly Property NoSuggestionDirValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property NoSuggestionDirValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property NoSuggestionDirValueDefault() As String
        Get
            Return NoSuggestionDirValue2
        End Get
    End Property

    Public ReadOnly Property MaxSubLengthIDString() As String
        Get
            ' Numeric text; MaxSubLength converts with CInt and has no setter in this class.
            Return "MaxSubLength"
        End Get
    End Property
    Public ReadOnly Property MaxSubLengthValueDefault() As String
        Get
            Return "100"
        End Get
    End Property

    Public ReadOnly Property MRUListValueDefault() As String
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property RecoveryListIDString() As String
        Get
            ' RecoveryList reads and writes this key in USER_SETTINGS; its default is empty.
            Return "RecoveryList"
        End Get
    End Property
    Public ReadOnly Property RecoveryListValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property SecurityScriptingIDString() As String
        Get
            Return "Scripting"
        End Get
    End Property
    Public ReadOnly Property SecurityScriptingValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property SecurityScriptingValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property SecurityScriptingValueDefault() As String
        Get
            Return SecurityScriptingValue2
        End Get
    End Property

    Public ReadOnly Property SecurityExeIDString() As String
        Get
            Return "Executable"
        End Get
    End Property
    Public ReadOnly Property SecurityExeValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property SecurityExeValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property SecurityExeValueDefault() As String
        Get
            Return SecurityExeValue2
        End Get
    End Property
    Public ReadOnly Property RefDirUseIDString() As String
        Get
            ' Key "RefDirUse"; the property of the same name is read-only, so this class never
            ' writes it.
            Return "RefDirUse"
        End Get
    End Property
    Public ReadOnly Property RefDirUseValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property RefDirUseValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property RefDirUseValueDefault() As String
        Get
            Return RefDirUseValue2
        End Get
    End Property

    Public ReadOnly Property AutoEndSubdirUseIDString() As String
        Get
            ' The stored text is "AutoEndSubDirUse" with a capital D, while the member names use a
            ' lower-case d.
            Return "AutoEndSubDirUse"
        End Get
    End Property
    Public ReadOnly Property AutoEndSubdirUseValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AutoEndSubdirUseValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AutoEndSubdirUseValueDefault() As String
        Get
            Return AutoEndSubdirUseValue2
        End Get
    End Property

    Public ReadOnly Property AutoEndSubProjectdirUseIDString() As String
        Get
            Return "AutoEndSubProjectdirUse"
        End Get
    End Property
    Public ReadOnly Property AutoEndSubProjectdirUseValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AutoEndSubProjectdirUseValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AutoEndSubProjectdirUseValueDefault() As String
        Get
            Return AutoEndSubProjectdirUseValue2
        End Get
    End Property

    Public ReadOnly Property AddM2FInfoIDString() As String
        Get
            Return "AddM2FInfo"
        End Get
    End Property
    Public ReadOnly Property AddM2FInfoValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AddM2FInfoValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AddM2FInfoValueDefault() As String
        Get
            ' Value1, "True", is the default, unlike the reference-folder flags around it, which
            ' default to "False".
            Return AddM2FInfoValue1
        End Get
    End Property
    Public ReadOnly Property RefRootDirIDString() As String
        Get
            Return "RefRootDir"
        End Get
    End Property
    Public ReadOnly Property RefRootDirValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property RefRootSubdirLevelIDString() As String
        Get
            Return "RefRootSubdirLevel"
        End Get
    End Property
    Public ReadOnly Property RefRootSubdirLevelValueDefault() As String
        Get
            ' Numeric text; RefRootSubdirLevel converts it with CInt.
            Return "1"
        End Get
    End Property

    Public ReadOnly Property SubForPathInIDString() As String
        Get
            ' SubForPathIn is stored as "AutoEndSubDirIn" and SubForPathOut as "AutoEndSubDirOut",
            ' not under their member names.
            Return "AutoEndSubDirIn"
        End Get
    End Property
    Public ReadOnly Property SubForPathInValueDefault() As String
        Get
            ' The text comes from the language resources, so the default follows the resource
            ' language in effect when SubForPathIn is first read. That property caches the result.
            Return LanReg.LAN.ResString(28, ILang.ResStringType.RSConstants)
        End Get
    End Property
    Public ReadOnly Property SubForPathOutIDString() As String
        Get
            Return "AutoEndSubDirOut"
        End Get
    End Property
    Public ReadOnly Property SubForPathOutValueDefault() As String
        Get
            Return LanReg.LAN.ResString(29, ILang.ResStringType.RSConstants)
        End Get
    End Property

    Public ReadOnly Property AlsoSaveAsIDString() As String
        Get
            ' Key "TxtHtmlRtfSave" for AlsoSaveAs; defaults to "False".
            Return "TxtHtmlRtfSave"
        End Get
    End Property
    Public ReadOnly Property AlsoSaveAsValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property AlsoSaveAsValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property AlsoSaveAsValueDefault() As String
        Get
            Return AlsoSaveAsValue2
        End Get
    End Property

    Public ReadOnly Property SaveAttIDString() As String
        Get
            Return "SaveAttachments"
        End Get
    End Property
    Public ReadOnly Property SaveAttValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property SaveAttValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property SaveAttValueDefault() As String
        Get
            Return SaveAttValue2
        End Get
    End Property

    Public ReadOnly Property SaveAttParentIDString() As String
        Get
            Return "SaveAttParent"
        End Get
    End Property
    Public ReadOnly Property SaveAttParentValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property SaveAttParentValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property SaveAttParentValueDefault() As String
        Get
            Return SaveAttParentValue2
        End Get
    End Property

    Public ReadOnly Property PrintMailYNIDString() As String
        Get
            Return "PrintMailYN"
        End Get
    End Property
    Public ReadOnly Property PrintMailYNValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property PrintMailYNValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property PrintMailYNValueDefault() As String
        Get
            Return PrintMailYNValue2
        End Get
    End Property

    Public ReadOnly Property PrintParentYNIDString() As String
        Get
            Return "PrintParentYN"
        End Get
    End Property
    Public ReadOnly Property PrintParentYNValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property PrintParentYNValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property PrintParentYNValueDefault() As String
        Get
            Return PrintParentYNValue2
        End Get
    End Property

    Public ReadOnly Property ShowLanguageIDString() As String
        Get
            ' ShowLanguage is stored under the Dutch key "Taal".
            Return "Taal"
        End Get
    End Property
    Public ReadOnly Property ShowLanguageValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ShowLanguageValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ShowLanguageValueDefault() As String
        Get
            Return ShowLanguageValue2
        End Get
    End Property

    Public ReadOnly Property ShowAttIDString() As String
        Get
            ' ShowAtt defaults to Value1, "True", while the neighbouring save and print flags
            ' default to "False".
            Return "ShowAttachments"
        End Get
    End Property
    Public ReadOnly Property ShowAttValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property ShowAttValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property ShowAttValueDefault() As String
        Get
            Return ShowAttValue1
        End Get
    End Property

    Public ReadOnly Property LblCorrIDString() As String
        Get
            Return "CorrLabel"
        End Get
    End Property
    Public ReadOnly Property LblCorrValueDefault() As String
        Get
            ' Label defaults come from the caption resources and follow the language in effect
            ' when first read.
            Return LanReg.LAN.ResString(100, ILang.ResStringType.RSCaptions)
        End Get
    End Property
    Public ReadOnly Property LblKlPrIDString() As String
        Get
            Return "KlantLabel"
        End Get
    End Property
    Public ReadOnly Property LblKlPrValueDefault() As String
        Get
            Return LanReg.LAN.ResString(99, ILang.ResStringType.RSCaptions)
        End Get
    End Property
    Public ReadOnly Property LblFldrIDString() As String
        Get
            Return "AndereLabel"
        End Get
    End Property
    Public ReadOnly Property LblFldrValueDefault() As String
        Get
            Return LanReg.LAN.ResString(101, ILang.ResStringType.RSCaptions)
        End Get
    End Property

    Public ReadOnly Property SSHghtIDString() As String
        Get
            Return "HeightSS"
        End Get
    End Property
    Public ReadOnly Property SSHghtValue1() As String
        Get
            Return "1320"
        End Get
    End Property
    Public ReadOnly Property SSHghtValue2() As String
        Get
            Return "4710"
        End Get
    End Property
    Public ReadOnly Property SSHghtValueDefault() As String
        Get
            Return SSHghtValue1
        End Get
    End Property

    Public ReadOnly Property StrRegUsrStgsLocIDString() As String
        Get
            Return "Location"
        End Get
    End Property
    Public ReadOnly Property StrRegUsrStgsLocValue1() As String
        Get
            Return "Registry"
        End Get
    End Property
    Public ReadOnly Property StrRegUsrStgsLocValue2() As String
        Get
            Return "Ini_file"
        End Get
    End Property
    Public ReadOnly Property StrRegUsrStgsLocValueDefault() As String
        Get
            Return StrRegUsrStgsLocValue1
        End Get
    End Property

    Public ReadOnly Property FileOpenActivateIDString() As String
        Get
            Return "FileOpen"
        End Get
    End Property
    Public ReadOnly Property FileOpenActivateValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property FileOpenActivateValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property FileOpenActivateValueDefault() As String
        Get
            Return FileOpenActivateValue1
        End Get
    End Property

    Public ReadOnly Property FileOpenExtendedIDString() As String
        Get
            Return "FileOpenPreview"
        End Get
    End Property
    Public ReadOnly Property FileOpenExtendedValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property FileOpenExtendedValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property FileOpenExtendedValueDefault() As String
        Get
            Return FileOpenExtendedValue1
        End Get
    End Property

    Public ReadOnly Property DisableItemCloseEvtIDString() As String
        Get
            Return "DisableItemCloseEvent"
        End Get
    End Property
    Public ReadOnly Property DisableItemCloseEvtValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property DisableItemCloseEvtValue2() As String
        Get
            Return "False"
        End Get
    End Property
    Public ReadOnly Property DisableItemCloseEvtValueDefault() As String
        Get
            Return DisableItemCloseEvtValue2
        End Get
    End Property

    Public ReadOnly Property MaxReceiversIDString() As String
        Get
            ' Key "MaxOntvangers"; the default "3" is numeric text because MaxReceivers converts
            ' with CInt.
            Return "MaxOntvangers"
        End Get
    End Property
    Public ReadOnly Property MaxReceiversValueDefault() As String
        Get
            Return "3"
        End Get
    End Property

    Public ReadOnly Property UsePrefixIDString() As String
        Get
            Return "UsePrefix"
        End Get
    End Property
    Public ReadOnly Property UsePrefixValueDefault() As String
        Get
            ' Refers to UsePrefixValue2, which is declared below; property order does not matter
            ' to the compiler, so the default is "False".
            Return UsePrefixValue2
        End Get
    End Property
    Public ReadOnly Property UsePrefixValue1() As String
        Get
            Return "True"
        End Get
    End Property
    Public ReadOnly Property UsePrefixValue2() As String
        Get
            Return "False"
        End Get
    End Property

    Public ReadOnly Property PrefixDateIDString() As String
        Get
            Return "PrefixDate"
        End Get
    End Property
    Public ReadOnly Property PrefixDateValueDefault() As String
        Get
            Return ""
        End Get
    End Property


    Public ReadOnly Property PrefixInBeforeSubjectIDString() As String
        Get
            Return "PrefixInBeforeSubject"
        End Get
    End Property
    Public ReadOnly Property PrefixInBeforeSubjectValueDefault() As String
        Get
            Return ""
        End Get
    End Property
    Public ReadOnly Property PrefixOutBeforeSubjectIDString() As String
        Get
            Return "PrefixOutBeforeSubject"
        End Get
    End Property
    Public ReadOnly Property PrefixOutBeforeSubjectValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property PrefixEmailBeforeDateIDString() As String
        Get
            Return "PrefixEmailBeforeDate"
        End Get
    End Property
    Public ReadOnly Property PrefixEmailBeforeDateValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property PrefixEmailAfterDateIDString() As String
        Get
            Return "PrefixEmailAfterDate"
        End Get
    End Property
    Public ReadOnly Property PrefixEmailAfterDateValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property PrefixAttBeforeDateIDString() As String
        Get
            Return "PrefixAttBeforeDate"
        End Get
    End Property
    Public ReadOnly Property PrefixAttBeforeDateValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property PrefixAttAfterDateIDString() As String
        Get
            Return "PrefixAttAfterDate"
        End Get
    End Property
    Public ReadOnly Property PrefixAttAfterDateValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property SaveAsMsgIDString() As String
        Get
            Return "SaveAsMsg"
        End Get
    End Property
    Public ReadOnly Property SaveAsMsgValueDefault() As String
        Get
            Return "True"
        End Get
    End Property

    Public ReadOnly Property SaveAsTxtIDString() As String
        Get
            Return "SaveAsTxt"
        End Get
    End Property
    Public ReadOnly Property SaveAsTxtValueDefault() As String
        Get
            Return "False"
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only code in the same assembly can read it. Restore passes this key, with
    ''' RegRCodeIDString, to UpdateSetting.
    ''' </summary>
    Friend ReadOnly Property RegINaamIDString() As String
        Get
            Return "RegINaam"
        End Get
    End Property
    Friend ReadOnly Property RegINaamValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Friend ReadOnly Property RegRCodeIDString() As String
        Get
            Return "RegRCode"
        End Get
    End Property
    Friend ReadOnly Property RegRCodeValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Private ReadOnly Property TekenVanIDString() As String
        Get
            Return "TekenVan"
        End Get
    End Property
    Private ReadOnly Property TekenAanIDString() As String
        Get
            Return "TekenAan"
        End Get
    End Property
    Private ReadOnly Property TekenVanValueDefault() As String
        Get
            Return "«"
        End Get
    End Property
    Private ReadOnly Property TekenAanValueDefault() As String
        Get
            Return "»"
        End Get
    End Property

    Private ReadOnly Property TekenOpenIDString() As String
        Get
            Return "TekenOpen"
        End Get
    End Property
    Private ReadOnly Property TekenSluitIDString() As String
        Get
            Return "TekenSluit"
        End Get
    End Property
    Private ReadOnly Property TekenOpenValueDefault() As String
        Get
            Return "["
        End Get
    End Property
    Private ReadOnly Property TekenSluitValueDefault() As String
        Get
            Return "]"
        End Get
    End Property

    Public ReadOnly Property StrRegAppName() As String
        Get
            ' GetRegType lowers AppName before comparing, so this text matches "mailtofile" in any
            ' case. Every lookup in this class passes StrRegAppName as AppName.
            Return "MailToFile"
        End Get
    End Property
    Public ReadOnly Property StrRegM2OSection() As String
        Get
            Return "M2O"
        End Get
    End Property
    Public ReadOnly Property StrRegSection() As String
        Get
            ' GetRegType and GetM2FRegKey compare these section names literally, in exactly this
            ' upper case.
            Return "SETTINGS"
        End Get
    End Property
    Public ReadOnly Property StrRegInfoSection() As String
        Get
            Return "EMAIL_INFO"
        End Get
    End Property
    ''' <summary>
    ''' Used with GetUserSetting, UpdateUserSetting and SaveUserSetting for per-user values;
    ''' GetM2FRegKey and GetRegType both map it to MailToFile_USER_SETTINGS.
    ''' </summary>
    Public ReadOnly Property StrRegUserSection() As String
        Get
            Return "USER_SETTINGS"
        End Get
    End Property

    Public ReadOnly Property LicenseString _
        (Optional ByVal LicGet As M2FRoutines.M2FLicense.TMailToFileLicense _
         = -1) As String
        Get
            Try
                Dim strLicense As String = _
                    "<Unknown>"

                ' -1 means "use the current license". A value with no case below gives
                ' "<Unknown>". With pSharepoint set, " [SP]" is appended, for example "Full [SP]".
                ' Errors come back as text in the result instead of being thrown.
                Dim iLicense As M2FRoutines.M2FLicense.TMailToFileLicense = LicGet

                ' A caller passing its own level skips the license lookup, so LicenseString can
                ' name any level and not only the current one.
                If iLicense = -1 Then iLicense = M2FLib.MailToFileLicense(False)

                Select Case iLicense

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._Demo
                        strLicense = "Demo"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._DocMan
                        strLicense = "DocMan"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense.CEasy
                        strLicense = "Easy"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._EasyWare
                        strLicense = "EasyWare"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._Full
                        strLicense = "Full"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._Relatie
                        strLicense = "Relatie"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._SaveAs
                        strLicense = "SaveAs"

                    Case M2FRoutines.M2FLicense.TMailToFileLicense._Vriend
                        strLicense = "Vriend"

                End Select

                If pSharepoint Then
                    strLicense = strLicense & " [SP]"
                End If

                Return strLicense

            Catch ex As Exception
                Return "<Error: " & ex.Message & ">"
            End Try


        End Get

    End Property


    Public ReadOnly Property RegINIValue _
        (ByVal KeySection As RegKey, ByVal IDString As String, _
         Optional ByVal ValueDefault As String = "") As String
        Get
            Dim KeyName As String = ""

            ' Each RegKey maps to its section name. Any other number leaves the section empty,
            ' which GetRegType reports and treats as SETTINGS.
            Select Case KeySection
                Case RegKey.Settings
                    KeyName = Me.StrRegSection
                Case RegKey.User_Settings
                    KeyName = Me.StrRegUserSection
                Case RegKey.Email_Info
                    KeyName = Me.StrRegInfoSection
            End Select

            ' Nothing is cached here: every read runs the full policy, registry and INI chain
            ' again, and an empty result at every level comes back as ValueDefault.
            Return GetOverridingUserSetting _
                (StrRegAppName, KeyName, IDString, ValueDefault)
        End Get
    End Property

    Public Property HernoemAttachments() As Boolean
        Get
            If ValueIsKnownHernoemAttachments = False Then

                ' MyCBool falls back to the default text, so a stored text CBool cannot parse,
                ' such as "yes", reads as True for this key, while "0" reads as False.
                ClassVarHernoemAttachments = _
                    MyCBool(GetOverridingUserSetting _
                        (StrRegAppName, StrRegSection, Me.HernoemAttachmentsIDString, _
                        HernoemAttachmentsValueDefault), _
                        HernoemAttachmentsValueDefault)

                ValueIsKnownHernoemAttachments = True

            End If
            Return ClassVarHernoemAttachments
        End Get
        Set(ByVal NewValue As Boolean)
            ' Only the texts "True" and "False" pass. NewValue.ToString is what gets stored. The
            ' cache takes what UpdateSetting reports back, so a policy value wins over the
            ' request. The Boolean setters below follow the same pattern.
            Select Case Conversions.LongToBool(NewValue).ToString
                Case HernoemAttachmentsValue1, HernoemAttachmentsValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.HernoemAttachmentsIDString, _
                        HernoemAttachmentsValueDefault, NewValue.ToString))
                    ClassVarHernoemAttachments = NewValue
            End Select
        End Set
    End Property


    Public Property ConfigKey() As String
        Get
            If ValueIsKnownConfigKey = False Then
                ' The default passed in comes from the license at the moment of this first read; a
                ' later license change does not alter the cached result.
                ClassVarConfigKey = _
                    GetOverridingUserSetting(StrRegAppName, StrRegSection, _
                        Me.ConfigKeyIDString, ConfigKeyValueDefault)
                ValueIsKnownConfigKey = True


            End If

            ' The value is read from storage once, but the demo clock is checked on every read.
            ' When the clock runs out for a value the license may not store, the cache falls back
            ' to the license default. Storage is untouched, because the restricted value was never
            ' written.
            If EvaluateTimer(ConfigKeyTimer, Me.ConfigKeyIDString, ClassVarConfigKey) Then
                ' Example: under _Demo a user sets "Smart", which is held in memory and starts the
                ' clock. Once GetTimeIsUp reports the period over, the next read replaces "Smart"
                ' with the _Demo default "Easy" and returns that.
                ClassVarConfigKey = ConfigKeyValueDefault
            End If

            Return ClassVarConfigKey
        End Get

        Set(ByVal NewValue As String)

            ' Only the five ConfigKeyValue strings are accepted, compared exactly. Anything else
            ' is ignored without error, and the cache stays as it was.
            Select Case NewValue
                Case ConfigKeyValue1, ConfigKeyValue2, ConfigKeyValue3, ConfigKeyValue4, ConfigKeyValue5

                    ' A value the license may not store is kept in memory only and starts the demo
                    ' clock. The cache takes the new value in both cases.
                    If SettingMayBeUpdatedInReg(NewValue, ConfigKeyValueDefault, Me.ConfigKeyIDString) Then
                        ' UpdateSetting may return a policy value instead of NewValue; that
                        ' returned text is what gets cached.
                        NewValue = UpdateSetting(Me.ConfigKeyIDString, ConfigKeyValueDefault, NewValue)
                    Else
                        ' Nothing is written in this branch, so storage keeps its previous
                        ' ConfigKey, and a new IReg instance reads that stored value again.
                        SetTimer(ConfigKeyTimer)
                    End If


                    ClassVarConfigKey = NewValue
                    ' Raising the flag stops the getter from replacing an in-memory value with the
                    ' stored one, which is what keeps a restricted value alive until the clock
                    ' runs out.
                    ValueIsKnownConfigKey = True
            End Select
        End Set
    End Property
    Public Property ConfigKeyChanged() As Boolean
        Get
            If ValueIsKnownConfigKeyChanged = False Then
                ClassVarConfigKeyChanged = _
                    MyCBool(GetOverridingUserSetting _
                        (StrRegAppName, StrRegSection, Me.ConfigKeyChangedIDString, _
                        ConfigKeyChangedValueDefault), _
                        ConfigKeyChangedValueDefault)
                ValueIsKnownConfigKeyChanged = True
            End If

            Return ClassVarConfigKeyChanged
        End Get

        Set(ByVal NewValue As Boolean)

            ' There is no validation here; the text stored comes from ConvBoolToStr.
            NewValue = StringToBoolean(UpdateSetting(Me.ConfigKeyChangedIDString, _
                        ConfigKeyChangedValueDefault, _
                        BooleanToString(NewValue)))

            ' StringToBoolean turns the text UpdateSetting returned back into a Boolean, so a
            ' policy text decides the cached value.
            ClassVarConfigKeyChanged = NewValue
            ValueIsKnownConfigKeyChanged = True

        End Set
    End Property
    Public Property CheckZip() As Boolean
        Get
            If ValueIsKnownCheckZip = False Then

                ' Text CBool cannot convert reads as False, the CheckZip default, and a stored "1"
                ' reads True because CBool treats every non-zero number as True.
                ClassVarCheckZip = _
                    MyCBool(GetOverridingUserSetting _
                        (StrRegAppName, StrRegSection, Me.CheckZipIDString, _
                        CheckZipValueDefault), _
                        CheckZipValueDefault)
                ValueIsKnownCheckZip = True

            End If
            Return ClassVarCheckZip
        End Get
        Set(ByVal NewValue As Boolean)
            ' Unlike HernoemAttachments, there is no check against the Value1 and Value2 texts
            ' before the write.
            NewValue = StringToBoolean(UpdateSetting(Me.CheckZipIDString, _
                        CheckZipValueDefault, _
                        BooleanToString(NewValue)))

            ClassVarCheckZip = NewValue
            ValueIsKnownCheckZip = True
        End Set
    End Property

    Public Property MaxBodyLines() As Integer
        Get
            If ValueIsKnownMaxBodyLines = False Then
                ' The stored value must be numeric text, or CInt raises an exception out of this
                ' getter.
                ClassVarMaxBodyLines = _
                    CInt(GetOverridingUserSetting _
                        (StrRegAppName, StrRegSection, Me.MaxBodyLinesIDString, _
                        MaxBodyLinesValueDefault))

                ValueIsKnownMaxBodyLines = True
            End If

            Return ClassVarMaxBodyLines
        End Get

        Set(ByVal NewValue As Integer)
            ' If UpdateSetting returns a non-numeric policy value, CInt throws out of the setter
            ' before the cache is touched, so the old cached value stays.
            NewValue = CInt(UpdateSetting(Me.MaxBodyLinesIDString, _
                MaxBodyLinesValueDefault, CStr(NewValue)))
            ClassVarMaxBodyLines = NewValue

            ValueIsKnownMaxBodyLines = True
        End Set
    End Property

    Public Property FCBladeren() As Integer
        Get
            If ValueIsKnownFCBladeren = False Then
                ' This is a per-user value. It is read from USER_SETTINGS without the policy step,
                ' and written on every set even when it equals the default. The form position and
                ' column widths below follow the same pattern.
                ClassVarFCBladeren = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FCBladerenIDString, _
                        FCBladerenValueDefault))

                ValueIsKnownFCBladeren = True
            End If
            Return ClassVarFCBladeren
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FCBladerenIDString, _
                        FCBladerenValueDefault, _
                        NewValue.ToString)
            ' The cache takes NewValue itself. UpdateUserSetting receives a temporary string made
            ' by NewValue.ToString, so even if SaveUserSetting meets a policy value and skips the
            ' write, that value never reaches this cache.
            ClassVarFCBladeren = NewValue
            ValueIsKnownFCBladeren = True
        End Set
    End Property

    Public Property UNCPathLengths() As String
        Get

            If ValueIsKnownUNCPathLengths = False Then
                ' The stored text is not checked on read; only the setter applies the separator
                ' count.
                ClassVarUNCPathLengths = _
                    GetOverridingUserSetting _
                        (StrRegAppName, StrRegSection, Me.UNCPathLengthsIDString, _
                            Me.UNCPathLengthsValueDefault)

                ValueIsKnownUNCPathLengths = True

            End If
            Return ClassVarUNCPathLengths
        End Get
        Set(ByVal RawValue As String)
            ' The pattern needs at least 25 semicolons, since each * can also match semicolons.
            ' The default list, with one entry per drive letter a to z, has exactly 25. Text with
            ' fewer semicolons is dropped without writing and without any error.
            If Not RawValue Like "*;*;*;*;*;*;*;*;" & _
                "*;*;*;*;*;*;*;" & _
                "*;*;*;*;*;*;*;" & _
                "*;*;*;*" Then
                Exit Property
            End If

            ' UpdateSetting may return a policy list that never went through the pattern test
            ' above; it is cached as returned.
            RawValue = UpdateSetting(Me.UNCPathLengthsIDString, _
            UNCPathLengthsValueDefault, RawValue)
            ClassVarUNCPathLengths = RawValue
            ValueIsKnownUNCPathLengths = True
        End Set
    End Property

    Public Property FOEFormTop() As Integer
        Get
            If ValueIsKnownFOEFormTop = False Then
                ' When CInt throws here the flag is never raised, so every later read tries
                ' storage again, and throws again, until the stored text is numeric.
                ClassVarFOEFormTop = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOEFormTopIDString, _
                        FOEFormTopValueDefault))

                ValueIsKnownFOEFormTop = True
            End If
            Return ClassVarFOEFormTop
        End Get
        Set(ByVal NewValue As Integer)
            ' The position is written even when it equals the default, so from then on the saved
            ' value shadows any later change to FOEFormTopValueDefault. The other FOE setters
            ' behave the same way.
            UpdateUserSetting(Me.FOEFormTopIDString, _
                        FOEFormTopValueDefault, _
                        NewValue.ToString)
            ClassVarFOEFormTop = NewValue
            ValueIsKnownFOEFormTop = True
        End Set
    End Property
    Public Property FOEFormLeft() As Integer
        Get
            If ValueIsKnownFOEFormLeft = False Then
                ClassVarFOEFormLeft = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOEFormLeftIDString, _
                        FOEFormLeftValueDefault))

                ValueIsKnownFOEFormLeft = True
            End If
            Return ClassVarFOEFormLeft
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOEFormLeftIDString, _
                        FOEFormLeftValueDefault, _
                        NewValue.ToString)
            ClassVarFOEFormLeft = NewValue
            ValueIsKnownFOEFormLeft = True
        End Set
    End Property
    Public Property FOEDirWdth() As Integer
        Get
            If ValueIsKnownFOEDirWdth = False Then
                ClassVarFOEDirWdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOEDirWdthIDString, _
                        FOEDirWdthValueDefault))

                ValueIsKnownFOEDirWdth = True
            End If
            Return ClassVarFOEDirWdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOEDirWdthIDString, _
                        FOEDirWdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOEDirWdth = NewValue
            ValueIsKnownFOEDirWdth = True
        End Set
    End Property
    Public Property FOEDrvWdth() As Integer
        Get
            If ValueIsKnownFOEDrvWdth = False Then
                ClassVarFOEDrvWdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOEDrvWdthIDString, _
                        FOEDrvWdthValueDefault))

                ValueIsKnownFOEDrvWdth = True
            End If
            Return ClassVarFOEDrvWdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOEDrvWdthIDString, _
                        FOEDrvWdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOEDrvWdth = NewValue
            ValueIsKnownFOEDrvWdth = True
        End Set
    End Property
    Public Property FOECol1Wdth() As Integer
        Get
            If ValueIsKnownFOECol1Wdth = False Then
                ClassVarFOECol1Wdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOECol1WdthIDString, _
                        FOECol1WdthValueDefault))

                ValueIsKnownFOECol1Wdth = True
            End If
            Return ClassVarFOECol1Wdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOECol1WdthIDString, _
                        FOECol1WdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOECol1Wdth = NewValue
            ValueIsKnownFOECol1Wdth = True
        End Set
    End Property
    Public Property FOECol2Wdth() As Integer
        Get
            If ValueIsKnownFOECol2Wdth = False Then
                ClassVarFOECol2Wdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOECol2WdthIDString, _
                        FOECol2WdthValueDefault))

                ValueIsKnownFOECol2Wdth = True
            End If
            Return ClassVarFOECol2Wdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOECol2WdthIDString, _
                        FOECol2WdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOECol2Wdth = NewValue
            ValueIsKnownFOECol2Wdth = True
        End Set
    End Property
    Public Property FOECol3Wdth() As Integer
        Get
            If ValueIsKnownFOECol3Wdth = False Then
                ClassVarFOECol3Wdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOECol3WdthIDString, _
                        FOECol3WdthValueDefault))

                ValueIsKnownFOECol3Wdth = True
            End If
            Return ClassVarFOECol3Wdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOECol3WdthIDString, _
                        FOECol3WdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOECol3Wdth = NewValue
            ValueIsKnownFOECol3Wdth = True
        End Set
    End Property
    Public Property FOECol4Wdth() As Integer
        Get
            If ValueIsKnownFOECol4Wdth = False Then
                ' Reads under "FOEColl4Wdth", the spelling FOECol4WdthIDString returns, so a value
                ' saved under "FOECol4Wdth" is not found.
                ClassVarFOECol4Wdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOECol4WdthIDString, _
                        FOECol4WdthValueDefault))

                ValueIsKnownFOECol4Wdth = True
            End If
            Return ClassVarFOECol4Wdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOECol4WdthIDString, _
                        FOECol4WdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOECol4Wdth = NewValue
            ValueIsKnownFOECol4Wdth = True
        End Set
    End Property
    Public Property FOECol5Wdth() As Integer
        Get
            If ValueIsKnownFOECol5Wdth = False Then
                ClassVarFOECol5Wdth = _
                    CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.FOECol5WdthIDString, _
                        FOECol5WdthValueDefault))

                ValueIsKnownFOECol5Wdth = True
            End If
            Return ClassVarFOECol5Wdth
        End Get
        Set(ByVal NewValue As Integer)
            UpdateUserSetting(Me.FOECol5WdthIDString, _
                        FOECol5WdthValueDefault, _
                        NewValue.ToString)
            ClassVarFOECol5Wdth = NewValue
            ValueIsKnownFOECol5Wdth = True
        End Set
    End Property
    Public Property FileToOpen() As String
        Get
            ' The setter changes only the in-memory value. The stored value is read once and never
            ' written from here.
            If ValueIsKnownFileToOpen = False Then
                ' GetM2FRegINIValue is called directly, without the policy lookup that
                ' GetOverridingUserSetting does first.
                ClassVarFileToOpen = _
                    INIRegistryLib.GetM2FRegINIValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                        FileToOpenIDString, FileToOpenValueDefault)

                ValueIsKnownFileToOpen = True
            End If
            Return ClassVarFileToOpen
        End Get
        Set(ByVal NewValue As String)
            ClassVarFileToOpen = NewValue
            ValueIsKnownFileToOpen = True
        End Set
    End Property
    Public WriteOnly Property OutlookStarting() As Boolean
        Set(ByVal NewValue As Boolean)

            ' This is write-only and kept in memory; nothing is stored, and only "True" and
            ' "False" texts pass.
            Select Case Conversions.LongToBool(NewValue).ToString
                Case OutlookStartingValue1, OutlookStartingValue2
                    ClassVarOutlookStarting = NewValue
            End Select
        End Set
    End Property
    Public Property FileMetHwnd() As String
        Get
            ' Works like FileToOpen: it is read once from SETTINGS, and setting it never writes to
            ' storage.
            If ValueIsKnownFileMetHwnd = False Then
                ClassVarFileMetHwnd = _
                    INIRegistryLib.GetM2FRegINIValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                        FileMetHwndIDString, FileMetHwndValueDefault)

                ValueIsKnownFileMetHwnd = True
            End If
            Return ClassVarFileMetHwnd
        End Get
        Set(ByVal NewValue As String)
            ClassVarFileMetHwnd = NewValue
            ValueIsKnownFileMetHwnd = True
        End Set
    End Property
    Public Property EmailCounter() As Integer
        Get
            If ValueIsKnownEmailCounter = False Then
                ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and "abc"
                ' gives 0. CInt then rounds half to even, so "2.5" becomes 2 and "3.5" becomes 4.
                ClassVarEmailCounter = _
                    CInt(Val(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.EmailCounterIDString, _
                        EmailCounterValueDefault)))

                ValueIsKnownEmailCounter = True
            End If
            Return ClassVarEmailCounter
        End Get
        Set(ByVal NewValue As Integer)
            ' Any Integer is written as it is, negative values included; nothing here limits the
            ' counter's range.
            UpdateUserSetting(Me.EmailCounterIDString, _
                        EmailCounterValueDefault, _
                        NewValue.ToString)
            ClassVarEmailCounter = NewValue
            ValueIsKnownEmailCounter = True
        End Set
    End Property

    Public Property BewaarReFw() As Integer
        Get
            If ValueIsKnownBewaarReFw = False Then
                Dim RawValue As String = _
                    GetOverridingUserSetting(StrRegAppName, StrRegSection, _
                          Me.BewaarReFwIDString, BewaarReFwValueDefault)
                ' Anything other than "1" or "0" becomes the default "1" before CInt, so a corrupt
                ' stored value cannot make CInt fail here.
                If Not RawValue Like BewaarReFwValue1 And Not RawValue Like BewaarReFwValue2 Then
                    RawValue = BewaarReFwValueDefault
                End If

                ' Only "1" or "0" reach this CInt, so after a read the cache always holds 1 or 0.
                ClassVarBewaarReFw = CInt(RawValue)


                ValueIsKnownBewaarReFw = True
            End If
            Return ClassVarBewaarReFw
        End Get
        Set(ByVal NewValue As Integer)
            ' NewValue.ToString gives "1" or "0" only for those two numbers, so 2 or -1 is dropped
            ' without writing and without changing the cache.
            Select Case NewValue.ToString
                Case BewaarReFwValue1, BewaarReFwValue2
                    NewValue = Conversions.BoolToLong(CBool(UpdateSetting(Me.BewaarReFwIDString, _
                        BewaarReFwValueDefault, NewValue.ToString)))

                    ClassVarBewaarReFw = NewValue
                    ValueIsKnownBewaarReFw = True
            End Select
        End Set
    End Property
    Public Property BewaarInOutlook() As Integer
        Get
            If ValueIsKnownBewaarInOutlook = False Then
                ' There is no guard as in BewaarReFw: a stored text that is not numeric makes CInt
                ' throw, and the flag stays False.
                ClassVarBewaarInOutlook = _
                    CInt(GetOverridingUserSetting _
                    (StrRegAppName, StrRegSection, Me.BewaarInOutlookIDString, _
                        BewaarInOutlookValueDefault))

                ValueIsKnownBewaarInOutlook = True
            End If
            Return ClassVarBewaarInOutlook
        End Get
        Set(ByVal NewValue As Integer)
            Select Case NewValue.ToString
                ' Only 1 and 0 are accepted; any other integer is dropped without writing.
                Case BewaarInOutlookValue1, BewaarInOutlookValue2
                    ' The cache takes the returned text through CInt, so a policy value overrides
                    ' the request here as well, and a non-numeric one throws out of the setter.
                    NewValue = CInt(UpdateSetting(Me.BewaarInOutlookIDString, _
                             BewaarInOutlookValueDefault, NewValue.ToString))
                    ClassVarBewaarInOutlook = NewValue
                    ValueIsKnownBewaarInOutlook = True
            End Select
        End Set
    End Property

    Public Property BewaarParentInOutlook() As Integer
        Get
            If ValueIsKnownBewaarParentInOutlook = False Then
                ClassVarBewaarParentInOutlook = _
                    CInt(GetOverridingUserSetting _
                    (StrRegAppName, StrRegSection, Me.BewaarParentInOutlookIDString, _
                        BewaarParentInOutlookValueDefault))

                ValueIsKnownBewaarParentInOutlook = True
            End If
            Return ClassVarBewaarParentInOutlook
        End Get
        Set(ByVal NewValue As Integer)
            Select Case NewValue.ToString
                Case BewaarParentInOutlookValue1, BewaarParentInOutlookValue2
                    NewValue = Conversions.BoolToLong(CBool(UpdateSetting(Me.BewaarParentInOutlookIDString, _
                             BewaarParentInOutlookValueDefault, NewValue.ToString)))

                    ClassVarBewaarParentInOutlook = NewValue
                    ValueIsKnownBewaarParentInOutlook = True
            End Select
        End Set
    End Property

    Public Property AttachmentsOpslaan() As String
        Get
            If ValueIsKnownAttachmentsOpslaan = False Then
                ClassVarAttachmentsOpslaan = _
                    GetOverridingUserSetting _
                            (StrRegAppName, _
                            StrRegSection, _
                            Me.AttachmentsOpslaanIDString, _
                              AttachmentsOpslaanValueDefault)

                ValueIsKnownAttachmentsOpslaan = True
            End If
            Return ClassVarAttachmentsOpslaan
        End Get

        Set(ByVal NewValue As String)

            Select Case NewValue
                ' Only "1", "2" and "4" are accepted, and other text is ignored with the cache
                ' unchanged. The getter does not validate, so a stored value outside this set is
                ' returned as it is.
                Case AttachmentsOpslaanValue1, _
                   AttachmentsOpslaanValue2, _
                   AttachmentsOpslaanValue3
                    NewValue = UpdateSetting(Me.AttachmentsOpslaanIDString, _
                                             AttachmentsOpslaanValueDefault, _
                                             NewValue)

                    ClassVarAttachmentsOpslaan = NewValue
                    ValueIsKnownAttachmentsOpslaan = True
            End Select
        End Set
    End Property

    Public Property SaveParentAtts() As String
        Get
            If ValueIsKnownSaveParentAtts = False Then
                ClassVarSaveParentAtts = _
                    GetOverridingUserSetting _
                            (StrRegAppName, _
                            StrRegSection, _
                            Me.SaveParentAttsIDString, _
                              SaveParentAttsValueDefault)

                ValueIsKnownSaveParentAtts = True
            End If
            Return ClassVarSaveParentAtts
        End Get

        Set(ByVal NewValue As String)

            Select Case NewValue
                ' Accepts the same three texts as AttachmentsOpslaan; anything else is ignored.
                Case SaveParentAttsValue1, _
                   SaveParentAttsValue2, _
                   SaveParentAttsValue3
                    NewValue = UpdateSetting(Me.SaveParentAttsIDString, _
                                             SaveParentAttsValueDefault, _
                                             NewValue)

                    ClassVarSaveParentAtts = NewValue
                    ValueIsKnownSaveParentAtts = True
            End Select
        End Set
    End Property

    Public Property DebugMode() As Boolean
        Get
            If ValueIsKnownDebugMode = False Then
                ' Text CBool cannot convert reads as False, the DebugMode default.
                ClassVarDebugMode = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DebugModeIDString, _
                            DebugModeValueDefault), DebugModeValueDefault)
                ValueIsKnownDebugMode = True
            End If
            Return ClassVarDebugMode
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case DebugModeValue1, DebugModeValue2
                    ' Example: with no company or policy value, setting True saves "True" as a
                    ' user value, while setting False, equal to the default, takes the
                    ' DeleteUserSetting path and writes nothing.
                    NewValue = StringToBoolean(UpdateSetting(Me.DebugModeIDString, _
                        DebugModeValueDefault, NewValue.ToString))
                    ClassVarDebugMode = NewValue
                    ValueIsKnownDebugMode = True
            End Select
        End Set
    End Property

    Public Property AttsInfo() As Boolean
        Get
            If ValueIsKnownAttsInfo = False Then
                ClassVarAttsInfo = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AttsInfoIDString, _
                            AttsInfoValueDefault), AttsInfoValueDefault)

                ValueIsKnownAttsInfo = True
            End If
            Return ClassVarAttsInfo
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case AttsInfoValue1, AttsInfoValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.AttsInfoIDString, _
                        AttsInfoValueDefault, NewValue.ToString))
                    ClassVarAttsInfo = NewValue
                    ValueIsKnownAttsInfo = True
            End Select
        End Set
    End Property

    Public Property QLogging() As Boolean
        Get
            If ValueIsKnownQLogging = False Then
                ClassVarQLogging = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.QLoggingIDString, _
                            QLoggingValueDefault), QLoggingValueDefault)
                ValueIsKnownQLogging = True
            End If
            Return ClassVarQLogging
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case QLoggingValue1, QLoggingValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.QLoggingIDString, _
                        QLoggingValueDefault, NewValue.ToString))
                    ClassVarQLogging = NewValue
                    ValueIsKnownQLogging = True
            End Select
        End Set
    End Property

    Public Property QLogPath() As String
        Get
            If ValueIsKnownQLogPath = False Then

                ' An empty stored path counts as unset, so the default "C:\Temp\" is returned
                ' instead of an empty path.
                ClassVarQLogPath = _
                    GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.QLogPathIDString, QLogPathValueDefault)
                ValueIsKnownQLogPath = True
            End If
            Return ClassVarQLogPath
        End Get
        Set(ByVal NewValue As String)
            ' Stored as given, without any check of the path.
            NewValue = UpdateSetting(Me.QLogPathIDString, QLogPathValueDefault, NewValue)
            ClassVarQLogPath = NewValue
            ValueIsKnownQLogPath = True
        End Set
    End Property

    Public ReadOnly Property SaveAsMsg() As Boolean
        Get
            ' Read-only here. Text that CBool cannot convert falls back to "True".
            If ValueIsKnownSaveAsMsg = False Then
                ClassVarSaveAsMsg = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.SaveAsMsgIDString, _
                            SaveAsMsgValueDefault), SaveAsMsgValueDefault)
                ValueIsKnownSaveAsMsg = True
            End If
            Return ClassVarSaveAsMsg
        End Get
    End Property

    Public ReadOnly Property SaveAsTxt() As Boolean
        Get
            If ValueIsKnownSaveAsTxt = False Then
                ' Read-only here. Text that CBool cannot convert falls back to "False".
                ClassVarSaveAsTxt = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.SaveAsTxtIDString, _
                            SaveAsTxtValueDefault), SaveAsTxtValueDefault)
                ValueIsKnownSaveAsTxt = True
            End If
            Return ClassVarSaveAsTxt
        End Get
    End Property
    Public ReadOnly Property SSFileOpenDialog() As Boolean
        Get
            If ValueIsKnownSSFileOpenDialog = False Then
                ' There is no setter here; the value is read once per instance and stays cached
                ' until the instance is gone.
                ClassVarSSFileOpenDialog = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.SSFileOpenDialogIDString, _
                             SSFileOpenDialogValueDefault), SSFileOpenDialogValueDefault)

                ValueIsKnownSSFileOpenDialog = True
            End If
            Return ClassVarSSFileOpenDialog
        End Get
    End Property

    Public Property MAPIFolder() As String
        Get
            If ValueIsKnownMAPIFolder = False Then
                ' Read through GetUserSetting from USER_SETTINGS, without the policy lookup that
                ' GetOverridingUserSetting does first.
                ClassVarMAPIFolder = _
                    GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.MAPIFolderIDString, _
                        MAPIFolderValueDefault)

                ValueIsKnownMAPIFolder = True
            End If
            Return ClassVarMAPIFolder
        End Get
        Set(ByVal NewValue As String)
            ' A per-user value, written on every set without comparing against the default.
            UpdateUserSetting(Me.MAPIFolderIDString, _
                        MAPIFolderValueDefault, _
                        NewValue)
            ' NewValue is passed by reference through UpdateUserSetting into SaveUserSetting, so
            ' when a policy value blocks the write it is copied back into NewValue, and the cache
            ' holds the policy value rather than the request.
            ClassVarMAPIFolder = NewValue
            ValueIsKnownMAPIFolder = True
        End Set
    End Property

    Public Property SavedMAPI() As String
        Get
            If ValueIsKnownSavedMAPI = False Then
                ClassVarSavedMAPI = _
                    GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.SavedMAPIIDString, _
                        SavedMAPIValueDefault)

                ValueIsKnownSavedMAPI = True
            End If
            Return ClassVarSavedMAPI
        End Get
        Set(ByVal NewValue As String)
            UpdateUserSetting(Me.SavedMAPIIDString, _
                        SavedMAPIValueDefault, _
                        NewValue)
            ' As in MAPIFolder, NewValue travels by reference into SaveUserSetting, so a blocking
            ' policy value replaces it before it is cached.
            ClassVarSavedMAPI = NewValue
            ValueIsKnownSavedMAPI = True
        End Set
    End Property

    Public Property StdKnopZichtbaar() As Boolean
        Get
            If ValueIsKnownStdKnopZichtbaar = False Then
                ClassVarStdKnopZichtbaar = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.StdKnopZichtbaarIDString, _
                            StdKnopZichtbaarValueDefault), StdKnopZichtbaarValueDefault)

                ValueIsKnownStdKnopZichtbaar = True
            End If
            Return ClassVarStdKnopZichtbaar
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case StdKnopZichtbaarValue1, StdKnopZichtbaarValue2
                    ' The default here is "True", so it is setting False that gets saved, and
                    ' setting True that goes the DeleteUserSetting way when no company value is
                    ' stored.
                    NewValue = StringToBoolean(UpdateSetting(Me.StdKnopZichtbaarIDString, _
                        StdKnopZichtbaarValueDefault, NewValue.ToString))
                    ClassVarStdKnopZichtbaar = NewValue
                    ValueIsKnownStdKnopZichtbaar = True
            End Select
        End Set
    End Property

    Public Property UseDB() As Boolean
        Get
            If ValueIsKnownUseDB = False Then
                ' Returns True when either the Dutch "GebruikDataBase" key or the English
                ' "UseDatabase" key reads True. Or does not short-circuit, so both keys are always
                ' read.
                ClassVarUseDB = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.UseDBIDString, _
                            UseDBValueDefault), UseDBValueDefault) Or _
                    MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.UseDBIDStringEN, _
                            UseDBValueDefault), UseDBValueDefault)

                ValueIsKnownUseDB = True
            End If
            Return ClassVarUseDB
        End Get
        Set(ByVal NewValue As Boolean)

        End Set
    End Property


    Public Property BrievenboekINI() As Boolean
        Get
            If ValueIsKnownBrievenboekINI = False Then
                ClassVarBrievenboekINI = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BrievenboekINIIDString, _
                            BrievenboekINIValueDefault), BrievenboekINIValueDefault)

                ValueIsKnownBrievenboekINI = True
            End If
            Return ClassVarBrievenboekINI
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case BrievenboekINIValue1, BrievenboekINIValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.BrievenboekINIIDString, _
                        BrievenboekINIValueDefault, NewValue.ToString))
                    ClassVarBrievenboekINI = NewValue
                    ValueIsKnownBrievenboekINI = True
            End Select
        End Set
    End Property

    Public Property ContinueLegacy() As Boolean
        Get
            If ValueIsKnownContinueLegacy = False Then
                ClassVarContinueLegacy = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.ContinueLegacyIDString, _
                            ContinueLegacyValueDefault), ContinueLegacyValueDefault)

                ValueIsKnownContinueLegacy = True
            End If
            Return ClassVarContinueLegacy
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case ContinueLegacyValue1, ContinueLegacyValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.ContinueLegacyIDString, _
                        ContinueLegacyValueDefault, NewValue.ToString))
                    ClassVarContinueLegacy = NewValue
                    ValueIsKnownContinueLegacy = True
            End Select
        End Set
    End Property

    Public Property AddProject2Subject() As Boolean
        Get
            If ValueIsKnownAddProject2Subject = False Then
                ClassVarAddProject2Subject = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AddProject2SubjectIDString, _
                            AddProject2SubjectValueDefault), AddProject2SubjectValueDefault)

                ValueIsKnownAddProject2Subject = True
            End If
            Return ClassVarAddProject2Subject
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case AddProject2SubjectValue1, AddProject2SubjectValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.AddProject2SubjectIDString, _
                        AddProject2SubjectValueDefault, NewValue.ToString))
                    ClassVarAddProject2Subject = NewValue
                    ValueIsKnownAddProject2Subject = True
            End Select
        End Set
    End Property

    Public ReadOnly Property Voorloop() As String
        Get
            ' This value is not cached: every read goes to storage and logs its result. A registry
            ' value under the old name "RegistratieVoorloop" is copied to "RefToken" and deleted
            ' on its first read. An INI entry under the old name is only read, never moved. Errors
            ' are shown and yield an empty string.
            Dim strValue As String = ""

            Try

                ' RefToken is read through GetM2FRegINIValue, so the policy lookup of
                ' GetOverridingUserSetting plays no part in Voorloop.
                strValue = _
                    INIRegistryLib.GetM2FRegINIValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                        "RefToken", "")

                If strValue <> "" Then
                    Return strValue
                End If

                strValue = _
                    INIRegistryLib.GetM2FRegValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                        "RegistratieVoorloop", "")

                If strValue <> "" Then

                    INIRegistryLib.SetM2FRegValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                          "RefToken", strValue, Microsoft.Win32.RegistryValueKind.String)

                    INIRegistryLib.DeleteM2FRegValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                          "RegistratieVoorloop")

                    Return strValue
                End If

                strValue = _
                    INIRegistryLib.GetM2FINIValue _
                    (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, _
                        "RegistratieVoorloop", "")

                Return strValue

            Catch ex As Exception
                LogError(ex.Message, "Voorloop")
                strValue = ""
                Return strValue
            Finally
                ' This also runs after each Return above, so every outcome is logged, including
                ' the empty result of an error.
                LogError("REG.Voorloop", strValue)
            End Try

        End Get
    End Property


    Public Property GebruikJaar() As String
        Get
            If ValueIsKnownGebruikJaar = False Then
                ' The text is returned as stored; no Boolean conversion happens, even though the
                ' default is "True".
                ClassVarGebruikJaar = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.GebruikJaarIDString, _
                        GebruikJaarValueDefault)
                ValueIsKnownGebruikJaar = True
            End If
            Return ClassVarGebruikJaar
        End Get
        Set(ByVal Value As String)
            ' The value is stored as text without checking it against "True" or "False".
            Value = UpdateSetting(Me.GebruikJaarIDString, _
                                     GebruikJaarValueDefault, Value)

            ClassVarGebruikJaar = Value
            ValueIsKnownGebruikJaar = True
        End Set
    End Property

    Public Property GebruikAchterRef() As String
        Get
            If ValueIsKnownGebruikAchterRef = False Then
                ClassVarGebruikAchterRef = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.GebruikAchterRefIDString, _
                        GebruikAchterRefValueDefault)

                ValueIsKnownGebruikAchterRef = True
            End If
            Return ClassVarGebruikAchterRef
        End Get
        Set(ByVal Value As String)
            Value = UpdateSetting(Me.GebruikAchterRefIDString, _
                                     GebruikAchterRefValueDefault, Value)

            ClassVarGebruikAchterRef = Value
            ValueIsKnownGebruikAchterRef = True
        End Set
    End Property

    Public Property DBPath() As String
        Get
            If ValueIsKnownDBPath = False Then
                ' DBPathValueDefault is evaluated as an argument before the call, so the user
                ' folder is computed on the first read even when a stored path wins.
                ClassVarDBPath = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DBPathIDString, Me.DBPathValueDefault)

                ValueIsKnownDBPath = True
            End If
            Return ClassVarDBPath
        End Get
        Set(ByVal NewValue As String)
            ' Stored as given. The default path is computed again on each set from GetPath.
            NewValue = UpdateSetting(Me.DBPathIDString, Me.DBPathValueDefault, NewValue)
            ClassVarDBPath = NewValue
            ValueIsKnownDBPath = True
        End Set
    End Property

    Public ReadOnly Property DBPathValueDefault() As String
        Get
            ' The file name is appended directly to the result of GetPath, which therefore has to
            ' end with a path separator.
            Return MailToFilePad.GetUserFolder(False, False, "") & "MailToFile.mdb"
        End Get
    End Property

    Public Property FlexDB() As String
        Get
            If ValueIsKnownFlexDB = False Then
                ClassVarFlexDB = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.FlexDBIDString, Me.FlexDBValueDefault)

                ValueIsKnownFlexDB = True
            End If
            Return ClassVarFlexDB
        End Get
        Set(ByVal NewValue As String)
            ' An empty FlexDB equals the empty default, so with no company value it takes the
            ' DeleteUserSetting path instead of being saved.
            NewValue = UpdateSetting(Me.FlexDBIDString, Me.FlexDBValueDefault, NewValue)
            ClassVarFlexDB = NewValue
            ValueIsKnownFlexDB = True
        End Set
    End Property

    Public ReadOnly Property FlexDBValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public Property ShortcutFolder() As String
        Get
            If ValueIsKnownShortcutFolder = False Then
                ' ShortcutFolderValueDefault is evaluated as an argument, so GetM2FShortcutFolder
                ' runs on each first read, even when a stored folder is found.
                ClassVarShortcutFolder = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.ShortcutFolderIDString, Me.ShortcutFolderValueDefault)

                ValueIsKnownShortcutFolder = True
            End If
            Return ClassVarShortcutFolder
        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.ShortcutFolderIDString, Me.ShortcutFolderValueDefault, NewValue)
            ClassVarShortcutFolder = NewValue
            ValueIsKnownShortcutFolder = True
        End Set
    End Property

    Public ReadOnly Property ShortcutFolderValueDefault() As String
        Get
            ' This is evaluated on every call. Only the setting read by ShortcutFolder is cached.
            Return M2FMetaCollect.GetM2FShortcutFolder
        End Get
    End Property

    Public Property InitialSelection() As String
        Get
            If ValueIsKnownInitialSelection = False Then

                ' The default "0" is text; InitialSelection returns it as a String without
                ' conversion.
                ClassVarInitialSelection = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.InitialSelectionIDString, Me.InitialSelectionValueDefault)

                ValueIsKnownInitialSelection = True
            End If
            Return ClassVarInitialSelection
        End Get
        Set(ByVal Value As String)

            Value = UpdateSetting(Me.InitialSelectionIDString, Me.InitialSelectionValueDefault, Value)
            ClassVarInitialSelection = Value
            ValueIsKnownInitialSelection = True
        End Set
    End Property

    Public ReadOnly Property InitialSelectionValueDefault() As String
        Get
            Return "0"
        End Get
    End Property

    Public Property DotNET_URL() As String
        Get
            If ValueIsKnownDotNET_URL = False Then

                ClassVarDotNET_URL = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DotNET_URLIDString, Me.DotNET_URLValueDefault)

                ValueIsKnownDotNET_URL = True
            End If
            Return ClassVarDotNET_URL
        End Get
        Set(ByVal Value As String)

            Value = UpdateSetting(Me.DotNET_URLIDString, Me.DotNET_URLValueDefault, Value)
            ClassVarDotNET_URL = Value
            ValueIsKnownDotNET_URL = True
        End Set
    End Property

    Public ReadOnly Property DotNET_URLValueDefault() As String
        Get
            Return _
                "http://download.microsoft.com/download/" & _
                "5/6/7/567758a3-759e-473e-bf8f-52154438565a/dotnetfx.exe"

        End Get
    End Property

    Public Property AutoDirectories() As String
        Get
            If ValueIsKnownAutoDirectories = False Then

                ' Empty by default, and an empty stored value also counts as unset, so this reads
                ' "" unless non-empty text is stored somewhere.
                ClassVarAutoDirectories = _
                    GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AutoDirectoriesIDString, _
                             AutoDirectoriesValueDefault)

                ValueIsKnownAutoDirectories = True
            End If
            Return ClassVarAutoDirectories
        End Get
        Set(ByVal Value As String)

            Value = UpdateSetting(Me.AutoDirectoriesIDString, Me.AutoDirectoriesValueDefault, Value)
            ClassVarAutoDirectories = Value
            ValueIsKnownAutoDirectories = True

        End Set
    End Property

    Public ReadOnly Property AutoDirectoriesValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    ' Subfolder overriding default position
    Public Property AutoOLSubFolderIn() As String
        Get
            If ValueIsKnownAutoOLSubFolderIn = False Then

                ClassVarAutoOLSubFolderIn = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AutoOLSubFolderInIDString, _
                             AutoOLSubFolderInValueDefault)

                ValueIsKnownAutoOLSubFolderIn = True
            End If
            Return ClassVarAutoOLSubFolderIn
        End Get
        Set(ByVal Value As String)

            Value = UpdateSetting(Me.AutoOLSubFolderInIDString, Me.AutoOLSubFolderInValueDefault, Value)
            ClassVarAutoOLSubFolderIn = Value
            ValueIsKnownAutoOLSubFolderIn = True

        End Set
    End Property

    Public ReadOnly Property AutoOLSubFolderInValueDefault() As String
        Get
            Return ""
        End Get
    End Property

    Public Property AutoOLSubFolderOut() As String
        Get
            If ValueIsKnownAutoOLSubFolderOut = False Then

                ClassVarAutoOLSubFolderOut = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AutoOLSubFolderOutIDString, _
                             AutoOLSubFolderOutValueDefault)

                ValueIsKnownAutoOLSubFolderOut = True
            End If
            Return ClassVarAutoOLSubFolderOut
        End Get
        Set(ByVal Value As String)

            Value = UpdateSetting(Me.AutoOLSubFolderOutIDString, Me.AutoOLSubFolderOutValueDefault, Value)
            ClassVarAutoOLSubFolderOut = Value
            ValueIsKnownAutoOLSubFolderOut = True

        End Set
    End Property

    Public ReadOnly Property AutoOLSubFolderOutValueDefault() As String
        Get
            Return ""
        End Get
    End Property


    Public Property DBTable() As String
        Get
            If ValueIsKnownDBTable = False Then
                ClassVarDBTable = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DBTableIDString, Me.DBTableValueDefault)

                ValueIsKnownDBTable = True
            End If
            Return ClassVarDBTable
        End Get
        Set(ByVal NewValue As String)
            ' Example: with no company value, setting "TblDocGeg" equals the default and writes
            ' nothing, while any other table name is saved as a user value.
            NewValue = UpdateSetting(Me.DBTableIDString, Me.DBTableValueDefault, NewValue)
            ClassVarDBTable = NewValue
            ValueIsKnownDBTable = True
        End Set
    End Property

    Public Property DBIDColumn() As String
        Get
            If ValueIsKnownDBIDColumn = False Then
                ClassVarDBIDColumn = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DBIDColumnIDString, Me.DBIDColumnValueDefault)

                ValueIsKnownDBIDColumn = True
            End If
            Return ClassVarDBIDColumn

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.DBIDColumnIDString, Me.DBIDColumnValueDefault, NewValue)
            ClassVarDBIDColumn = NewValue
            ValueIsKnownDBIDColumn = True
        End Set
    End Property

    Public Property BBKlantDirDBVeld() As String
        Get
            If ValueIsKnownBBKlantDirDBVeld = False Then

                ' The BB field-name settings all default to empty text and share the same
                ' read-once, write-through pattern.
                ClassVarBBKlantDirDBVeld = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBKlantDirDBVeldIDString, Me.BBKlantDirDBVeldValueDefault)

                ValueIsKnownBBKlantDirDBVeld = True
            End If
            Return ClassVarBBKlantDirDBVeld

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.BBKlantDirDBVeldIDString, Me.BBKlantDirDBVeldValueDefault, NewValue)
            ClassVarBBKlantDirDBVeld = NewValue
            ValueIsKnownBBKlantDirDBVeld = True
        End Set
    End Property
    Public Property BBKlantSubdirDBVeld() As String
        Get
            If ValueIsKnownBBKlantSubdirDBVeld = False Then

                ClassVarBBKlantSubdirDBVeld = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBKlantSubdirDBVeldIDString, Me.BBKlantSubdirDBVeldValueDefault)

                ValueIsKnownBBKlantSubdirDBVeld = True
            End If
            Return ClassVarBBKlantSubdirDBVeld

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.BBKlantSubdirDBVeldIDString, Me.BBKlantSubdirDBVeldValueDefault, NewValue)
            ClassVarBBKlantSubdirDBVeld = NewValue
            ValueIsKnownBBKlantSubdirDBVeld = True
        End Set
    End Property

    Public Property BBCorrDirDBVeld() As String
        Get
            If ValueIsKnownBBCorrDirDBVeld = False Then

                ClassVarBBCorrDirDBVeld = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBCorrDirDBVeldIDString, Me.BBCorrDirDBVeldValueDefault)

                ValueIsKnownBBCorrDirDBVeld = True
            End If
            Return ClassVarBBCorrDirDBVeld

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.BBCorrDirDBVeldIDString, Me.BBCorrDirDBVeldValueDefault, NewValue)
            ClassVarBBCorrDirDBVeld = NewValue
            ValueIsKnownBBCorrDirDBVeld = True
        End Set
    End Property
    Public Property BBCorrSubdirDBVeld() As String
        Get
            If ValueIsKnownBBCorrSubdirDBVeld = False Then

                ClassVarBBCorrSubdirDBVeld = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBCorrSubdirDBVeldIDString, Me.BBCorrSubdirDBVeldValueDefault)

                ValueIsKnownBBCorrSubdirDBVeld = True
            End If
            Return ClassVarBBCorrSubdirDBVeld

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.BBCorrSubdirDBVeldIDString, Me.BBCorrSubdirDBVeldValueDefault, NewValue)
            ClassVarBBCorrSubdirDBVeld = NewValue
            ValueIsKnownBBCorrSubdirDBVeld = True
        End Set
    End Property

    Public Property BBVoorloopSeparator() As String
        Get
            If ValueIsKnownBBVoorloopSeparator = False Then
                ClassVarBBVoorloopSeparator = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBVoorloopSeparatorIDString, Me.BBVoorloopSeparatorValueDefault)

                ValueIsKnownBBVoorloopSeparator = True
            End If
            Return ClassVarBBVoorloopSeparator

        End Get
        Set(ByVal NewValue As String)
            ' Example: setting "" differs from the default "." and is saved, so this instance
            ' caches "". A new instance reads the empty stored text as unset and returns "."
            ' again.
            NewValue = UpdateSetting(Me.BBVoorloopSeparatorIDString, Me.BBVoorloopSeparatorValueDefault, NewValue)
            ClassVarBBVoorloopSeparator = NewValue
            ValueIsKnownBBVoorloopSeparator = True
        End Set
    End Property

    Public Property BBJaarnummerSeparator() As String
        Get
            If ValueIsKnownBBJaarnummerSeparator = False Then
                ClassVarBBJaarnummerSeparator = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBJaarnummerSeparatorIDString, Me.BBJaarnummerSeparatorValueDefault)

                ValueIsKnownBBJaarnummerSeparator = True
            End If
            Return ClassVarBBJaarnummerSeparator

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.BBJaarnummerSeparatorIDString, Me.BBJaarnummerSeparatorValueDefault, NewValue)
            ClassVarBBJaarnummerSeparator = NewValue
            ValueIsKnownBBJaarnummerSeparator = True
        End Set
    End Property

    Public Property BBRestartAtNewYear() As String
        Get
            If ValueIsKnownBBRestartAtNewYear = False Then

                ClassVarBBRestartAtNewYear = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BBRestartAtNewYearIDString, Me.BBRestartAtNewYearValueDefault)

                ValueIsKnownBBRestartAtNewYear = True
            End If
            Return ClassVarBBRestartAtNewYear

        End Get
        Set(ByVal NewValue As String)
            NewValue = UpdateSetting(Me.BBRestartAtNewYearIDString, Me.BBRestartAtNewYearValueDefault, NewValue)
            ClassVarBBRestartAtNewYear = NewValue
            ValueIsKnownBBRestartAtNewYear = True
        End Set
    End Property

    Public Property Behouden() As String
        Get
            If ValueIsKnownBehouden = False Then
                ' The license-dependent default is taken at this first read. Register clears only
                ' the license and registration flags, so after a license change the cached
                ' Behouden stays as it was.
                ClassVarBehouden = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BehoudenIDString, _
                        BehoudenValueDefault)
                ValueIsKnownBehouden = True
            End If
            Return ClassVarBehouden
        End Get
        Set(ByVal NewValue As String)
            Select Case NewValue
                ' Only "4", "2" and "1" are accepted. The default written against depends on the
                ' license, see BehoudenValueDefault.
                Case Me.BehoudenValue3, Me.BehoudenValue2, Me.BehoudenValue1

                    ' Example: under _Full the default is "1", so with no company or policy value
                    ' setting "1" goes the DeleteUserSetting way and writes nothing, while "4" is
                    ' saved as a user value.
                    NewValue = UpdateSetting(Me.BehoudenIDString, _
                                             BehoudenValueDefault, NewValue)

                    ClassVarBehouden = NewValue
                    ValueIsKnownBehouden = True
            End Select
        End Set
    End Property

    Public Property BehoudParent() As String
        Get
            If ValueIsKnownBehoudParent = False Then
                ClassVarBehoudParent = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.BehoudParentIDString, _
                        BehoudParentValueDefault)
                ValueIsKnownBehoudParent = True
            End If
            Return ClassVarBehoudParent
        End Get
        Set(ByVal NewValue As String)
            Select Case NewValue
                ' Accepts the same three texts as Behouden, with the license-dependent default
                ' from BehoudParentValueDefault.
                Case Me.BehoudParentValue3, Me.BehoudParentValue2, Me.BehoudParentValue1

                    NewValue = UpdateSetting(Me.BehoudParentIDString, _
                                             BehoudParentValueDefault, NewValue)

                    ClassVarBehoudParent = NewValue
                    ValueIsKnownBehoudParent = True
            End Select
        End Set
    End Property

    Public Property PrintParent() As String
        Get
            If ValueIsKnownPrintParent = False Then
                ClassVarPrintParent = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.PrintParentIDString, _
                        PrintParentValueDefault)
                ValueIsKnownPrintParent = True
            End If
            Return ClassVarPrintParent
        End Get
        Set(ByVal Value As String)
            Select Case Value
                ' Only "4", "2" and "1" are accepted; anything else leaves storage and cache
                ' unchanged.
                Case Me.PrintParentValue3, Me.PrintParentValue2, Me.PrintParentValue1
                    Value = UpdateSetting(Me.PrintParentIDString, _
                                             PrintParentValueDefault, Value)

                    ClassVarPrintParent = Value
                    ValueIsKnownPrintParent = True
            End Select
        End Set
    End Property

    Public Property ReFw() As String
        Get
            If ValueIsKnownReFw = False Then
                ClassVarReFw = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.ReFwIDString, _
                        ReFwValueDefault)
                ' Stored values other than "1", "2" and "4" are replaced by the default "1". These
                ' plain digits hold no Like wildcards, so the tests act as exact comparisons.
                If Not ClassVarReFw Like ReFwValue1 And _
                    Not ClassVarReFw Like ReFwValue2 And _
                    Not ClassVarReFw Like ReFwValue3 _
                    Then ClassVarReFw = ReFwValueDefault

                ValueIsKnownReFw = True
            End If

            ' Follows the same demo-clock rule as ConfigKey: an expired restricted value falls
            ' back to "1" in memory.
            If EvaluateTimer(ReFwTimer, Me.ReFwIDString, ClassVarReFw) Then
                ' Only reached once the getter has run; from then on an expired "2" or "4" under
                ' _Demo reads as "1".
                ClassVarReFw = ReFwValueDefault
            End If

            Return ClassVarReFw
        End Get
        Set(ByVal Value As String)
            Select Case Value
                Case Me.ReFwValue1, Me.ReFwValue2, Me.ReFwValue3

                    ' Restricted values are held in memory only and start the shared demo clock.
                    If SettingMayBeUpdatedInReg(Value, ReFwValueDefault, Me.ReFwIDString) Then
                        ' UpdateSetting's return, possibly a policy text, replaces Value, and that
                        ' text is not checked against the three allowed values again before it is
                        ' cached.
                        Value = UpdateSetting(Me.ReFwIDString, _
                                          ReFwValueDefault, Value)
                    Else
                        ' Storage is left as it was, so a new instance reads the ReFw stored
                        ' earlier.
                        SetTimer(ReFwTimer)
                    End If

                    ClassVarReFw = Value
                    ValueIsKnownReFw = True
            End Select
        End Set
    End Property

    Public Property RootCorr() As String
        Get
            If ValueIsKnownRootCorr = False Then
                ClassVarRootCorr = GetOverridingUserSetting _
                                (StrRegAppName, StrRegSection, Me.RootCorrIDString, _
                                            RootCorrValueDefault)
                ' The flag is raised only for a non-empty result. Like "" matches the empty string
                ' alone, so an empty value is looked up again on every read until one is found.
                ValueIsKnownRootCorr = Not ClassVarRootCorr Like ""
            End If

            Return ClassVarRootCorr

        End Get
        Set(ByVal Value As String)

            ' The setter raises the flag whatever it stores, so an empty Value set here stays
            ' cached, unlike an empty value found by the getter.
            Value = UpdateSetting(Me.RootCorrIDString, _
                    RootCorrValueDefault, Value)

            ClassVarRootCorr = Value
            ValueIsKnownRootCorr = True

        End Set
    End Property

    Public ReadOnly Property RootCorrValueDefault() As String
        Get
            ' Uses the My Documents path, cached once it is non-empty.
            If ValueIsKnownRootCorrValueDefault = False Then

                Dim tmpRootCorrValueDefault As String = _
                   System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                ClassVarRootCorrValueDefault = _
                tmpRootCorrValueDefault
                ValueIsKnownRootCorrValueDefault = _
                Not ClassVarRootCorrValueDefault Like ""
            End If
            Return ClassVarRootCorrValueDefault
        End Get
    End Property

    Public Property RootKlPr() As String
        Get
            If ValueIsKnownRootKlPr = False Then
                ' RootKlPrValueDefault is evaluated before the lookup, so GetFPERootFolder runs on
                ' the first read even when a stored folder wins.
                ClassVarRootKlPr = GetOverridingUserSetting _
                                (StrRegAppName, StrRegSection, Me.RootKlPrIDString, RootKlPrValueDefault)

                ' Unlike RootCorr and RootFldr, this value is cached even when it is empty.
                ValueIsKnownRootKlPr = True
            End If

            Return ClassVarRootKlPr

        End Get
        Set(ByVal Value As String)

            ' The default compared against inside UpdateSetting is the computed folder cached by
            ' RootKlPrValueDefault, so setting exactly that folder, with no company value stored,
            ' writes nothing.
            Value = UpdateSetting(Me.RootKlPrIDString, _
                                  RootKlPrValueDefault, Value)

            ClassVarRootKlPr = Value
            ValueIsKnownRootKlPr = True

        End Set
    End Property

    Public Property RootFldr() As String
        Get
            If ValueIsKnownRootFldr = False Then
                ClassVarRootFldr = GetOverridingUserSetting _
                                (StrRegAppName, StrRegSection, Me.RootFldrIDString, RootFldrValueDefault)

                ' Follows the same rule as RootCorr: an empty value is not cached and is looked up
                ' again on the next read.
                ValueIsKnownRootFldr = Not ClassVarRootFldr Like ""
            End If

            Return ClassVarRootFldr

        End Get
        Set(ByVal Value As String)

            Value = UpdateSetting(Me.RootFldrIDString, RootFldrValueDefault, Value)

            ClassVarRootFldr = Value
            ValueIsKnownRootFldr = True

        End Set
    End Property


    Public ReadOnly Property RootKlPrValueDefault() As String
        Get
            Try
                ' GetFPERootFolder is preferred, and My Documents is the fallback when it is
                ' empty. The result is cached only when non-empty. On an exception the previous
                ' cached value is returned, which is Nothing before the first success.
                If ValueIsKnownRootKlPrValueDefault = False Then

                    Dim tmpRootKlPrValueDefault As String = _
                         GetFPERootFolder
                    If tmpRootKlPrValueDefault = "" Then
                        tmpRootKlPrValueDefault = _
                       System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    End If
                    ClassVarRootKlPrValueDefault = _
                    tmpRootKlPrValueDefault
                    ValueIsKnownRootKlPrValueDefault = _
                    ClassVarRootKlPrValueDefault <> ""
                End If
                Return ClassVarRootKlPrValueDefault

            Catch ex As Exception
                LogError(ex.Message, "RootKlPrValueDefault property")
                Return ClassVarRootKlPrValueDefault

            End Try

        End Get
    End Property

    Public ReadOnly Property RootFldrValueDefault() As String
        Get
            Try
                ' Uses the same source and fallback as RootKlPrValueDefault, cached only when
                ' non-empty.
                If ValueIsKnownRootFldrValueDefault = False Then

                    Dim tmpRootFldrValueDefault As String = _
                         GetFPERootFolder
                    If tmpRootFldrValueDefault = "" Then
                        tmpRootFldrValueDefault = _
                       System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    End If
                    ClassVarRootFldrValueDefault = _
                    tmpRootFldrValueDefault
                    ValueIsKnownRootFldrValueDefault = _
                    Not ClassVarRootFldrValueDefault Like ""
                End If
                Return ClassVarRootFldrValueDefault

            Catch ex As Exception
                LogError("Property RootFldrValueDefault: " & ex.Message, ex.HResult)
                Return ClassVarRootKlPrValueDefault

            End Try

        End Get
    End Property


    Public ReadOnly Property Inkorten() As Integer
        Get
            If ValueIsKnownInkorten = False Then
                ' Non-numeric stored text makes CInt raise an exception; only "1" and "0" are the
                ' defined values.
                ClassVarInkorten = CInt(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.InkortenIDString, _
                             InkortenValueDefault))

                ValueIsKnownInkorten = True
            End If
            Return ClassVarInkorten
        End Get
    End Property


    Public ReadOnly Property MidDirKlValue() As String
        Get
            If ValueIsKnownMidDirKl = False Then
                ' Reading MidDirKlValueDefault for its empty text also raises that property's own
                ' known flag.
                ClassVarMidDirKl = _
                    GetOverridingUserSetting(StrRegAppName, StrRegSection, Me.MidDirKlIDString, Me.MidDirKlValueDefault)
                ValueIsKnownMidDirKl = True
            End If
            Return ClassVarMidDirKl
        End Get
    End Property

    Public Property MidDirKlValueDefault() As String
        Get
            ' The getter always gives an empty default. The setter stores the KlantenTussenfolder
            ' setting itself and refreshes the cache read by MidDirKlValue.
            ValueIsKnownMidDirKlValueDefault = True
            Return ""
        End Get
        Set(ByVal NewValue As String)
            ' The default passed here is the literal "", so with no company value an empty
            ' NewValue matches it and is not saved.
            NewValue = UpdateSetting(Me.MidDirKlIDString, "", NewValue)
            ClassVarMidDirKl = NewValue
            ValueIsKnownMidDirKl = True
        End Set
    End Property

    Public ReadOnly Property MidDirCrValue() As String
        Get
            If ValueIsKnownMidDirCr = False Then
                ' With an empty default and empty values counting as unset, this returns "" unless
                ' a non-empty value is stored at some level.
                ClassVarMidDirCr = _
                    GetOverridingUserSetting(StrRegAppName, StrRegSection, Me.MidDirCrIDString, Me.MidDirCrValueDefault)
                ValueIsKnownMidDirCr = True
            End If
            Return ClassVarMidDirCr
        End Get

    End Property
    Public ReadOnly Property MidDirCrValueDefault() As String
        Get
            ValueIsKnownMidDirCrValueDefault = True
            Return ""
        End Get

    End Property

    Public ReadOnly Property KlPrFldrTekstvakValue() As String
        Get
            If ValueIsKnownKlPrFldrTekstvak = False Then
                ' The default text "False" comes back whenever nothing non-empty is stored.
                ClassVarKlPrFldrTekstvak = _
                    GetOverridingUserSetting(StrRegAppName, StrRegSection, _
                    Me.KlPrFldrTekstvakIDString, Me.KlPrFldrTekstvakValueDefault)
                ValueIsKnownKlPrFldrTekstvak = True
            End If
            Return ClassVarKlPrFldrTekstvak
        End Get

    End Property

    Public ReadOnly Property KlPrFldrTekstvakValueDefault() As String
        Get
            ' The default is the text "False", not a Boolean. KlPrFldrTekstvakValue returns the
            ' stored text unconverted.
            ValueIsKnownKlPrFldrTekstvakValueDefault = True
            Return "False"
        End Get
    End Property

    Public Property ActionOnSend() As Boolean
        Get
            If ValueIsKnownActionOnSend = False Then

                ' The default text comes from the license at this first read; MyCBool also falls
                ' back to it for stored text it cannot parse.
                ClassVarActionOnSend = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.ActionOnSendIDString, _
                        Me.ActionOnSendValueDefault), Me.ActionOnSendValueDefault)

                ValueIsKnownActionOnSend = True
            End If

            ' The cached Boolean is turned into "True" or "False" text for the license check. On
            ' expiry the default text is converted back with CBool.
            If EvaluateTimer(ActionOnSendTimer, Me.ActionOnSendIDString, BooleanToString(ClassVarActionOnSend)) Then
                ' Example: under _Demo the user switches ActionOnSend on; "True" differs from the
                ' default "False", so it is held and the clock starts. After the period a read
                ' sees MaybeUpdated refuse "True" and the time up, and returns False.
                ClassVarActionOnSend = CBool(ActionOnSendValueDefault)
            End If

            Return ClassVarActionOnSend

        End Get

        Set(ByVal NewValue As Boolean)
            ' pdc brackets the setter, and the closing call receives the letters collected in
            ' ActionOnSendSetStep. "abce" means stored, "abde" means held under the demo clock,
            ' and "af" means rejected.
            LogMethod("ActionOnSend", True)
            Dim ActionOnSendSetStep As String = "a"
            Select Case Conversions.LongToBool(NewValue).ToString
                Case ActionOnSendValue1, ActionOnSendValue2
                    ActionOnSendSetStep = ActionOnSendSetStep & "b"
                    ' CStr of a Boolean gives "True" or "False", the same text as the default, so
                    ' the default comparison in SettingMayBeUpdatedInReg can match.
                    If SettingMayBeUpdatedInReg(CStr(NewValue), Me.ActionOnSendValueDefault, Me.ActionOnSendIDString) Then
                        ActionOnSendSetStep = ActionOnSendSetStep & "c"
                        ' CBool on the returned text: a policy value such as "1" reads as True,
                        ' and text CBool cannot parse throws out of the setter before the cache is
                        ' set and before the closing LogMethod call.
                        NewValue = CBool(UpdateSetting(Me.ActionOnSendIDString, Me.ActionOnSendValueDefault, _
                        CStr(NewValue)))
                    Else
                        ActionOnSendSetStep = ActionOnSendSetStep & "d"
                        ' The in-memory value starts the demo clock; the stored ActionOnSend stays
                        ' what it was.
                        SetTimer(ActionOnSendTimer)
                    End If

                    ClassVarActionOnSend = NewValue

                    ValueIsKnownActionOnSend = True
                    ActionOnSendSetStep = ActionOnSendSetStep & "e"
                Case Else
                    ActionOnSendSetStep = ActionOnSendSetStep & "f"
            End Select
            LogMethod("ActionOnSend (" & ActionOnSendSetStep & ")", False)
        End Set
    End Property


    Public Property DateInFilename() As Boolean
        Get
            If ValueIsKnownDateInFilename = False Then
                ClassVarDateInFilename = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DateInFilenameIDString, _
                            DateInFilenameValueDefault), DateInFilenameValueDefault)
                ValueIsKnownDateInFilename = True
            End If
            Return ClassVarDateInFilename
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case DateInFilenameValue1, DateInFilenameValue2
                    ' The default here is "True", so with no company value setting True writes
                    ' nothing and setting False is saved.
                    NewValue = StringToBoolean(UpdateSetting(Me.DateInFilenameIDString, _
                        DateInFilenameValueDefault, NewValue.ToString))
                    ClassVarDateInFilename = NewValue
                    ValueIsKnownDateInFilename = True
            End Select
        End Set
    End Property

    Public Property TOSeen() As Boolean
        Get
            If ValueIsKnownTOSeen = False Then
                ClassVarTOSeen = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.TOSeenIDString, _
                        TOSeenValueDefault), TOSeenValueDefault)
                ValueIsKnownTOSeen = True
            End If
            Return ClassVarTOSeen
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case TOSeenValue1, TOSeenValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.TOSeenIDString, _
                        TOSeenValueDefault, NewValue.ToString))
                    ClassVarTOSeen = NewValue
                    ValueIsKnownTOSeen = True
            End Select
        End Set
    End Property

    Public ReadOnly Property Tip() As Int16
        Get
            If ValueIsKnownTip = False Then
                ' CShort needs numeric text within -32768 to 32767, or it raises an exception out
                ' of this getter.
                ClassVarTip = CShort(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.TipIDString, _
                             TipValueDefault))

                ValueIsKnownTip = True
            End If
            Return ClassVarTip
        End Get
    End Property

    Public Property DateFirst() As Boolean
        Get
            If ValueIsKnownDateFirst = False Then
                ClassVarDateFirst = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.DateFirstIDString, _
                         DateFirstValueDefault), DateFirstValueDefault)
                ValueIsKnownDateFirst = True
            End If
            Return ClassVarDateFirst
        End Get
        Set(ByVal NewValue As Boolean)

            Select Case Conversions.LongToBool(NewValue).ToString
                Case DateFirstValue1, DateFirstValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.DateFirstIDString, _
                        DateFirstValueDefault, NewValue.ToString))
                    ClassVarDateFirst = NewValue
                    ValueIsKnownDateFirst = True
            End Select

        End Set
    End Property

    Public Property NoDefaultDir() As Boolean
        Get
            If ValueIsKnownNoDefaultDir = False Then
                ClassVarNoDefaultDir = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.NoDefaultDirIDString, _
                        NoDefaultDirValueDefault), NoDefaultDirValueDefault)
                ValueIsKnownNoDefaultDir = True
            End If
            Return ClassVarNoDefaultDir
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case NoDefaultDirValue1, NoDefaultDirValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.NoDefaultDirIDString, _
                        NoDefaultDirValueDefault, NewValue.ToString))
                    ClassVarNoDefaultDir = NewValue
                    ValueIsKnownNoDefaultDir = True
            End Select
        End Set
    End Property


    Public ReadOnly Property MaxSubLength() As Integer
        Get
            If ValueIsKnownMaxSubLength = False Then
                ' There is no setter here; MaxSubLength is read once, and a non-numeric stored
                ' text makes CInt throw on each read attempt.
                ClassVarMaxSubLength = CInt(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.MaxSubLengthIDString, _
                             MaxSubLengthValueDefault))

                ValueIsKnownMaxSubLength = True
            End If
            Return ClassVarMaxSubLength
        End Get
    End Property

    Public Property RecoveryList() As String
        Get
            If ValueIsKnownRecoveryList = False Then
                ClassVarRecoveryList = _
                    GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.RecoveryListIDString, _
                        RecoveryListValueDefault)

                ValueIsKnownRecoveryList = True
            End If
            Return ClassVarRecoveryList
        End Get
        Set(ByVal NewValue As String)
            ' The whole list is written on every set, even when it equals the default.
            UpdateUserSetting(Me.RecoveryListIDString, _
                        RecoveryListValueDefault, NewValue)

            ' NewValue is passed by reference down to SaveUserSetting, so a policy value in
            ' USER_SETTINGS is copied into NewValue and is what gets cached.
            ClassVarRecoveryList = NewValue
            ValueIsKnownRecoveryList = True
        End Set
    End Property

    Public ReadOnly Property RefDirUse() As Boolean
        Get
            If ValueIsKnownRefDirUse = False Then

                ' Read-only here, and cached after the first read like the reference-folder
                ' settings below.
                ClassVarRefDirUse = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.RefDirUseIDString, _
                            RefDirUseValueDefault), RefDirUseValueDefault)

                ValueIsKnownRefDirUse = True
            End If
            Return ClassVarRefDirUse
        End Get
    End Property

    Public ReadOnly Property AutoEndSubdirUse() As Boolean
        Get
            If ValueIsKnownAutoEndSubdirUse = False Then

                ClassVarAutoEndSubdirUse = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AutoEndSubdirUseIDString, _
                            AutoEndSubdirUseValueDefault), AutoEndSubdirUseValueDefault)

                ValueIsKnownAutoEndSubdirUse = True
            End If
            Return ClassVarAutoEndSubdirUse
        End Get
    End Property
    Public ReadOnly Property AutoEndSubProjectdirUse() As Boolean
        Get
            If ValueIsKnownAutoEndSubProjectdirUse = False Then

                ClassVarAutoEndSubProjectdirUse = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AutoEndSubProjectdirUseIDString, _
                            AutoEndSubProjectdirUseValueDefault), AutoEndSubProjectdirUseValueDefault)

                ValueIsKnownAutoEndSubProjectdirUse = True
            End If
            Return ClassVarAutoEndSubProjectdirUse
        End Get

    End Property

    Public ReadOnly Property AddM2FInfo() As Boolean
        Get
            If ValueIsKnownAddM2FInfo = False Then

                ' The fallback is "True" here, so stored text CBool cannot parse reads as True.
                ClassVarAddM2FInfo = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.AddM2FInfoIDString, _
                            AddM2FInfoValueDefault), AddM2FInfoValueDefault)

                ValueIsKnownAddM2FInfo = True
            End If
            Return ClassVarAddM2FInfo
        End Get
    End Property
    Public ReadOnly Property RefRootDir() As String
        Get
            If ValueIsKnownRefRootDir = False Then

                ' Empty by default; the value is returned as stored text without conversion.
                ClassVarRefRootDir = GetOverridingUserSetting _
                    (StrRegAppName, StrRegSection, Me.RefRootDirIDString, _
                     RefRootDirValueDefault)

                ValueIsKnownRefRootDir = True
            End If
            Return ClassVarRefRootDir
        End Get
    End Property

    Public ReadOnly Property RefRootSubdirLevel() As Integer
        Get
            If ValueIsKnownRefRootSubdirLevel = False Then

                ' Non-numeric stored text makes CInt raise an exception out of this getter.
                ClassVarRefRootSubdirLevel = _
                    CInt(GetOverridingUserSetting _
                    (StrRegAppName, StrRegSection, Me.RefRootSubdirLevelIDString, _
                     RefRootSubdirLevelValueDefault))

                ValueIsKnownRefRootSubdirLevel = True
            End If
            Return ClassVarRefRootSubdirLevel
        End Get
    End Property

    Public ReadOnly Property SubForPathIn() As String
        Get
            If ValueIsKnownSubForPathIn = False Then
                ' SubForPathInValueDefault is evaluated as an argument, so the resource string is
                ' fetched on the first read even when a stored value wins.
                ClassVarSubForPathIn = GetOverridingUserSetting _
                    (StrRegAppName, StrRegSection, Me.SubForPathInIDString, _
                     SubForPathInValueDefault)

                ValueIsKnownSubForPathIn = True
            End If
            Return ClassVarSubForPathIn
        End Get
    End Property
    Public ReadOnly Property SubForPathOut() As String
        Get
            If ValueIsKnownSubForPathOut = False Then
                ClassVarSubForPathOut = GetOverridingUserSetting _
                    (StrRegAppName, StrRegSection, Me.SubForPathOutIDString, _
                    SubForPathOutValueDefault)

                ValueIsKnownSubForPathOut = True
            End If
            Return ClassVarSubForPathOut

        End Get
    End Property

    Public Property SaveAtt() As Boolean
        Get
            If ValueIsKnownSaveAtt = False Then
                Dim strValue1 As String
                Dim strValue2 As String
                ' When pIxtetro is set, a missing or unconvertible value counts as True instead of
                ' the normal default False.
                If pIxtetro Then
                    strValue1 = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.SaveAttIDString, _
                            SaveAttValue1)

                    strValue2 = SaveAttValue1

                    ClassVarSaveAtt = MyCBool(strValue1, strValue2)



                Else
                    strValue1 = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.SaveAttIDString, _
                            SaveAttValueDefault)

                    strValue2 = SaveAttValueDefault

                    ClassVarSaveAtt = MyCBool(strValue1, strValue2)

                End If
                ValueIsKnownSaveAtt = True
            End If
            Return ClassVarSaveAtt
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case SaveAttValue1, SaveAttValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.SaveAttIDString, _
                        SaveAttValueDefault, NewValue.ToString))
                    ClassVarSaveAtt = NewValue
                    ValueIsKnownSaveAtt = True
            End Select
        End Set
    End Property

    Public ReadOnly Property SaveAttParent() As Boolean
        Get
            If ValueIsKnownSaveAttParent = False Then
                ClassVarSaveAttParent = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.SaveAttParentIDString, _
                            SaveAttParentValueDefault), SaveAttParentValueDefault)
                ValueIsKnownSaveAttParent = True
            End If
            Return ClassVarSaveAttParent
        End Get
    End Property

    Public ReadOnly Property ShowLanguage() As Boolean
        Get
            If ValueIsKnownShowLanguage = False Then
                ClassVarShowLanguage = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.ShowLanguageIDString, _
                             ShowLanguageValueDefault), ShowLanguageValueDefault)
                ValueIsKnownShowLanguage = True
            End If
            Return ClassVarShowLanguage
        End Get
    End Property
    Public ReadOnly Property ShowAtt() As Boolean
        Get
            If ValueIsKnownShowAtt = False Then
                ClassVarShowAtt = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.ShowAttIDString, _
                        ShowAttValueDefault), ShowAttValueDefault)
                ValueIsKnownShowAtt = True
            End If
            Return ClassVarShowAtt
        End Get
    End Property

    Public ReadOnly Property MaxReceivers() As Integer
        Get
            If ValueIsKnownMaxReceivers = False Then
                ' A per-user value read from USER_SETTINGS without the policy step. Non-numeric
                ' text makes CInt raise an exception.
                ClassVarMaxReceivers = CInt(GetUserSetting _
                    (StrRegAppName, StrRegUserSection, Me.MaxReceiversIDString, _
                        MaxReceiversValueDefault))

                ValueIsKnownMaxReceivers = True
            End If
            Return ClassVarMaxReceivers
        End Get
    End Property
    Public Property UsePrefix() As Boolean
        Get
            If ValueIsKnownUsePrefix = False Then
                ClassVarUsePrefix = MyCBool(GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.UsePrefixIDString, _
                            UsePrefixValueDefault), UsePrefixValueDefault)
                ValueIsKnownUsePrefix = True
            End If
            Return ClassVarUsePrefix
        End Get
        Set(ByVal NewValue As Boolean)
            Select Case Conversions.LongToBool(NewValue).ToString
                Case UsePrefixValue1, UsePrefixValue2
                    NewValue = StringToBoolean(UpdateSetting(Me.UsePrefixIDString, _
                        UsePrefixValueDefault, NewValue.ToString))
                    ClassVarUsePrefix = NewValue
            End Select
        End Set
    End Property

    Public Property PrefixDate() As String
        Get
            If ValueIsKnownPrefixDate = False Then
                ' Empty by default; the setter writes any text without checking it.
                ClassVarPrefixDate = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.PrefixDateIDString, _
                        Me.PrefixDateValueDefault)
                ValueIsKnownPrefixDate = True
            End If
            Return ClassVarPrefixDate
        End Get
        Set(ByVal Value As String)
            Value = UpdateSetting(Me.PrefixDateIDString, _
                                     Me.PrefixDateValueDefault, Value)
            ClassVarPrefixDate = Value
            ValueIsKnownPrefixDate = True
        End Set
    End Property


    Public ReadOnly Property PrefixEmailBeforeDate() As String
        ' #Prefix
        Get
            ' Read once per instance and never written from this class.
            If ValueIsKnownPrefixEmailBeforeDate = False Then
                ClassVarPrefixEmailBeforeDate = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.PrefixEmailBeforeDateIDString, _
                        Me.PrefixEmailBeforeDateValueDefault)
                ValueIsKnownPrefixEmailBeforeDate = True
            End If
            Return ClassVarPrefixEmailBeforeDate
        End Get
    End Property

    Public ReadOnly Property PrefixEmailAfterDate() As String
        ' #Prefix
        Get
            If ValueIsKnownPrefixEmailAfterDate = False Then
                ClassVarPrefixEmailAfterDate = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.PrefixEmailAfterDateIDString, _
                        Me.PrefixEmailAfterDateValueDefault)
                ValueIsKnownPrefixEmailAfterDate = True
            End If
            Return ClassVarPrefixEmailAfterDate
        End Get
    End Property

    Public ReadOnly Property PrefixAttBeforeDate() As String
        ' #Prefix
        Get
            If ValueIsKnownPrefixAttBeforeDate = False Then
                ClassVarPrefixAttBeforeDate = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.PrefixAttBeforeDateIDString, _
                        Me.PrefixAttBeforeDateValueDefault)
                ValueIsKnownPrefixAttBeforeDate = True
            End If
            Return ClassVarPrefixAttBeforeDate
        End Get
    End Property

    Public ReadOnly Property PrefixAttAfterDate() As String
        ' #Prefix
        Get
            If ValueIsKnownPrefixAttAfterDate = False Then
                ClassVarPrefixAttAfterDate = GetOverridingUserSetting _
                            (StrRegAppName, StrRegSection, Me.PrefixAttAfterDateIDString, _
                        Me.PrefixAttAfterDateValueDefault)
                ValueIsKnownPrefixAttAfterDate = True
            End If
            Return ClassVarPrefixAttAfterDate
        End Get
    End Property

    Public ReadOnly Property TimeIsUp() As Boolean
        Get
            ' Stays False as long as no restricted value has started the clock.
            If GeneralTimer = New DateTime(100, 1, 1, 0, 0, 1) Then
                Return False
            End If

            ' Unlike EvaluateTimer, this asks GetTimeIsUp directly: the license is not consulted
            ' and m_RestartTimer is left unchanged.
            Return GetTimeIsUp()
        End Get
    End Property

    Public Property TSet() As Boolean
        Get
            ' SetTimer raises this flag whenever the clock starts; it is only cleared from
            ' outside.
            Return m_TSet
        End Get
        Set(ByVal value As Boolean)
            m_TSet = value
        End Set
    End Property

    Public Sub SetRegValueW(ByRef KeySection As RegKey, _
                            ByVal KeyName As String, _
                            ByVal KeyValue As String)


        Dim ShNm As String = ""

        Select Case KeySection
            Case RegKey.Settings
                ShNm = Me.StrRegSection
            Case RegKey.User_Settings
                ShNm = Me.StrRegUserSection
            Case RegKey.Email_Info
                ShNm = StrRegInfoSection
        End Select


        INIRegistryLib.SetM2FRegValue _
                (KeySection, KeyName, KeyValue, Microsoft.Win32.RegistryValueKind.String)
    End Sub

    ''' <summary>
    ''' Stores Value for a SETTINGS key and returns the value now in effect; callers must keep the
    ''' return value rather than what they passed. A non-empty policy value wins: nothing is written
    ''' and the policy value is returned. Otherwise the company value from GetCompanySetting is the
    ''' baseline. A Value equal to that baseline is handed to DeleteUserSetting instead of being
    ''' saved, and any other Value is saved as a user value.
    ''' </summary>
    Friend Function UpdateSetting _
        (ByRef IDString As String, _
         ByRef ValueDefault As String, _
         ByVal Value As String) As String
        ' This letter trail marks the path taken and appears in the log line and in any error
        ' caption. "ab" means policy answered. "acefl" means both the company value and Value
        ' equalled the default. "acikl" means a Value differing from a non-default company value
        ' was saved.
        Dim RegDoc As String = "a"
        Try
            ' The policy lookup uses MailToFile_SETTINGS for every IDString; a hit returns before
            ' any company lookup, write or delete.
            Dim tmpRegValue = INIRegistryLib.GetPolicyRegValue _
            (INIRegistryLib.M2FRegType.MailToFile_SETTINGS, IDString)

            If tmpRegValue <> "" Then

                RegDoc = RegDoc & "b"
                Return tmpRegValue

            End If

            ' Example: ValueDefault "False" and no company value, so this gives "False"; Value
            ' "False" takes the e-f path and Value "True" the e-h path. With a company value
            ' "True", Value "True" takes i-j and Value "False" takes i-k.
            tmpRegValue = GetCompanySetting(StrRegAppName, StrRegSection, IDString, ValueDefault)
            RegDoc = RegDoc & "c"
            ' Both branches come down to one rule: Value equal to the company value goes to
            ' DeleteUserSetting, anything else is saved. In the first branch the company value is
            ' the default itself. All comparisons are case-sensitive, so "true" against a default
            ' of "True" counts as a change and is saved.
            If StrComp(tmpRegValue, ValueDefault) = 0 Then
                RegDoc = RegDoc & "e"
                If StrComp(Value, ValueDefault) = 0 Then
                    RegDoc = RegDoc & "f"
                    DeleteUserSetting(StrRegAppName, StrRegSection, IDString)
                Else
                    RegDoc = RegDoc & "h"
                    SaveUserSetting(StrRegAppName, StrRegSection, IDString, Value)
                    ' The result follows the value written, so the caller caches Value.
                    tmpRegValue = Value
                End If
            Else
                RegDoc = RegDoc & "i"
                If StrComp(tmpRegValue, Value) = 0 Then
                    RegDoc = RegDoc & "j"
                    DeleteUserSetting(StrRegAppName, StrRegSection, IDString)
                Else
                    RegDoc = RegDoc & "k"
                    SaveUserSetting(StrRegAppName, StrRegSection, IDString, Value)
                    tmpRegValue = Value
                End If
            End If
            RegDoc = RegDoc & "l"
            ' Apart from the policy path, this always equals Value: in the two delete branches the
            ' company value already equals it.
            Return tmpRegValue
        Catch ex As Exception
            ' On failure the requested Value is returned as if it had been stored, so the caller's
            ' cached field follows the request.
            LogError(ex.Message, "UpdateSetting (" & RegDoc & ")")
            Return Value
        Finally
            ' This runs on every path, including the early return for a policy value.
            LogMessage("UpdateSetting" & " - IDString=" & IDString & " (" & RegDoc & ")", CLogger.LogCommandType.StandardLog_Command)
        End Try

    End Function

    ''' <summary>
    ''' Unlike UpdateSetting, this returns nothing and ignores the company value. A caller that
    ''' passes a variable as Value sees a blocking policy value copied back into it by
    ''' SaveUserSetting; a caller passing an expression does not.
    ''' </summary>
    Private Sub UpdateUserSetting _
        (ByRef IDString As String, _
         ByRef ValueDefault As String, _
         ByRef Value As String)

        ' Writes to USER_SETTINGS through SaveUserSetting without comparing against ValueDefault,
        ' so a value equal to the default is stored as well.
        SaveUserSetting(StrRegAppName, StrRegUserSection, IDString, Value)
    End Sub

    Public Sub Restore(ByRef Value1 As String, ByRef Value2 As String)

        ' Value1 is the registration code and Value2 the name. Like takes the arguments as
        ' patterns, so *, ?, # or [ in an argument can match a different stored value and skip the
        ' write.
        If M2FLib.RegINaam("") Like Value2 And M2FLib.RegRCode("") Like Value1 Then
            Exit Sub
        End If


        ' UpdateSetting may return a policy value. That value is written back into the ByRef
        ' arguments, so the caller sees what is actually in effect.
        Value1 = UpdateSetting(Me.RegRCodeIDString, _
                                   Me.RegRCodeValueDefault, Value1)
        Value2 = UpdateSetting(Me.RegINaamIDString, _
                               Me.RegINaamValueDefault, Value2)
        ' Reached whenever either stored text failed to match, so the license fields are read
        ' again after the new registration data is in place.
        SetLicenseUnknown()

    End Sub

    ''' <summary>
    ''' Returns the user profile folder as GetFolderPath gives it, with no separator or file name
    ''' appended.
    ''' </summary>
    Private Function getUserIniFileLocation() As String
        Return System.Environment.GetFolderPath _
        (System.Environment.SpecialFolder.UserProfile)
    End Function

    Public Sub Register(ByRef INaam As String, ByRef ICode As String)
        Try
            Dim strRCode As String = ICode
            ' A 27-character code carries a 3-character subscription ID after the 24-character
            ' registration code. The two are split before validation and joined again for storage.
            ' Example: 24 code characters followed by "123" validate the first 24 characters and
            ' store ValidatorA & "123". A code of 24 characters or fewer clears the subscription
            ' ID. Lengths 25, 26 and above 27 keep the previous pSubscribtionID and validate the
            ' whole string. A Nothing ICode fails here and ends in the message of the catch block.
            If ICode.Length = 27 Then
                pSubscribtionID = ICode.Substring(24)
                strRCode = ICode.Substring(0, 24)
            ElseIf ICode.Length <= 24 Then
                pSubscribtionID = ""
            End If

            Dim ValidatorA As String = M2FLib.ExtLicense.SetMailToFileLicense _
                                        (INaam, strRCode)

            ' The validation message is shown, but registration goes on, so the license level
            ' below is still read and stored.
            If M2FLib.ExtLicense.ErrorMsg <> "" Then
                LogError(M2FLib.ExtLicense.ErrorMsg,
                                CStr(-557))
            End If

            ' The license level is computed from the name and ValidatorA, the text
            ' SetMailToFileLicense returned, not from the code as typed.
            ClassVarMailToFileLicense = _
                M2FLib.ExtLicense.IGetMailToFileLicense(INaam, ValidatorA)

            ' Expiry year and date are taken from ExtLicense after the validation call above and
            ' before the name and code are stored.
            M2FLib.LicenseExpiryYear(M2FLib.ExtLicense.ExpiryYear)
            M2FLib.LicenseExpiryDate(M2FLib.ExtLicense.ExpiryDate)

            M2FLib.RegINaam(INaam)

            M2FLib.RegRCode(ValidatorA & pSubscribtionID)

            ' Clears the known-flags for the license and registration fields after the new values
            ' are in place.
            SetLicenseUnknown()


        Catch ex As Exception

            LogError(ex.Message, "Register")
        End Try

    End Sub

    ''' <summary>
    ''' Only these three flags are cleared. Cached settings whose defaults depend on the license,
    ''' such as ConfigKey, Behouden and ActionOnSend, keep their values in this instance.
    ''' </summary>
    Private Sub SetLicenseUnknown()

        ValueIsKnownMailToFileLicense = False
        ValueIsKnownRegINaam = False
        ValueIsKnownRegRCode = False

    End Sub

    Public Function GetCompanySetting _
        (ByRef AppName As String, ByRef Section As String, _
         ByVal Key As String, Optional ByRef ValueDefault As String = "") As String

        ' Always reads MailToFile_SETTINGS whatever AppName and Section are passed. ValueDefault
        ' comes back when nothing is found.
        Return INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, Key, ValueDefault)

    End Function

    Public Sub DeleteCompanySetting _
    (ByRef AppName As String, _
    Optional ByRef Section As String = "", _
    Optional ByRef Key As String = "")
        If Section Like "" Then
            Exit Sub
        End If
        If Key Like "" Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A non-empty policy value blocks the write and is copied back through the ByRef KeyValue, so
    ''' the caller's variable ends up holding the enforced value.
    ''' </summary>
    Public Sub SaveUserSetting _
        (ByRef AppName As String, ByRef Section As String, _
         ByRef Key As String, ByRef KeyValue As String)
        ' GetRegType(AppName, Section) chooses both the policy key and the write target, so an
        ' unknown section is checked and written under SETTINGS.
        Dim PolicyValue = INIRegistryLib.GetPolicyRegValue _
        (GetRegType(AppName, Section), Key)

        If PolicyValue <> "" Then
            KeyValue = PolicyValue
            Exit Sub
        End If

        ' Every value is written as a registry string, numbers and Booleans included; the getters
        ' convert on the way back.
        INIRegistryLib.SetM2FRegValue _
                (GetRegType(AppName, Section), Key, KeyValue, Microsoft.Win32.RegistryValueKind.String)
    End Sub
    ''' <summary>
    ''' Reads without the policy step of GetOverridingUserSetting. The key type comes from Section
    ''' alone, with unknown sections read from SETTINGS.
    ''' </summary>
    Public Function GetUserSetting _
    (ByRef AppName As String, ByRef Section As String, _
     ByVal Key As String, Optional ByVal ValueDefault As String = "") As String
        ' GetM2FRegKey looks at Section alone, so AppName plays no part and only the three
        ' MailToFile types can come back.
        Return INIRegistryLib.GetM2FRegINIValue _
                (GetM2FRegKey(Section), Key, ValueDefault)
    End Function

    Public Sub DeleteUserSetting _
    (ByRef AppName As String, _
    Optional ByRef Section As String = "", _
    Optional ByRef Key As String = "")

        If GetCompanySetting(AppName, StrRegUserSection, StrRegUsrStgsLocIDString, StrRegUsrStgsLocValueDefault) _
            Like StrRegUsrStgsLocValueDefault Then
            If Key Like "" Then
                Exit Sub
            End If
            Exit Sub

        End If

        If Section Like "" Then
            Exit Sub
        End If
        If Key Like "" Then
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Lookup order is policy, then registry, then INI file, then ValueDefault. An empty string at
    ''' any level counts as not set, so a stored empty value can never override a non-empty default.
    ''' Any exception is shown to the user and yields ValueDefault, so callers never receive the
    ''' error.
    ''' </summary>
    Public Function GetOverridingUserSetting _
     (ByRef AppName As String, ByRef Section As String, _
      ByRef Key As String, ByRef ValueDefault As String) As String
        Try
            ' The section type is worked out once and used for all three lookups.
            Dim tmpSectionID = GetRegType(AppName, Section)
            Dim strValue As String = _
                INIRegistryLib.GetPolicyRegValue(tmpSectionID, Key)

            If strValue <> "" Then
                Return strValue
            End If

            ' Example: policy empty, registry "False", INI "True": the registry answer "False" is
            ' returned and the INI file is never read.
            strValue = _
                INIRegistryLib.GetM2FRegValue(tmpSectionID, Key, "")

            If strValue <> "" Then
                Return strValue
            End If

            strValue = _
                INIRegistryLib.GetM2FINIValue _
                    (tmpSectionID, Key, "")

            If strValue <> "" Then
                Return strValue
            End If
            Return ValueDefault

        Catch ex As Exception
            LogError(ex.Message, "GetOverridingUserSetting")
            Return ValueDefault

        End Try
    End Function

    ''' <summary>
    ''' This is the same mapping as GetRegType for MailToFile only. An unknown or differently cased
    ''' section falls back to SETTINGS without any log entry or message.
    ''' </summary>
    Private Function GetM2FRegKey(ByVal Section As String) As INIRegistryLib.M2FRegType
        Try
            Select Case Section
                Case "SETTINGS"
                    Return INIRegistryLib.M2FRegType.MailToFile_SETTINGS
                Case "USER_SETTINGS"
                    Return INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS
                Case "EMAIL_INFO"
                    Return INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO
                Case Else
                    Return INIRegistryLib.M2FRegType.MailToFile_SETTINGS

            End Select

        Catch ex As Exception

            LogError(ex.Message, "GetRegKeyValue")
            Return INIRegistryLib.M2FRegType.MailToFile_SETTINGS

        End Try

    End Function




    ''' <summary>
    ''' AppName is matched ignoring case, but Section only in the exact upper-case spelling.
    ''' "fileopen" has no EMAIL_INFO type. Any unmatched pair is logged, shown to the user and
    ''' answered with MailToFile_SETTINGS, so a misspelt section reads and writes SETTINGS.
    ''' </summary>
    Friend Function GetRegType _
    (ByVal AppName As String, ByVal Section As String) As INIRegistryLib.M2FRegType
        Try
            ' A Nothing AppName makes ToLower throw; the catch then logs and returns
            ' MailToFile_SETTINGS.
            Select Case AppName.ToLower

                Case "mailtofile"
                    Select Case Section
                        Case "SETTINGS"
                            Return INIRegistryLib.M2FRegType.MailToFile_SETTINGS
                        Case "USER_SETTINGS"
                            Return INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS
                        Case "EMAIL_INFO"
                            Return INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO
                    End Select

                ' For "fileopen", EMAIL_INFO or any other section falls through to the log lines
                ' below.
                Case "fileopen"
                    Select Case Section
                        Case "SETTINGS"
                            Return INIRegistryLib.M2FRegType.FileOpen_SETTINGS
                        Case "USER_SETTINGS"
                            Return INIRegistryLib.M2FRegType.FileOpen_USER_SETTINGS
                    End Select
            End Select

            ' If we got here, it is an exception code error
            LogError("GetRegType > AppName", AppName)
            LogError("GetRegType > Section", Section)
            LogError("GetRegType > Section not found!", "")

            ' Callers cannot tell this fallback from a real SETTINGS match, since both return the
            ' same type.
            Return INIRegistryLib.M2FRegType.MailToFile_SETTINGS

        Catch ex As Exception
            LogError(ex.Message, "GetRegType")
            Return INIRegistryLib.M2FRegType.MailToFile_SETTINGS

        End Try

    End Function

    ''' <summary>
    ''' Starts the shared demo clock the first time a restricted value is held in memory. It
    ''' restarts the clock only after EvaluateTimer has seen it run out. A second restricted change
    ''' before then does not extend the period. The per-setting timer passed in just receives the
    ''' shared start time, and TSet is raised whenever the clock starts or restarts.
    ''' </summary>
    Private Sub SetTimer(ByRef TimerBase As DateTime)
        If GeneralTimer = New DateTime(100, 1, 1, 0, 0, 1) Then
            GeneralTimer = Now     ' Timer starten
            m_TSet = True
        ElseIf m_RestartTimer Then
            GeneralTimer = Now     ' Timer starten
            m_TSet = True
            m_RestartTimer = False
        End If
        ' TimerBase is ByRef, so the caller's own timer field receives the shared start time, even
        ' when the clock was already running.
        TimerBase = GeneralTimer
    End Sub

    ''' <summary>
    ''' Decides whether an in-memory value that could not be stored must now fall back to its
    ''' default. It returns False when the current license may store this value, and also while the
    ''' clock has never started. Once the period is over it returns True and sets m_RestartTimer, so
    ''' the next restricted change gets a fresh period instead of expiring at once. The period is
    ''' measured from GeneralTimer.
    ''' </summary>
    Private Function EvaluateTimer(ByVal TimerBase As DateTime,
                                     ByVal KeyID As String,
                                     ByVal Value As String) As Boolean
        ' The license test comes first, so a value the current license may store never expires,
        ' even after the clock has run out for other settings.
        If MaybeUpdated(M2FLib.MailToFileLicense(False), KeyID, Value) Then
            Return False
        End If

        If GeneralTimer = New DateTime(100, 1, 1, 0, 0, 1) Then
            Return False
        Else
            Dim TimeIsUp = GetTimeIsUp()
            ' Once GetTimeIsUp is True it stays True while GeneralTimer and the configured period
            ' are unchanged, so m_RestartTimer stays set on every later check until SetTimer
            ' restarts the clock.
            m_RestartTimer = TimeIsUp
            Return TimeIsUp
        End If
    End Function

    ''' <summary>
    ''' A value equal to its default may always be stored. The comparison is case-sensitive, because
    ''' StrComp compares binary by default. Any other value depends on MaybeUpdated. A False result
    ''' makes the caller keep the value in memory only and start the demo clock.
    ''' </summary>
    Private Function SettingMayBeUpdatedInReg(ByVal Value As String, _
                                              ByVal ValueDefault As String, _
                                              ByVal KeyID As String) As Boolean
        ' Example: under _Demo, ReFw "1" equals its default and passes here without asking
        ' MaybeUpdated.
        If StrComp(Value, ValueDefault) = 0 Then
            Return True
        Else
            Return MaybeUpdated(M2FLib.MailToFileLicense(False), KeyID, Value)
        End If
    End Function

    ''' <summary>
    ''' The license table for storing a non-default value. _Demo never may. _SaveAs may only for
    ''' ActionOnSend. CEasy may for every key except a ConfigKey of "MailToFile". _Vriend, _Relatie,
    ''' _Full, _DocMan and _EasyWare always may. A license not listed here, or an exception, gives
    ''' False. Keys are matched by their stored ID strings, so renaming ConfigKeyIDString or
    ''' ActionOnSendIDString changes this table.
    ''' </summary>
    Private Function MaybeUpdated(ByVal Lic As Integer,
                                    ByVal KeyID As String,
                                    ByVal Value As String) As Boolean
        Try

            ' Starting from False means a license without its own case below leaves the answer
            ' False.
            MaybeUpdated = False

            Select Case Lic
                Case M2FRoutines.M2FLicense.TMailToFileLicense._Demo
                    MaybeUpdated = False
                Case M2FRoutines.M2FLicense.TMailToFileLicense._SaveAs
                    ' For _SaveAs every ConfigKey is refused; only a ConfigKey equal to the
                    ' "SaveAs" default gets stored, through SettingMayBeUpdatedInReg.
                    If StrComp(KeyID, Me.ConfigKeyIDString) = 0 Then
                        MaybeUpdated = False
                    ElseIf StrComp(KeyID, Me.ActionOnSendIDString) = 0 Then
                        MaybeUpdated = True
                    Else
                        MaybeUpdated = False
                    End If

                ' Example: a CEasy user who picks "Smart" has it stored. A CEasy user who picks
                ' "MailToFile" keeps it only until the demo period ends, after which ConfigKey
                ' reads its default "Easy" again.
                Case M2FRoutines.M2FLicense.TMailToFileLicense.CEasy
                    If StrComp(KeyID, Me.ConfigKeyIDString) = 0 Then
                        MaybeUpdated = StrComp(Value, Me.ConfigKeyValue1) <> 0
                    Else
                        MaybeUpdated = True
                    End If

                Case M2FRoutines.M2FLicense.TMailToFileLicense._Vriend, M2FRoutines.M2FLicense.TMailToFileLicense._Relatie, M2FRoutines.M2FLicense.TMailToFileLicense._Full
                    MaybeUpdated = True

                Case M2FRoutines.M2FLicense.TMailToFileLicense._DocMan, M2FRoutines.M2FLicense.TMailToFileLicense._EasyWare
                    MaybeUpdated = True
                Case Else

            End Select

        Catch ex As Exception
            LogError(ex.Message, "MaybeUpdated")
            Return False
        End Try

    End Function

    Public Sub New()
        'initialize variables
        ConfigKeyTimer = New DateTime(100, 1, 1, 0, 0, 1)
        ' The year-100 time is the marker that SetTimer, EvaluateTimer and TimeIsUp compare
        ' against to mean not started; a start time taken from Now never equals it.
        ActionOnSendTimer = New DateTime(100, 1, 1, 0, 0, 1)
        ReFwTimer = New DateTime(100, 1, 1, 0, 0, 1)
        GeneralTimer = New DateTime(100, 1, 1, 0, 0, 1)

    End Sub

    Private Function GetTimeIsUp() As Boolean
        Try
            ' The license limit in seconds is GetDemoTime times 3600. It is passed through min
            ' together with the optional "Timer" value in SETTINGS, whose default is that same
            ' product. Example: GetDemoTime 2 gives 7200, so with no "Timer" value the period ends
            ' once more than 7200 seconds have passed since GeneralTimer.
            Dim MaxTimeSeconds = 3600 * M2FLib.GetDemoTime

            ' A "Timer" text that is not numeric makes CInt throw; the catch then answers False,
            ' so the demo period never counts as over.
            Dim MaxTime As Integer = CInt(min( _
               CInt(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "Timer", MaxTimeSeconds.ToString)), _
               MaxTimeSeconds))

            ' The test is strictly greater, so at exactly MaxTime seconds the period is still
            ' running.
            GetTimeIsUp = DateDiff(DateInterval.Second, GeneralTimer, Now) > MaxTime

        Catch ex As Exception
            LogError(ex.Message, "GetTimeIsUp")
            Return False

        End Try
    End Function

    Private Function LegacyValueDefault(ByRef IDString As String) As String

        ' Fixed defaults for a few older keys; any other ID gives an empty string.
        Select Case IDString
            Case "LogReader"
                Return "1"

            Case "HernoemAttachments"
                Return "True"

            Case "KlantRootToegestaan"
                Return "True"

            ' ISO9660Format and FileNameLong have no ID-string properties in this class; their
            ' defaults appear only in this table.
            Case "ISO9660Format"
                Return "0"

            Case "FileNameLong"
                Return "False"

            Case "AttachmentPostFix"
                Return "False"

            Case Else
                Return ""

        End Select

    End Function

    Private Function MyCBool(ByRef Statement As String, ByRef ValueDefault As String) As Boolean
        ' CBool accepts "True" and "False" in any case, and numeric text where 0 is False and any
        ' other number is True. Anything else, an empty string included, falls back to
        ' ValueDefault. ValueDefault itself must convert, or its exception leaves this function.
        Try
            Return CBool(Statement)

        Catch ex As Exception
            Return CBool(ValueDefault)

        End Try
    End Function


End Class
