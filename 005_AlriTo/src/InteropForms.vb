' Drives the add-in's dialog forms and the folder checks they depend on. InteropFormAvailable
' creates one shared instance per form kind the first time it is needed. Each Run* function fills
' its form with localized captions from LanReg.LAN.ResString and with current values from shared
' settings, the registry/INI store or the FCMeta record, shows it, and copies the results back.
' ConstructPath, HigherFolder, CheckPermissie, hasPermission and WillBePathNET build and test
' target folders, and treat paths starting with "https" as remote, so those skip disk checks. The
' Redemption SafeExplorer/SafeInspector wrappers are cached in module fields and give Outlook
' window handles.
Imports Microsoft.Office.Interop
Imports Redemption
Imports Microsoft.WindowsAPICodePack.Dialogs

Friend Module InteropForms

   ''' <summary>
   ''' File name of the probe file that hasPermission writes into a folder and then deletes, or
   ''' toggles hidden, to test write access.
   ''' </summary>
   Private Const M2F_TempFile As String = "m2f.tmp"

   ''' <summary>
   ''' Selects which shared form instance InteropFormAvailable creates. The numeric values are
   ''' repeated in its log messages.
   ''' </summary>
   Public Enum M2FForm
      Many2File = 1
      Legacy = 2
      License = 3
      Registration = 4
      Options = 5
      Dialogs = 6
      M2FInfo = 7
      Interact = 8
      Backup = 9
      DragDrop = 10
      AutoArchive = 11
      ArchiveRule = 12
      Sharepoint = 13
      Many2FileSP = 14
   End Enum
   ''' <summary>
   ''' Tells ConstructPath which FCCommon fields to combine. NoSourceProvided (0) makes
   ''' ConstructPath derive the source from the Use* flags instead.
   ''' </summary>
   Private Enum PathSource
      NoSourceProvided = 0
      Correspondentie = 1
      KlantProject = 2
      AndereFolder = 3
      ShortcutFldr = 4
   End Enum

   ' Forms
   Public frmMany2File As clsManyToFile
   ''' <summary>
   ''' Each field holds one form instance. InteropFormAvailable creates it on first need and keeps
   ''' it for later calls, so the same object is refilled on every show; frmDragNDrop is the one it
   ''' may replace. RunManyToFileNET shows a new local instance each time instead of frmMany2File or
   ''' frmMany2FileSP.
   ''' </summary>
   Public frmMany2FileSP As clsManyToFileSP
   Public frmLegacy As clsLecagy
   Public frmLicense As clsLicenseInfo
   Public frmRegistration As clsRegistration
   Public frmOptionsNET As clsOptions
   Public frmDialogs As clsDialogs
   Public frmInfoScreen As clsInfoScreen
   Public frmInteractor As clsInteractor
   Public frmBackup As clsBackup
   Public frmDragNDrop As frmDragDrop
   Public frmAutoArchive As clsAutoArchive
   Public frmArchiveRule As clsArchiveRule
   Public frmSharepoint As clsSharepoint

   ' Form admin
   Private m_Initialized As Boolean = False
   ''' <summary>
   ''' Fallback text that MakeWillBePathMsg returns when the localized template lacks any $1..$5
   ''' placeholder or building the message throws.
   ''' </summary>
   Friend m_WillBePathMsgDefault As String = "Directory does not exist. Make directory?"
   ''' <summary>
   ''' Values RunDragDropNET copies into the drag-drop form when Restore is True. When Restore is
   ''' False, the form gets the current save-in-Outlook and save-attachment defaults instead.
   ''' </summary>
   Friend Structure DragDropFormData
      Dim DropPath As String
      Dim KeepInOL As Boolean
      Dim SaveAtts As Boolean
      Dim Restore As Boolean
   End Structure

   ''' <summary>
   ''' Module-wide instance read by RunDragDropNET; it keeps its values between calls.
   ''' </summary>
   Friend DDData As InteropForms.DragDropFormData

   ''' <summary>
   ''' Created once by RdmSafeInspector and reused by every GetSafeInspectorHandle call. Each call
   ''' re-points its Item at a new inspector.
   ''' </summary>
   Private m_RdmSafeInspector As SafeInspector
   Private m_RdmSafeExplorer As SafeExplorer
   ''' <summary>
   ''' Picks the plain or the "SP" many-to-file form and fills it from ManyToFile's shared fields.
   ''' After OK it writes the choices back to those fields and starts ManyToFile.SaveMAPIFolder,
   ''' either with a message range or without one. Cancel writes nothing back. Exceptions are logged
   ''' and not rethrown.
   ''' </summary>
   Public Sub RunManyToFileNET()
      Const ThisFunc As String = "RunManyToFileNET"

      Try
         LogMethod(ThisFunc)

         ' Declared without a type, so it is Object and every member access on Frm is late bound.
         ' Both form classes therefore need every property and method used below, or the call
         ' fails at run time and lands in the Catch.
         Dim ManyToFileScreen
         Dim UseSharepoint As Boolean = pSharepoint
         ' This setting can only switch the SP variant on. It never overrides pSharepoint = True,
         ' and any value other than "true" (ignoring case) leaves UseSharepoint as pSharepoint set
         ' it.
         If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "M2FSP", "False").ToLower() = "true" Then UseSharepoint = True

         If UseSharepoint Then
            ' InteropFormAvailable only makes sure the shared field exists; the form actually
            ' shown is the new local instance. The early exit happens only when that creation
            ' throws.
            If Not InteropFormAvailable(M2FForm.Many2FileSP) Then Exit Sub
            ManyToFileScreen = New clsManyToFileSP
            ' Set for the SP path only; nothing in this method resets it.
            pSPUploadUserMsg = True
         Else
            If Not InteropFormAvailable(M2FForm.Many2File) Then Exit Sub
            ManyToFileScreen = New clsManyToFile
         End If

         Dim Frm = ManyToFileScreen

         ' Strings
         LogMessage("Language")
         Frm.SimpleFolderBrowser = pSimpleFolderBrowser
         Frm.FormTitle = LanReg.LAN.ResString(57, ILang.ResStringType.RSCaptions)
         Frm.OutlookFolderButton = LanReg.LAN.ResString(8, ILang.ResStringType.RSCaptions)
         Frm.OKBtn = LanReg.LAN.ResString(58, ILang.ResStringType.RSCaptions)
         Frm.CancelBtn = LanReg.LAN.ResString(47, ILang.ResStringType.RSCaptions)
         Frm.OutlookFolderLabel = LanReg.LAN.ResString(60, ILang.ResStringType.RSCaptions)
         Frm.OutlookSubfoldersCheckbox = LanReg.LAN.ResString(68, ILang.ResStringType.RSCaptions)
         Frm.WindowsFolderLabel = LanReg.LAN.ResString(61, ILang.ResStringType.RSCaptions)
         Frm.BrowseFolderCaption = LanReg.LAN.ResString(112, ILang.ResStringType.RSCaptions)
         Frm.AttachmentsSaveCheckbox = LanReg.LAN.ResString(53, ILang.ResStringType.RSCaptions)
         Frm.AttachmentsSaveTooltip = LanReg.LAN.ResString(150)
         Frm.PeriodCheckbox = LanReg.LAN.ResString(180, ILang.ResStringType.RSCaptions)
         Frm.PeriodFromLabel = LanReg.LAN.ResString(181, ILang.ResStringType.RSCaptions)
         Frm.PeriodTillLabel = LanReg.LAN.ResString(182, ILang.ResStringType.RSCaptions)
         Frm.ExternalErrorMsg = LanReg.LAN.ResString(7, ILang.ResStringType.RSMsgBoxes)
         Frm.InvalidPathErrorMsg = LanReg.LAN.ResString(11, ILang.ResStringType.RSMsgBoxes)
         Frm.PathTooLongErrorMsg = LanReg.LAN.ResString(87, ILang.ResStringType.RSMsgBoxes)
         ' The caption of the Outlook folder button, with "&" (the mnemonic marker) removed, is
         ' inserted into message 9, so the message names the button as the user sees it.
         Frm.InvalidOutlookFolderMsg = LanReg.LAN.ResString(9, ILang.ResStringType.RSConstants, StringManipulations.MyReplace(LanReg.LAN.ResString(8, ILang.ResStringType.RSCaptions), "&", "", CompareMethod.Binary))
         ' The range labels reuse the period labels' resource strings 181 and 182.
         Frm.RangeFromLabel = LanReg.LAN.ResString(181, ILang.ResStringType.RSCaptions)
         Frm.RangeTillLabel = LanReg.LAN.ResString(182, ILang.ResStringType.RSCaptions)
         Frm.RangeLabel = "Range"
         ' The range controls appear only when ManyToFileRange reads "true", ignoring case. A
         ' missing value falls back to "False" and hides them.
         Frm.RangeVisible = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ManyToFileRange", "False").ToLower() = "true"
         ' Values
         LogMessage("Values")
         ' Starting values come from ManyToFile's shared fields, which the OK branch overwrites.
         ' The next call therefore opens with the last confirmed choices.
         Frm.PeriodChecked = ManyToFile.pPeriod
         Frm.PeriodDateFrom = ManyToFile.pPeriodFrom
         Frm.PeriodDateTill = ManyToFile.pPeriodTill
         Frm.IncludeSubfolders = ManyToFile.pIncludeSubdirs
         Frm.AttachmentsSave = ManyToFile.pSaveAtts
         ' Target folder as last stored in user settings. It is empty until a first OK stores one.
         Frm.WindowsFolderPath = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Many2FileSaveFolder", "")
         ' Form operation
         Frm.Initialize()
         Frm.ShowDialog()

         ' On Cancel nothing is copied back and the stored save folder is not touched.
         If Frm.OK Then
            LogMessage("OK pressed")
            LogValue(".PickedFolderInfo", Frm.PickedFolderInfo)
            LogValue("WindowsFolderPath", Frm.WindowsFolderPath)
            ' The chosen folder is stored before the save runs, so it is kept even if
            ' SaveMAPIFolder later fails.
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Many2FileSaveFolder", Frm.WindowsFolderPath, Microsoft.Win32.RegistryValueKind.String)
            ManyToFile.pPeriod = Frm.PeriodChecked
            ManyToFile.pPeriodFrom = Frm.PeriodDateFrom
            ManyToFile.pPeriodTill = Frm.PeriodDateTill
            ManyToFile.pSaveAtts = Frm.AttachmentsSave
            ManyToFile.pIncludeSubdirs = Frm.IncludeSubfolders
            LogValue("IncludeSubfolders", Frm.IncludeSubfolders)
            LogValue("PeriodChecked", Frm.PeriodChecked.ToString)
            If Frm.PeriodChecked Then
               LogValue("PeriodDateFrom", Frm.PeriodDateFrom)
               LogValue("PeriodDateTill", Frm.PeriodDateTill)
            End If
            LogValue("Save Attachments", Frm.AttachmentsSave.ToString)
            ' Clears the interrupt flag so a previous aborted run does not stop this one.
            ManyToFile.VeelToFileInterrupted = False
            ' GetPickedFolder returns Nothing for empty or malformed info or an unknown entry ID.
            ' That case is only logged; the save below still runs through the call without a
            ' range.
            ManyToFile.PickedFolder = GetPickedFolder(Frm.PickedFolderInfo)
            If ManyToFile.PickedFolder Is Nothing Then LogError("PickedFolder Is Nothing")
            LogValue("Include Subdirectories", ManyToFile.pIncludeSubdirs.ToString)
            LogValue(".RangeVisible", Frm.RangeVisible.ToString)
            LogValue(".RangeChecked", Frm.RangeChecked.ToString)

            ' The range call reads PickedFolder.FolderPath, so it needs a resolved folder. With
            ' the range visible and checked but no folder resolved, the plain call without a range
            ' runs instead.
            If Frm.RangeVisible And Frm.RangeChecked And ManyToFile.PickedFolder IsNot Nothing Then
               LogValue("RangeFrom", Frm.RangeStart)
               LogValue("RangeTill", Frm.RangeEnd)
               ManyToFile.SaveMAPIFolder(Frm.WindowsFolderPath, Conversions.BoolToLong(True), ManyToFile.PickedFolder.FolderPath, Frm.RangeStart, Frm.RangeEnd)
            Else
               ManyToFile.SaveMAPIFolder(Frm.WindowsFolderPath, Conversions.BoolToLong(True))
            End If

            ' Like "" matches only the empty string, so any non-empty ErrorMsg from the form is
            ' logged.
            If Not Frm.ErrorMsg Like "" Then
               PublicValues.Logger.ErrorR(Frm.ErrorMsg, -617)    ' RunManyToFileNET
            End If
         End If

         Frm = Nothing
      Catch ex As Exception
         LogError(ex.Message)
      Finally
         LogMethod(ThisFunc, False)
      End Try

   End Sub

   ''' <summary>
   ''' Returns False only when the form cannot be created or an exception occurs. Cancel still
   ''' returns True. On OK the folder is first checked with Legacy.DoLegacy, and RunLegacy runs only
   ''' if that returns True.
   ''' </summary>
   Public Function RunLegacyNET() As Boolean
      Const ThisFunc As String = "RunLegacyNET"

      Try
         If Not InteropFormAvailable(M2FForm.Legacy) Then Return False

         LogMethod(ThisFunc)

         With frmLegacy
            .SimpleFolderBrowser = pSimpleFolderBrowser
            .FormTitle = LanReg.LAN.ResString(67, ILang.ResStringType.RSCaptions)
            .WindowsFolderLabel = LanReg.LAN.ResString(138, ILang.ResStringType.RSCaptions)
            .BrowseFolderCaption = LanReg.LAN.ResString(112, ILang.ResStringType.RSCaptions)
            .FastLabel = LanReg.LAN.ResString(231, ILang.ResStringType.RSCaptions)
            .FilesLabel = LanReg.LAN.ResString(51, ILang.ResStringType.RSConstants)
            .AttachmentsSaveLabel = LanReg.LAN.ResString(53, ILang.ResStringType.RSCaptions)
            .AttachmentsSaveTooltip = LanReg.LAN.ResString(150)
            .SubdirsLabel = LanReg.LAN.ResString(68, ILang.ResStringType.RSCaptions)
            .OKBtn = LanReg.LAN.ResString(58, ILang.ResStringType.RSCaptions)
            .CancelBtn = LanReg.LAN.ResString(47, ILang.ResStringType.RSCaptions)
            .InvalidPathErrorMsg = LanReg.LAN.ResString(11, ILang.ResStringType.RSMsgBoxes)
            .NotFoundErrorMsg = LanReg.LAN.ResString(10, ILang.ResStringType.RSMsgBoxes)
            .ExternalErrorMsg = LanReg.LAN.ResString(7, ILang.ResStringType.RSMsgBoxes)

            ' Values
            PublicValues.pLegacyAttachmentsSave = False
            ' Attachment saving always starts unchecked because pLegacyAttachmentsSave is reset just before. It is
            ' reset again after OK, whatever the user chose.
            .AttachmentsSave = PublicValues.pLegacyAttachmentsSave
            ' Fast and Files go into the form from PublicValues and come back only on OK, so they
            ' persist between calls.
            .Fast = PublicValues.pLegacyFast
            .Files = PublicValues.pLegacyFiles

            .Initialize()
            .ShowDialog()

            If .OK Then
               PublicValues.pLegacyFast = .Fast
               PublicValues.pLegacyFiles = .Files
               PublicValues.pLegacyAttachmentsSave = False

               ' Registry settings are reread on every OK, before DoLegacy sees the chosen folder.
               Legacy.InitReadRegistry()

               ' DoLegacy receives only the folder; RunLegacy also receives the subfolder choice.
               If Legacy.DoLegacy(.WindowsFolderPath) Then
                  Legacy.RunLegacy(.WindowsFolderPath, .Subdirs)
               End If
            End If
         End With
         Return True
      Catch ex As Exception
         LogError(ex.Message)
         Return False
      Finally
         LogMethod(ThisFunc, False)
      End Try

   End Function

   ''' <summary>
   ''' Uses On Error, not Try. It returns True when the form's ErrMsg is empty after the dialog
   ''' closes. It returns False when ErrMsg holds text, when the form cannot be created, or when the
   ''' error handler runs; the handler falls through with the default result False. LicenseFile is
   ''' passed ByRef but only read.
   ''' </summary>
   Public Function RunLicenseScreenNET(ByRef LicenseFile As String) As Boolean
      On Error GoTo Err_Handler

      Const ThisFunc As String = "RunLicenseScreenNET"

      ' Nothing converts to False for a Boolean result. This exit comes before LogMethod, so no
      ' entry or exit is logged.
      If Not InteropFormAvailable(M2FForm.License) Then Return Nothing

      LogMethod(ThisFunc)

      With frmLicense
         ' Teksten
         .FormTitle = LanReg.LAN.ResString(162, ILang.ResStringType.RSCaptions)
         .ExitBtn = LanReg.LAN.ResString(163, ILang.ResStringType.RSCaptions)

         ' Waarden
         .LicenseTextFile = LicenseFile

         ' Form operation
         .ShowDialog()

         ' Like "" is True only for the empty string.
         If .ErrMsg Like "" Then
            RunLicenseScreenNET = True
         Else
            PublicValues.Logger.ErrorR("RunLicenseScreenNET: " & .ErrMsg, -123)
            RunLicenseScreenNET = False
         End If
      End With

      LogMethod(ThisFunc, False)
      Exit Function

' Reached only through On Error. After logging, execution falls into End Function and returns
' False.
Err_Handler:
      PublicValues.Logger.ErrorR(Err.Description, Err.Number)
      LogMethod(ThisFunc, False)

   End Function

   ''' <summary>
   ''' Snapshots the registration values with Registratie.RegSaveValues before the dialog. They are
   ''' restored when the user cancels or the form reports an error. Returns False only for an
   ''' unavailable form, a form error or an exception.
   ''' </summary>
   Public Function RunRegistrationScreenNET() As Boolean
      Const ThisFunc As String = "RunRegistrationScreenNET"

      Try
         If Not InteropFormAvailable(M2FForm.Registration) Then Return Nothing

         LogMethod(ThisFunc)

         ' Bewaar de waarden tijdelijk
         Registratie.RegSaveValues()

         ' The snapshot above must come before ShowDialog: the form may change registration
         ' values, and RegRestoreValues needs the state from before the dialog.
         With frmRegistration
            ' Teksten
            .FormTitle = LanReg.LAN.ResString(104, ILang.ResStringType.RSCaptions)
            .NameLabelCaption = LanReg.LAN.ResString(105, ILang.ResStringType.RSCaptions)
            .RegKeyLabelCaption = LanReg.LAN.ResString(106, ILang.ResStringType.RSCaptions)
            .OKButtonLabel = LanReg.LAN.ResString(107, ILang.ResStringType.RSCaptions)
            .CancelButtonLabel = LanReg.LAN.ResString(108, ILang.ResStringType.RSCaptions)

            ' Waarden
            .AccountInfo = DefaultAccountInfo()
            .MailToFileVersion = CurrentAppVersion()
            ' The name box is prefilled from the RegINaamW setting. The default is empty.
            .txtName.Text = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RegINaamW", "")
            .chkLicense.Text = LanReg.LAN.ResString(233, ILang.ResStringType.RSCaptions)
            .lnkLicense.Text = LanReg.LAN.ResString(234, ILang.ResStringType.RSCaptions)

            ' Form operation
            .Initialize()
            .ShowDialog()

            ' Welke waarden zet je nu terug?
            If Not .OK Then
               ' Cancel restores the values saved before the dialog.
               Registratie.RegRestoreValues()
            End If
            ' Bij LIC0010 ben je te ver gegaan, zet waarden terug
            If .ErrMsg <> "" Then
               ' A form error also restores, even after OK. If the user cancelled and an error was
               ' also reported, RegRestoreValues runs twice.
               LogError(.ErrMsg, "-125")
               Registratie.RegRestoreValues()
               Return False
            End If
         End With

         ' Slot
         Return True

      Catch ex As Exception
         LogError(Err.Description)
         Return False
      Finally
         LogMethod(ThisFunc, False)
      End Try
   End Function

   ''' <summary>
   ''' Shows the archive form with a fixed English title and reads nothing back. It returns True
   ''' unless creation fails or an exception occurs.
   ''' </summary>
   Public Function RunAutoArchive() As Boolean
      Const ThisFunc As String = "RunAutoArchive"

      Try
         If Not InteropFormAvailable(M2FForm.AutoArchive) Then Return Nothing

         LogMethod(ThisFunc)

         With frmAutoArchive
            .SimpleFolderBrowser = pSimpleFolderBrowser
            .FormTitle = "Auto Archive"
            .Initialize()
            .ShowDialog()
         End With
         Return True
      Catch ex As Exception
         LogError(ex.Message)
         Return False
      Finally
         LogMethod(ThisFunc, False)
      End Try

   End Function

   ''' <summary>
   ''' Captions, tooltips and messages are set only on the first call. Combo values, indexes and
   ''' folder paths are refilled on every call from REG and LanReg, then the dialog is shown. The
   ''' dialog's own results are not read here; only its ErrorMsg is logged, and REG.TOSeen is set
   ''' depending on the license value.
   ''' </summary>
   Public Function RunOptionsScreenNET() As Boolean
      Const ThisFunc As String = "RunOptionsScreenNET"
      ' Static keeps the flag for the life of the process. This works because frmOptionsNET is
      ' created once and never replaced in this module, so the captions set on the first call stay
      ' on the form.
      Static SettingsLoadedOnce As Boolean

      Try
         If Not InteropFormAvailable(M2FForm.Options) Then Return Nothing

         LogMethod(ThisFunc)

         With frmOptionsNET

            If Not SettingsLoadedOnce Then
               ' Teksten
               .FormTitle = LanReg.LAN.ResString(213, ILang.ResStringType.RSCaptions).Replace("&", "")
               .SimpleFolderBrowser = pSimpleFolderBrowser
               LogValue("SetValues", "False")
               .gbxOLSettingsCaption = LanReg.LAN.ResString(37, ILang.ResStringType.RSConstants)
               .lblSaveScreenCaption = LanReg.LAN.ResString(95, ILang.ResStringType.RSCaptions)
               .cboSaveScreenTooltip = LanReg.LAN.ResString(145, ILang.ResStringType.RSCaptions)
               .lblActionOnSendCaption = LanReg.LAN.ResString(91, ILang.ResStringType.RSCaptions)
               .cboActionOnSendTooltip = LanReg.LAN.ResString(146, ILang.ResStringType.RSCaptions)
               .lblSaveInOLCaption = LanReg.LAN.ResString(93, ILang.ResStringType.RSCaptions)
               .cboSaveInOLTooltip = LanReg.LAN.ResString(147, ILang.ResStringType.RSCaptions)
               .lblInitialSelectionCaption = LanReg.LAN.ResString(45, ILang.ResStringType.RSConstants)
               .gbxSaveSettingsCaption = LanReg.LAN.ResString(38, ILang.ResStringType.RSConstants)
               .lblDateFirstCaption = LanReg.LAN.ResString(141, ILang.ResStringType.RSCaptions)
               .cboDateFirstTooltip = LanReg.LAN.ResString(148, ILang.ResStringType.RSCaptions)
               .lblDatePrefixCaption = LanReg.LAN.ResString(183, ILang.ResStringType.RSCaptions)
               .txtDatePrefixTooltip = LanReg.LAN.ResString(184, ILang.ResStringType.RSCaptions)
               .lblJolietStorageCaption = LanReg.LAN.ResString(89, ILang.ResStringType.RSCaptions)
               .cboJolietStorageTooltip = LanReg.LAN.ResString(149, ILang.ResStringType.RSCaptions)
               .lblAttachSeparateCaption = LanReg.LAN.ResString(92, ILang.ResStringType.RSCaptions)
               .cboAttachSeparateTooltip = LanReg.LAN.ResString(150, ILang.ResStringType.RSCaptions)
               .lblRenameAttachmentsCaption = LanReg.LAN.ResString(90, ILang.ResStringType.RSCaptions)
               .cboRenameAttachmentsTooltip = LanReg.LAN.ResString(151, ILang.ResStringType.RSCaptions)
               .gbxSaveLocationsCaption = LanReg.LAN.ResString(39, ILang.ResStringType.RSConstants)
               .lblSaveLocationCaption = LanReg.LAN.ResString(193, ILang.ResStringType.RSCaptions)
               .SaveDir1Label = LanReg.LAN.ResString(99, ILang.ResStringType.RSCaptions)
               .SaveDir2Label = LanReg.LAN.ResString(100, ILang.ResStringType.RSCaptions)
               .SaveDirShortcutsLabel = LanReg.LAN.ResString(63, ILang.ResStringType.RSCaptions)
               .SaveDir3Label = LanReg.LAN.ResString(101, ILang.ResStringType.RSCaptions)
               .btnOKCaption = LanReg.LAN.ResString(58, ILang.ResStringType.RSCaptions)
               .btnCancelCaption = LanReg.LAN.ResString(72, ILang.ResStringType.RSCaptions)
               .ShortcutTooltip = LanReg.LAN.ResString(47, ILang.ResStringType.RSConstants)
               .BrowseFolderCaption = LanReg.LAN.ResString(112, ILang.ResStringType.RSCaptions)
               ' Each save-location message fills template 34 with the label of that location. The
               ' shortcut message uses caption 188, while its label above uses caption 63.
               .saveDir1ErrorMsg = LanReg.LAN.ResString(34, ILang.ResStringType.RSErrors, LanReg.LAN.ResString(99, ILang.ResStringType.RSCaptions))
               .saveDir2ErrorMsg = LanReg.LAN.ResString(34, ILang.ResStringType.RSErrors, LanReg.LAN.ResString(100, ILang.ResStringType.RSCaptions))
               .saveDirShortcutsErrorMsg = LanReg.LAN.ResString(34, ILang.ResStringType.RSErrors, LanReg.LAN.ResString(188, ILang.ResStringType.RSCaptions))
               .saveDir3ErrorMsg = LanReg.LAN.ResString(34, ILang.ResStringType.RSErrors, LanReg.LAN.ResString(101, ILang.ResStringType.RSCaptions))
               ' The date-prefix message is built from template 44 filled with the prefix label,
               ' message 69, the characters allowed by Options.ValidDateChars, and message 201,
               ' joined with line breaks.
               .PrefixErrMsg = LanReg.LAN.ResString(44, ILang.ResStringType.RSErrors, LanReg.LAN.ResString(183, ILang.ResStringType.RSCaptions)) & vbCrLf & " " & LanReg.LAN.ResString(69, ILang.ResStringType.RSMsgBoxes) & vbCrLf & " " & Options.ValidDateChars & vbCrLf & vbCrLf & LanReg.LAN.ResString(201, ILang.ResStringType.RSMsgBoxes)
               .SharepointErrMsg = LanReg.LAN.ResString(205, ILang.ResStringType.RSMsgBoxes) & LanReg.LAN.ResString(101, ILang.ResStringType.RSCaptions)

               ' Messages stay off while the form is set up and are turned on before the dialog
               ' shows. SetLicenseLimitations also runs only on the first call.
               .AllowMsg = False
               .SetLicenseLimitations()
               SettingsLoadedOnce = True
            End If

            ' Waarden
            .BestandsNaamTaal = REG.ShowLanguage

            ' Hoofddialoog
            If Not pSharepoint Then
               ' The entry order is Value1, Value3, Value2, then Value4, or Value5 when
               ' pSharepoint is on. The cboSaveScreenIndex mapping below follows the same order,
               ' with Value4 and Value5 both at index 3.
               .cboSaveScreenValues = Options.ConfigKey2DisplayString(REG.ConfigKeyValue1) & ";" & Options.ConfigKey2DisplayString(REG.ConfigKeyValue3) & ";" & Options.ConfigKey2DisplayString(REG.ConfigKeyValue2) & ";" & Options.ConfigKey2DisplayString(REG.ConfigKeyValue4)
            Else
               .cboSaveScreenValues = Options.ConfigKey2DisplayString(REG.ConfigKeyValue1) & ";" & Options.ConfigKey2DisplayString(REG.ConfigKeyValue3) & ";" & Options.ConfigKey2DisplayString(REG.ConfigKeyValue2) & ";" & Options.ConfigKey2DisplayString(REG.ConfigKeyValue5)
            End If

            ' The language list is filled only when ShowLanguage is on. The index is
            ' LanReg.LAN.Language used directly, so it only points at the right entry if that
            ' value counts in the order NL, EN, DE, FR, PL from 0.
            If REG.ShowLanguage Then
               .cboLanguageValues = "NL;EN;DE;FR;PL"
               .cboLanguageIndex = LanReg.LAN.Language
            End If
            .cboActionOnSendValues = LanReg.LAN.ResString(39, ILang.ResStringType.RSCaptions) & ";" _
                                       & LanReg.LAN.ResString(142, ILang.ResStringType.RSCaptions)
            .cboSaveInOLValues = LanReg.LAN.ResString(16, ILang.ResStringType.RSConstants) & ";" _
                                   & LanReg.LAN.ResString(17, ILang.ResStringType.RSConstants) & ";" _
                                   & LanReg.LAN.ResString(18, ILang.ResStringType.RSConstants)
            .cboInitialSelectionValues = LanReg.LAN.ResString(46, ILang.ResStringType.RSConstants) & ";" _
                                           & LanReg.LAN.ResString(99, ILang.ResStringType.RSCaptions) & ";" _
                                           & LanReg.LAN.ResString(100, ILang.ResStringType.RSCaptions) & ";" _
                                           & LanReg.LAN.ResString(188, ILang.ResStringType.RSCaptions) & ";" _
                                           & LanReg.LAN.ResString(101, ILang.ResStringType.RSCaptions) & ";" _
                                           & LanReg.LAN.ResString(212, ILang.ResStringType.RSCaptions)
            .cboDateFirstValues = LanReg.LAN.ResString(40, ILang.ResStringType.RSConstants) & ";" _
                                    & LanReg.LAN.ResString(41, ILang.ResStringType.RSConstants) & ";" _
                                    & LanReg.LAN.ResString(44, ILang.ResStringType.RSConstants)
            .txtDatePrefixValue = REG.PrefixDate
            .cboJolietStorageValues = LanReg.LAN.ResString(42, ILang.ResStringType.RSConstants) & ";" & LanReg.LAN.ResString(43, ILang.ResStringType.RSConstants)
            .cboAttachSeparateValues = LanReg.LAN.ResString(22, ILang.ResStringType.RSConstants) & ";" _
                                         & LanReg.LAN.ResString(23, ILang.ResStringType.RSConstants) & ";" _
                                         & LanReg.LAN.ResString(24, ILang.ResStringType.RSConstants)
            .cboRenameAttachmentsValues = LanReg.LAN.ResString(143, ILang.ResStringType.RSCaptions) & ";" _
                                            & LanReg.LAN.ResString(144, ILang.ResStringType.RSCaptions)
            .SaveDir1Value = REG.RootKlPr
            .SaveDir2Value = REG.RootCorr
            .SaveDirShortcutsValue = M2FMetaCollect.GetShortcutFolder
            .SaveDir3Value = REG.RootFldr

            ' Posities
            .cboActionOnSendIndex = 1 - Conversions.BoolToLong(REG.ActionOnSend)
            ' Binary, case-sensitive comparison. Value1 selects index 2, Value2 selects index 1,
            ' and anything else selects index 0.
            If StrComp(REG.Behouden, REG.BehoudenValue1, CompareMethod.Binary) = 0 Then
               .cboSaveInOLIndex = 2
            ElseIf StrComp(REG.Behouden, REG.BehoudenValue2, CompareMethod.Binary) = 0 Then
               .cboSaveInOLIndex = 1
            Else
               .cboSaveInOLIndex = 0
            End If
            ' Values 0 to 5 match the six entries of cboInitialSelectionValues. Other numbers fall
            ' back to 0. A non-numeric string makes CShort throw, which ends in the Catch, so the
            ' dialog is not shown and False is returned.
            If CShort(REG.InitialSelection) >= 0 _
               And CShort(REG.InitialSelection) <= 5 Then
               .cboInitialSelectionIndex = CShort(REG.InitialSelection)
            Else
               .cboInitialSelectionIndex = 0
            End If
            ' The prefix choice wins: UsePrefix gives index 2 (the third entry, string 44)
            ' whatever DateFirst holds.
            If REG.UsePrefix Then
               .cboDateFirstIndex = 2
            Else
               .cboDateFirstIndex = Conversions.BoolToLong(REG.DateFirst)
            End If
            ' Joliet Storage
            If MaxLenSetting() <= 64 Then
               ' Example: a MaxLen of 50 gives index 1 and 100 gives index 0. A MaxLen of 0
               ' becomes 64 inside MaxLenSetting and still gives index 1.
               .cboJolietStorageIndex = 1
            Else
               .cboJolietStorageIndex = 0
            End If
            ' Binary comparison. Value1 selects index 0, Value2 selects index 1, and any other
            ' value, including empty, selects index 2.
            If StrComp(REG.AttachmentsOpslaan, REG.AttachmentsOpslaanValue1, CompareMethod.Binary) = 0 Then
               ' Daarna
               .cboAttachSeparateIndex = 0
            ElseIf StrComp(REG.AttachmentsOpslaan, REG.AttachmentsOpslaanValue2, CompareMethod.Binary) = 0 Then
               ' Dagelijks
               .cboAttachSeparateIndex = 1
            Else
               ' Nooit
               .cboAttachSeparateIndex = 2
            End If
            .cboRenameAttachmentsIndex = 1 - Conversions.BoolToLong(REG.HernoemAttachments)
            ' Unlike the comparisons above, this one uses CompareMethod.Text, so case is ignored.
            ' If no value matches, cboSaveScreenIndex is not assigned and keeps what the form
            ' already held.
            If StrComp(REG.ConfigKey, REG.ConfigKeyValue1, CompareMethod.Text) = 0 Then
               .cboSaveScreenIndex = 0
            ElseIf StrComp(REG.ConfigKey, REG.ConfigKeyValue3, CompareMethod.Text) = 0 Then
               .cboSaveScreenIndex = 1
            ElseIf StrComp(REG.ConfigKey, REG.ConfigKeyValue2, CompareMethod.Text) = 0 Then
               .cboSaveScreenIndex = 2
            ElseIf StrComp(REG.ConfigKey, REG.ConfigKeyValue4, CompareMethod.Text) = 0 Then
               .cboSaveScreenIndex = 3
            ElseIf StrComp(REG.ConfigKey, REG.ConfigKeyValue5, CompareMethod.Text) = 0 Then
               .cboSaveScreenIndex = 3
            End If

            ' Form operation
            .AllowMsg = True
            ' Both calls run on every show, after all values are set and messages are turned on.
            .DisablePolicyControls()
            .Initialize()

            .ShowDialog()
            ' Checked after the dialog closes. TOSeen is set only when the license value equals
            ' 4096 exactly.
            If MailToFileLicense(False) = 4096 Then
               REG.TOSeen = True
            End If
            If .ErrorMsg <> "" Then
               ' Oeps
               LogError(.ErrorMsg, "RunOptionsScreen after dialog")
            End If
         End With

         Return True

      Catch ex As Exception
         LogError(ex.Message)
         Return False
      Finally
         LogMethod(ThisFunc, False)
      End Try

   End Function

   ''' <summary>
   ''' Chooses between three dialogs from Meta.FCInput. UseSS with one mail, or (without UseSS) one
   ''' mail with UseFSDlg and no ShowReFw, gives a Save As file dialog. UseSS with several mails
   ''' gives a folder browser on frmInteractor.FolderBrowserDialog1. Every other case uses the
   ''' frmDialogs browser. The outcome goes into FCCommon.MapFldr and FCOutput. Unless an exception
   ''' occurs, the method ends with UseFldr set and UseCorr and UseKlPr cleared.
   ''' </summary>
   Public Function RunSimpleSaveNET(ByRef Meta As mcInterface.FCMeta) As Boolean
      Const ThisFunc As String = "RunSimpleSaveNET"
      Dim OKAndere As Boolean
      Dim OK As Boolean
      Dim bNoDlg As Boolean
      Dim bSaveAsDialog As Boolean
      Dim SelectedPath As String = ""

      Try
         ' Creates only frmDialogs. The bNoDlg path reads frmInteractor, which must already exist;
         ' if it does not, the access throws into the Catch and False is returned.
         If Not InteropFormAvailable(M2FForm.Dialogs) Then Return Nothing

         LogMethod(ThisFunc)
         bNoDlg = False
         SelectedPath = ""

         With Meta.FCInput
            If .UseSS Then
               If .OneMail Then
                  bSaveAsDialog = True
               Else
                  bNoDlg = True
               End If
            Else
               ' Example: without UseSS, OneMail and UseFSDlg with ShowReFw False give a Save As
               ' dialog. ShowReFw True sends the same mail to the frmDialogs browser.
               bSaveAsDialog = .OneMail And .UseFSDlg And (Not .ShowReFw)
            End If
         End With

         If bSaveAsDialog Or bNoDlg Then
            '###########################################################
            ' SaveAs-dialoog
            '###########################################################
            LogMessage("SimpleSaveNET: SaveAs-dialoog")
            Dim FriendlyName As String = ""
            Dim Folder As String = ""
            Dim SelectedFileName As String = ""
            Dim DefaultFileName As String = ""
            Dim DummyType As Integer = 0

            ' The dialog title differs for an item being sent.
            If Meta.ItemSending Then
               FriendlyName = LanReg.LAN.ResString(88, ILang.ResStringType.RSCaptions)
            Else
               FriendlyName = LanReg.LAN.ResString(54, ILang.ResStringType.RSCaptions)
            End If

            With Meta.FCCommon
               ' Folder keeps the value of MapFldr from before ConstructPath replaces it. The
               ' existence check, permission check and dialog below all use this earlier value,
               ' while MapFldr holds the rebuilt path until the result overwrites it.
               Folder = .MapFldr
               LogValue(".UseFldr", .UseFldr.ToString)
               If Not Folder.StartsWith("https") Then
                  If .UseFldr Then
                     .MapFldr = ConstructPath(Meta, PathSource.AndereFolder)
                  Else
                     .MapFldr = ConstructPath(Meta)
                  End If
                  LogValue(".MapFldr ", .MapFldr)
               End If
               ' Untrimmed subject from RunSimpleSave
               DefaultFileName = StringManipulations.FilterFileASCII(.OndwMail)
            End With

            ' Remote folders skip the existence test, and an existing local folder needs no
            ' prompt. Otherwise the user is asked. On Yes, HigherFolder supplies the nearest
            ' existing ancestor. Example: with "D:\Mail\Clients\New" missing and "D:\Mail\"
            ' present, Folder becomes "D:\Mail\".
            If Folder.StartsWith("https://") Then
               OKAndere = True
            ElseIf (isFolder(Folder)) Then
               ' Het houdt geen steek met een OK vanuit de MsgBox
               OKAndere = True
            Else
               ' Splitting on "%&^" yields four arguments for message 34: the folder followed by
               ' three line breaks.
               OKAndere = MsgBox(LanReg.LAN.ResString(34, ILang.ResStringType.RSMsgBoxes, Split(Folder & "%&^" & vbCrLf & "%&^" & vbCrLf & "%&^" & vbCrLf, "%&^")), vbQuestion + vbYesNo) = vbYes
               If OKAndere Then
                  Folder = HigherFolder(Folder)
               End If
            End If

            ' Stap #200: Heb je permissies
            If OKAndere Then
               ' A remote folder is cleared and permission is assumed. When the user declines the
               ' prompt above, OK stays False, the block below is skipped, and FCOutput is left
               ' untouched.
               If Folder.StartsWith("https") Then
                  Folder = ""
                  OK = True
               Else
                  OK = CheckPermissie(Folder)
               End If
            End If

            If (OK) And (OKAndere) Then
               ' Stap #300: Toon Dialog "Save As"
               If bNoDlg Then
                  ' Folder-only pick for several mails. Because bSaveAsDialog is False, the result
                  ' is used as a folder and no file name is split off.
                  SelectedPath = BrowseFolder(Nothing, frmInteractor.FolderBrowserDialog1, Folder, LanReg.LAN.ResString(54, ILang.ResStringType.RSCaptions))
               Else
                  Using Dlg As New CommonSaveFileDialog()
                     Dlg.EnsureFileExists = False
                     ' The file need not exist but its folder must. RestoreDirectory keeps the
                     ' dialog from changing the process's current directory.
                     Dlg.EnsurePathExists = True
                     Dlg.AddToMostRecentlyUsedList = True
                     Dlg.EnsureValidNames = True
                     Dlg.RestoreDirectory = True

                     Dlg.Title = FriendlyName

                     ' Stap #400: Determine filter selected (normal, attachment,
                     '            or indirect for sent folder)
                     Dlg.DefaultFileName = DefaultFileName & ".msg"
                     ' Both branches add the same two filters and differ only in order; the first
                     ' is preselected. The chosen filter sets .SaveAtt when the Save As result is
                     ' stored: the ResString 14 filter gives True and the ResString 13 filter
                     ' gives False.
                     If M2FMetaCollect.GetSaveAttValue() Then
                        ' Select filter for save attachements
                        Dlg.Filters.Add(New CommonFileDialogFilter(LanReg.LAN.ResString(14, ILang.ResStringType.RSConstants), "*.msg"))
                        Dlg.Filters.Add(New CommonFileDialogFilter(LanReg.LAN.ResString(13, ILang.ResStringType.RSConstants), "*.msg"))
                     Else
                        ' Filter for no attachements save
                        Dlg.Filters.Add(New CommonFileDialogFilter(LanReg.LAN.ResString(13, ILang.ResStringType.RSConstants), "*.msg"))
                        Dlg.Filters.Add(New CommonFileDialogFilter(LanReg.LAN.ResString(14, ILang.ResStringType.RSConstants), "*.msg"))

                     End If
                     ' Initial Directory of Common Save Dialog
                     If Folder <> "" AndAlso Folder.StartsWith("https") Then
                        Dlg.InitialDirectory = ""
                     Else
                        ' Remote folders were cleared to "" above, so the initial directory is
                        ' either the checked local folder or empty.
                        Dlg.InitialDirectory = Folder
                     End If

                     ' Stap #500: Toon open Dialog
                     If Dlg.ShowDialog() = CommonFileDialogResult.Ok Then
                        ' The path as Windows writes it: Mono's dialog hands it back with "/".
                        SelectedPath = Dlg.FileName().Replace(IO.Path.DirectorySeparatorChar, "\"c)
                        ' SelectedFileTypeIndex is 1-based. With save-attachments on, the filter
                        ' order is [14, 13]: picking index 1 gives 2-1=1 and index 2 gives 0.
                        ' Otherwise the order is [13, 14]: index 1 gives 0 and index 2 gives 1.
                        ' Either way the result is 1 for filter 14 and 0 for filter 13.
                        DummyType = If(M2FMetaCollect.GetSaveAttValue(), 2 - Dlg.SelectedFileTypeIndex, Dlg.SelectedFileTypeIndex - 1)
                     End If
                  End Using
               End If

               ' Stap #600: Return save information en zet standaard initialselection
               If SelectedPath = "" Then
                  ' An empty path means the dialog was cancelled, which leads to the not-saved
                  ' outcome below.
                  OK = False
               Else
                  If SelectedPath.StartsWith("https") Then
                     OK = True
                  Else
                     ' For a Save As result the file name is still part of SelectedPath at this
                     ' point. hasPermission finds no directory by that name and tests the folder
                     ' returned by FileDirLib.DriveRoot instead.
                     OK = CheckPermissie(SelectedPath)
                  End If
               End If
               If OK Then
                  With Meta.FCCommon

                     ' For a Save As, the subject becomes the file name after the last separator
                     ' ("/" for https paths, "\" otherwise), with a trailing ".msg" removed
                     ' ignoring case. SelectedPath is then cut back to its folder. Example:
                     ' "C:\Mail\Offer.MSG" gives subject "Offer" and path "C:\Mail".
                     If bSaveAsDialog Then
                        .OndwMail = SelectedPath
                        .OndwMail = .OndwMail.Substring(.OndwMail.LastIndexOf(IIf(.OndwMail.StartsWith("https"), "/", "\")) + 1)
                        If StrComp(Right(.OndwMail, Len(".msg")), ".msg", CompareMethod.Text) = 0 Then
                           .OndwMail = .OndwMail.Substring(0, .OndwMail.Length - ".msg".Length)
                        End If
                        If SelectedPath.StartsWith("https") Then
                           SelectedPath = SelectedPath.Substring(0, SelectedPath.LastIndexOf("/"))
                        Else
                           SelectedPath = SelectedPath.Substring(0, SelectedPath.LastIndexOf("\"))
                        End If
                        .SaveAtt = Conversions.LongToBool(DummyType)
                     End If

                     SelectedPath = M2FLib.GoodPath(SelectedPath, False)
                     .MapFldr = SelectedPath
                  End With

                  With Meta.FCOutput
                     .Cancel = False
                     ' A declined or failed save reports DontSave True with Save False. Cancel stays
                     ' False on both outcomes.
                     .DontSave = False
                     .Save = True
                     .Path = SelectedPath
                  End With
               Else
                  ' Failure clears MapFldr, so no stale target folder is left for the save step.
                  Meta.FCCommon.MapFldr = ""
                  With Meta.FCOutput
                     .Cancel = False
                     .DontSave = True
                     .Save = False
                  End With
               End If
            End If
         Else
            '###########################################################
            ' "Browse space denote folder" (SaveAttachments) dialog
            '###########################################################
            LogMessage("SimpleSaveNET: 'Browse for Folder'-dialoog")

            '#######################################
            ' Stap #200: default selectiedirectory
            '#######################################
            SelectedPath = Meta.FCCommon.RootFldr
            ' Default start folder: RootFldr first, then the path ConstructPath builds (forced to
            ' the MapFldr source when UseFldr is set), and finally My Documents when both are
            ' empty.
            If SelectedPath = "" Then
               ' Wat is de default directory?
               If Meta.FCCommon.UseFldr Then
                  SelectedPath = ConstructPath(Meta, PathSource.AndereFolder)
               Else
                  SelectedPath = ConstructPath(Meta)
               End If
               If SelectedPath = "" Then SelectedPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If

            '#######################################
            ' Stap #300: Browse dialog tonen
            '#######################################
            frmDialogs.BrowseDirTitle = LanReg.LAN.ResString(54, ILang.ResStringType.RSCaptions)
            frmDialogs.BrowseDirSelectedPath = SelectedPath
            ' MapFldr gets the normalized path from GoodPath, while FCOutput.Path gets the raw
            ' selection.
            If frmDialogs.ShowBrowseDirs Then
               Meta.FCCommon.MapFldr = M2FLib.GoodPath(frmDialogs.BrowseDirSelectedPath, True)
               With Meta.FCOutput
                  .Cancel = False
                  .DontSave = False
                  .Save = True
                  .Path = frmDialogs.BrowseDirSelectedPath
               End With
            Else
               Meta.FCCommon.MapFldr = ""
               With Meta.FCOutput
                  .Cancel = False
                  .DontSave = True
                  .Save = False
               End With
            End If
         End If

         ' Runs for every outcome that does not throw, including cancel. Later code therefore sees
         ' the MapFldr source selected.
         With Meta.FCCommon
            .UseCorr = False
            .UseFldr = True
            .UseKlPr = False
         End With

         RunSimpleSaveNET = True

      Catch ex As Exception
         LogError(ex.Message, "RunSimpleSaveNET")
         RunSimpleSaveNET = False
      Finally
         LogMethod(ThisFunc, False)
      End Try
   End Function
   ''' <summary>
   ''' Shows the nag lines from FCInput.Nag and returns True. It returns False when the form cannot
   ''' be created or the handler runs. On Error is armed only after the availability check, which
   ''' catches its own exceptions.
   ''' </summary>
   Public Function RunInfoScreenNET(ByRef Meta As mcInterface.FCMeta, Optional ByRef M2FMail As M2F_Mail = Nothing) As Boolean
      Const ThisFunc As String = "RunInfoScreenNET"

      If Not InteropFormAvailable(M2FForm.M2FInfo) Then Return False
      LogMethod(ThisFunc)

      On Error GoTo Err_Handler

      With frmInfoScreen
         .LicenseeText = Meta.FCInput.Nag.Line1
         .LicenseDataText = Meta.FCInput.Nag.Line2
         .RegisterVisible = Meta.FCInput.Nag.RegisterLbl
         .ShowDialog()
      End With

      LogMethod(ThisFunc, False)
      Return True

Err_Handler:
      PublicValues.Logger.ErrorR(Err.Description, Err.Number)
      LogMethod(ThisFunc, False)

   End Function
   ''' <summary>
   ''' Shown with Show, not ShowDialog, so this returns while the form stays open. Whether a new
   ''' form is built or the open one is reused depends on pDragDropOpen inside InteropFormAvailable.
   ''' Nothing here clears that flag.
   ''' </summary>
   Public Sub RunDragDropNET(ByVal InitialX As Integer, ByVal InitialY As Integer)

      Const ThisFunc As String = "RunDragDropNET"

      Try

         LogMethod(ThisFunc)
         If Not InteropFormAvailable(M2FForm.DragDrop) Then Exit Sub

         With frmDragNDrop
            ' Teksten
            LogMessage("Taal")
            .lblDirSaveIn = LanReg.LAN.ResString(139, ILang.ResStringType.RSCaptions)
            .lblDirShortcuts = LanReg.LAN.ResString(63, ILang.ResStringType.RSCaptions) & ":"
            .OutlookKeepLabel = LanReg.LAN.ResString(50, ILang.ResStringType.RSCaptions)
            .OutlookKeepTooltip = LanReg.LAN.ResString(65, ILang.ResStringType.RSCaptions)
            .AttachmentsSaveCheckbox = LanReg.LAN.ResString(53, ILang.ResStringType.RSCaptions)
            .AttachmentsSaveTooltip = LanReg.LAN.ResString(150)
            .DropBoxLabel = LanReg.LAN.ResString(39, ILang.ResStringType.RSCommon)
            .DragDropTooltip = LanReg.LAN.ResString(40, ILang.ResStringType.RSCommon)
            .CancelLabel = LanReg.LAN.ResString(5, ILang.ResStringType.RSCaptions)
            .txtCancelled = LanReg.LAN.ResString(41, ILang.ResStringType.RSCommon)
            .txtEnterDirFirst = LanReg.LAN.ResString(50, ILang.ResStringType.RSCommon)
            .txtDirNotFound = LanReg.LAN.ResString(42, ILang.ResStringType.RSCommon)
            .txtErrorFirstItem = LanReg.LAN.ResString(43, ILang.ResStringType.RSCommon)
            .txtOneMoment = LanReg.LAN.ResString(44, ILang.ResStringType.RSCommon)
            .txtProcessingItem = LanReg.LAN.ResString(45, ILang.ResStringType.RSCommon)
            .txtReady = LanReg.LAN.ResString(46, ILang.ResStringType.RSCommon)
            .txtBrowseFolderCaption = LanReg.LAN.ResString(112, ILang.ResStringType.RSCaptions)
            .txtSelectValidItems = LanReg.LAN.ResString(47, ILang.ResStringType.RSCommon)
            .txtTooManyItems = LanReg.LAN.ResString(48, ILang.ResStringType.RSCommon)

            ' Waarden
            LogMessage("Waarden")
            ' InitialPath is assigned only when restoring. Otherwise a reused form keeps its
            ' previous path.
            If DDData.Restore Then
               .InitialPath = DDData.DropPath
               .OutlookKeep = DDData.KeepInOL
               .AttachmentsSave = DDData.SaveAtts
            Else
               .OutlookKeep = M2FMetaCollect.GetSaveInOLValue
               .AttachmentsSave = M2FMetaCollect.GetSaveAttValue()
            End If

            ' Form operation
            .Initialize(InitialX, InitialY)
            .Show()
         End With
      Catch ex As Exception
         LogError(ex.Message)
      Finally
         LogMethod(ThisFunc, False)
      End Try

   End Sub
   ''' <summary>
   ''' Fills the shared save form from Meta and shows it. It then copies the user's choices back
   ''' into FCCommon and FCOutput, stores some choices in the registry when pIxtetro is on,
   ''' optionally adds a subject subfolder, and tidies the attachment paths. OnlyInitialize stops
   ''' after the captions are set. The return value is True unless the form is unavailable or an
   ''' exception is caught.
   ''' </summary>
   Public Function RunInteractorNET(ByRef Meta As mcInterface.FCMeta,
                            ByRef IsMultiSelect As Boolean,
                            Optional ByRef M2FMail As M2F_Mail = Nothing,
                            Optional ByVal InspCaption As String = "",
                            Optional OnlyInitialize As Boolean = False) As Boolean
      Const ThisFunc As String = "RunInteractorNET"

      ' Records progress as one character per checkpoint and is logged in Finally. A full first
      ' run gives "abcdefghijk0l"; later runs skip "c", giving "abdefghijk0l"; an OnlyInitialize
      ' call stops at "abcd" or "abd". An "M" is added when ResetTheScreen fails.
      Dim TraceSteps As String = "a"
      Try
         LogMethod(ThisFunc)

         ' When no form exists yet, the flag is cleared before InteropFormAvailable creates one,
         ' so a new instance always gets its captions.
         If frmInteractor Is Nothing Then m_Initialized = False

         ' With no owner handle but a caption given, the window is looked up by caption. Its
         ' return value is not stored here.
         If Meta.FCInput.OwnrHandle = 0 And InspCaption <> "" Then
            ' Van Redemption naar VBA!
            WindowAPICalls.GetWindowHandle(InspCaption)
         End If
         TraceSteps &= "b"

         ' Nothing converts to False.
         If Not InteropFormAvailable(M2FForm.Interact) Then Return Nothing

         With frmInteractor
            'Beeldgrootte voor ondersteunen van tablets
            LogValue("FolderChooser Size (WxH)", .Size.Width.ToString & " x " & .Size.Height.ToString)

            ' Captions and messages are assigned once per form instance, tracked by m_Initialized.
            If Not m_Initialized Then
               TraceSteps &= "c"
               LogMessage("Begin Initializing")
               .SimpleFolderBrowser = pSimpleFolderBrowser
               .lblDir1RadioButton = LanReg.LAN.ResString(189, ILang.ResStringType.RSCaptions)
               .lblDir2RadioButton = LanReg.LAN.ResString(190, ILang.ResStringType.RSCaptions)
               .lblFavsRadioButton = LanReg.LAN.ResString(187, ILang.ResStringType.RSCaptions)
               .lblDir3RadioButton = LanReg.LAN.ResString(191, ILang.ResStringType.RSCaptions)
               .lblPrev1RadioButton = LanReg.LAN.ResString(192, ILang.ResStringType.RSCaptions)
               .lblPrev2RadioButton = LanReg.LAN.ResString(179, ILang.ResStringType.RSCaptions)
               .lblDirSaveIn = LanReg.LAN.ResString(139, ILang.ResStringType.RSCaptions)
               .lblBtnSave = LanReg.LAN.ResString(45, ILang.ResStringType.RSCaptions)
               .lblBtnDontSave = LanReg.LAN.ResString(46, ILang.ResStringType.RSCaptions)
               .lblBtnCancel = LanReg.LAN.ResString(47, ILang.ResStringType.RSCaptions)
               .lblSubjectText = LanReg.LAN.ResString(48, ILang.ResStringType.RSCaptions)
               .lblChkSubjectMail = LanReg.LAN.ResString(194, ILang.ResStringType.RSCaptions)
               .lblChkSubjectParent = LanReg.LAN.ResString(49, ILang.ResStringType.RSCaptions)
               .lblSaveInOl = LanReg.LAN.ResString(50, ILang.ResStringType.RSCaptions)
               .lblSaveInOlTooltip = LanReg.LAN.ResString(65, ILang.ResStringType.RSCaptions)
               .lblSaveInOlParent = LanReg.LAN.ResString(195, ILang.ResStringType.RSCaptions)
               .lblSaveInOlParentTooltip = LanReg.LAN.ResString(65, ILang.ResStringType.RSCaptions)
               .lblSaveAtt = LanReg.LAN.ResString(53, ILang.ResStringType.RSCaptions)
               .lblSaveAttTooltip = LanReg.LAN.ResString(150)
               .lblSaveAttParent = LanReg.LAN.ResString(196, ILang.ResStringType.RSCaptions)
               .lblSaveAttParentTooltip = LanReg.LAN.ResString(150)
               .lblRemoveAtts = LanReg.LAN.ResString(214, ILang.ResStringType.RSCaptions)
               .lblRemoveAttsParent = LanReg.LAN.ResString(214, ILang.ResStringType.RSCaptions)
               .lblRemoveAttsTooltip = LanReg.LAN.ResString(251, ILang.ResStringType.RSCaptions)
               .lblRemoveAttsParentTooltip = LanReg.LAN.ResString(251, ILang.ResStringType.RSCaptions)
               .lblName = LanReg.LAN.ResString(249, ILang.ResStringType.RSCaptions)
               .lblNameParent = LanReg.LAN.ResString(249, ILang.ResStringType.RSCaptions)
               .lblNameTooltip = LanReg.LAN.ResString(250, ILang.ResStringType.RSCaptions)
               .lblNameParentTooltip = LanReg.LAN.ResString(250, ILang.ResStringType.RSCaptions)

               .lblPrintMail = LanReg.LAN.ResString(197, ILang.ResStringType.RSCaptions)
               .lblPrintMailTooltip = LanReg.LAN.ResString(199, ILang.ResStringType.RSCaptions)
               .lblPrintMailParent = LanReg.LAN.ResString(198, ILang.ResStringType.RSCaptions)
               .lblPrintMailParentTooltip = LanReg.LAN.ResString(199, ILang.ResStringType.RSCaptions)

               .BrowseFolderCaption = LanReg.LAN.ResString(112, ILang.ResStringType.RSCaptions)
               .ErrorMsgTypePath = LanReg.LAN.ResString(82, ILang.ResStringType.RSMsgBoxes)
               .ErrorMsgPathTooLong = LanReg.LAN.ResString(51, ILang.ResStringType.RSErrors, 195)
               .ErrorMsgSaveParent = LanReg.LAN.ResString(65, ILang.ResStringType.RSMsgBoxes)
               .ExternalErrorMsg = LanReg.LAN.ResString(7, ILang.ResStringType.RSMsgBoxes)
               ' The template is filled with its own placeholder names "$1" to "$5", so they stay
               ' in the text as markers to be replaced later, as MakeWillBePathMsg does.
               .WillBePathMsg = LanReg.LAN.ResString(19, ILang.ResStringType.RSMsgBoxes, Split("$1%&^$2%&^$3%&^$4%&^$5", "%&^"))
               .CannotProcess = LanReg.LAN.ResString(97, ILang.ResStringType.RSMsgBoxes)
               .AttachmentsWillBeSavedInCaption = LanReg.LAN.ResString(215, ILang.ResStringType.RSCaptions)
               .ErrorDirIsFile = LanReg.LAN.ResString(54, ILang.ResStringType.RSCaptions) & "." & vbCrLf & LanReg.LAN.ResString(230, ILang.ResStringType.RSCaptions)
               .DriveNotFound = LanReg.LAN.ResString(98, ILang.ResStringType.RSMsgBoxes)
               .ServerDirNotFound = LanReg.LAN.ResString(99, ILang.ResStringType.RSMsgBoxes)
               .NameNotEmpty = LanReg.LAN.ResString(202, ILang.ResStringType.RSMsgBoxes)

               ' The baseline heights are taken once, from the form as it is when the captions are
               ' first set.
               .InitialGrpSaveHeight = .grpSave.Size.Height
               .InitialScreenHeight = .Height
               m_Initialized = True
               LogMessage("End Initializing")
            End If
            TraceSteps &= "d"
            ' Captions only: no values are set and no dialog is shown.
            If OnlyInitialize Then Return True
            TraceSteps &= "e"
            LogMessage("Begin Values")

            ' Waarden
            .ResetValues()
            ' ResetValues runs before any value is assigned on every show, so each run starts from
            ' the form's defaults rather than the previous mail's state.
            LogMessage("(After ResetValues)")
            .SaveAsXml = pSaveAsXml
            .LoadMRUList("|")
            .Sending = Meta.ItemSending
            .UseFull = Meta.FCInput.UseFull
            .UseEasy = Meta.FCInput.UseEasy
            .UseSmart = Meta.FCInput.UseSmart
            .UseSharepoint = Meta.FCInput.UseSharepoint
            .IsEasy = Meta.FCCommon.IsEasy
            .IsDemo = Meta.FCCommon.IsDemo

            ' Maar welke heeft voorrang bij verschil?
            .FormTitle = Meta.FCInput.FormTitl
            .ReplyForward = Meta.FCInput.ShowReFw
            .OneMail = Meta.FCInput.OneMail
            .TitleDeleteSubdir = Meta.FCInput.TDelSubdir
            .TitleDeleteText = Meta.FCInput.TDelText

            .FolderCorr = Meta.FCCommon.MapCorr
            .FolderCorrRoot = Meta.FCCommon.RootCorr
            .FolderCorrSub = Meta.FCCommon.SubCorr
            .FolderCorrSub2 = Meta.FCCommon.Sub2Corr
            .FolderKlPr = Meta.FCCommon.MapKlPr
            .FolderKlPrRoot = Meta.FCCommon.RootKlPr
            .FolderKlPrSub = Meta.FCCommon.SubKlPr
            .FolderKlPrSub2 = Meta.FCCommon.Sub2KlPr
            .FolderFavs = Meta.FCCommon.FavDir

            ' The previous folder is preferred as root only with pIxtetro and both settings on,
            ' and then only when it is not empty.
            If pIxtetro And
               INIRegistryLib.M2FRegSetting("SaveUnread") And
               INIRegistryLib.M2FRegSetting("AddDirToColumn") Then
               If Meta.FCCommon.RootPrev = "" Then
                  .FolderFldrRoot = Meta.FCCommon.RootFldr
               Else
                  .FolderFldrRoot = Meta.FCCommon.RootPrev
               End If
            Else
               .FolderFldrRoot = Meta.FCCommon.RootFldr
            End If
            LogValue("Meta.FCCommon.RootPrev", Meta.FCCommon.RootPrev)
            TraceSteps &= "f"
            ' FolderPrevRoot always gets RootPrev, whichever root was chosen above.
            .FolderPrevRoot = Meta.FCCommon.RootPrev

            .valSaveMail = Meta.FCCommon.SaveMail
            .valSubjectText = Meta.FCCommon.OndwMail
            .valSubjectParentText = Meta.FCCommon.OndwParent
            .valSaveInOL = Meta.FCCommon.SaveInOL
            .valSaveInOLParent = Meta.FCCommon.SaveInOLParent
            .AttachmentFolders = Meta.FCCommon.AttFolders
            .valSaveAtt = Meta.FCCommon.SaveAtt
            .valSaveAttParent = Meta.FCCommon.SaveAttParent
            .valNameChange = Meta.FCCommon.NameMailChange

            ' Remove attachments
            If pIxtetro Then
               ' Read only under pIxtetro, with "True" as the default. Without pIxtetro,
               ' valRemoveAtts keeps what ResetValues left.
               .valRemoveAtts = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RemoveAttachments", "True").ToLower = "true"
            End If
            TraceSteps &= "g"
            .NameMailNew = Meta.FCCommon.NameMailNew
            .valNameChangeParent = Meta.FCCommon.NameParentChange
            .NameParentNew = Meta.FCCommon.NameParentNew
            TraceSteps &= "h"
            .MultiSelect = IsMultiSelect
            TraceSteps &= "i"
            .valPrintMail = Meta.FCCommon.PrintMail
            TraceSteps &= "j"
            .valPrintMailParent = Meta.FCCommon.PrintParent
            .valSaveParent = Meta.FCCommon.SaveParent
            .valSaveMail = Meta.FCCommon.SaveMail
            TraceSteps &= "k"
            ' Only a license value of exactly 131072 counts as full.
            .IsFullLicense = MailToFileLicense(False) = 131072
            TraceSteps &= "0"
            ' The attachment buttons are set up after all attachment values are assigned, and the
            ' initial radio choice comes from InitRadio.
            .SetAttButtons()
            .InitialSelection = Meta.FCCommon.InitRadio

            TraceSteps &= "l"
            ' A failed reset is logged and marked with "M" in the trace, but the dialog is still
            ' shown.
            If Not .ResetTheScreen() Then
               PublicValues.Logger.ErrorR("InteropNET > ResetTheScreen: " & .LastError, -654)     ' RunInteractorNET (1)
               TraceSteps &= "M"
            End If

            ' Shortcut button
            .ShortCutButton = Not Meta.FCInput.UseEasy
            ' Popup teksten
            If .ShortCutButton Then
               ' Shortcut texts are set only when the shortcut button is shown, that is, when
               ' UseEasy is off.
               .ShortcutToolTip = LanReg.LAN.ResString(66, ILang.ResStringType.RSCaptions)
               .ShortcutCaption = LanReg.LAN.ResString(63, ILang.ResStringType.RSCaptions)
               .ShortcutPrompt = LanReg.LAN.ResString(59, ILang.ResStringType.RSCaptions)
               .ShortcutDelete = LanReg.LAN.ResString(55, ILang.ResStringType.RSMsgBoxes)
            End If

            ' Form operation
            LogMessage("End Values")
            .ShowDialog()
            ' LastError is also checked at the end of the method, so one error may be logged
            ' twice.
            If .LastError <> "" Then
               ' Oeps
               LogError(.LastError, "[frmInteractor].LastError")
            End If

            ' Dit is wel de informatie die er in moet!
            Meta.FCCommon.SaveMail = .valSaveMail
            ' The values are copied back whatever button closed the dialog. FCOutput.Cancel and
            ' DontSave, set below, tell the caller which outcome applies.
            Meta.FCCommon.SaveParent = .valSaveParent
            Meta.FCCommon.SaveInOL = .valSaveInOL
            Meta.FCCommon.SaveInOLParent = .valSaveInOLParent
            Meta.FCCommon.SaveAtt = .valSaveAtt
            Meta.FCCommon.AttMailPath = .SaveAttPath
            Meta.FCCommon.SaveAttParent = .valSaveAttParent
            Meta.FCCommon.AttParentPath = .SaveAttPathParent
            Meta.FCCommon.NameMailChange = .valNameChange
            Meta.FCCommon.NameMailNew = .NameMailNew
            Meta.FCCommon.NameParentChange = .valNameChangeParent
            Meta.FCCommon.NameParentNew = .NameParentNew
            Meta.FCCommon.RemoveAttachments = .valRemoveAtts

            ' Registry writes happen only with pIxtetro and a saved mail. The parent flag is
            ' written only when its control was visible and the parent is saved. Values are stored
            ' as strings through BooleanToString.
            If pIxtetro AndAlso .valSaveMail Then
               INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RemoveAttachments", BasicFunctions.BooleanToString(.valRemoveAtts), Microsoft.Win32.RegistryValueKind.String)
            End If
            If pIxtetro AndAlso .RemoveAttsParentVisible AndAlso .valSaveParent Then
               INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RemoveAttachmentsParent", BasicFunctions.BooleanToString(.valRemoveAttsParent), Microsoft.Win32.RegistryValueKind.String)
            End If

            Meta.FCCommon.PrintMail = .valPrintMail
            Meta.FCCommon.PrintParent = .valPrintMailParent
            If pIxtetro AndAlso .valSaveMail Then
               INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "PrintMail", BasicFunctions.BooleanToString(.valPrintMail), Microsoft.Win32.RegistryValueKind.String)
               INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ChangeNames", BasicFunctions.BooleanToString(.valNameChange), Microsoft.Win32.RegistryValueKind.String)
            End If

            Meta.FCCommon.OndwMail = .valSubjectText
            Meta.FCCommon.OndwParent = .valSubjectParentText
            ' Trimmed so stray spaces in the typed path do not become part of the folder name.
            Meta.FCOutput.Path = Trim(.PathSave)

            ' When SubjectIsSubfolder reads "true", the subject, filtered for path characters, is
            ' added under the target. Example: "D:\Mail" with subject "Offer" creates
            ' "D:\Mail\Offer" and saves there. If creation fails, this is logged and Path stays
            ' unchanged.
            If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SubjectIsSubfolder", "").ToLower = "true" Then
               Dim ExtraSubfolder As String = M2FLib.GoodPath(Meta.FCOutput.Path, True) & StringManipulations.FilterPathASCII(.valSubjectText)
               If Not System.IO.Directory.Exists(ExtraSubfolder) Then
                  Try
                     System.IO.Directory.CreateDirectory(ExtraSubfolder)
                     Meta.FCOutput.Path = ExtraSubfolder
                  Catch ex As Exception
                     LogError("Cannot create subdir: " & ExtraSubfolder, "-668")
                  End Try
               End If
            End If
            Meta.FCOutput.Save = .valSaveMail
            Meta.FCOutput.SaveParent = .valSaveParent
            Meta.FCOutput.DontSave = .DontSave
            Meta.FCOutput.Cancel = .Cancel

            LogValue("Meta.FCCommon.AttMailPath", Meta.FCCommon.AttMailPath)
            LogValue("Meta.FCCommon.AttParentPath", Meta.FCCommon.AttParentPath)

            ' The initial radio choice is updated, and stored in REG.InitialSelection as text,
            ' only when something is saved and the form reports an index of 0 or more.
            If .valSaveMail Or .valSaveParent Then
               If .UpdateInitialSelection >= 0 Then
                  Meta.FCCommon.InitRadio = .UpdateInitialSelection
                  REG.InitialSelection = Meta.FCCommon.InitRadio.ToString
               End If
            End If

            ' A saved mail with attachments and no attachment path uses the output path. With
            ' attachments off, the attachment path is cleared. When the mail itself is not saved,
            ' SaveAtt is turned off.
            If Meta.FCCommon.SaveMail Then
               If Meta.FCCommon.SaveAtt Then
                  If Meta.FCCommon.AttMailPath = "" Then Meta.FCCommon.AttMailPath = Meta.FCOutput.Path
               Else
                  Meta.FCCommon.AttMailPath = ""
               End If
            Else
               ' Item saven of NooitOpslaan
               Meta.FCCommon.SaveAtt = False
            End If
            ' Same rules for the parent item. Like "" here behaves the same as = "".
            If Meta.FCCommon.SaveParent Then
               If Meta.FCCommon.SaveAttParent Then
                  If Meta.FCCommon.AttParentPath Like "" Then Meta.FCCommon.AttParentPath = Meta.FCOutput.Path
               Else
                  Meta.FCCommon.AttParentPath = ""
               End If
            Else
               ' Parent saven of NooitOpslaan
               Meta.FCCommon.SaveAttParent = False
            End If

            ' Oeps
            If .LastError <> "" Then
               LogError("RunInteractor.NET: " & .LastError, -999)
            End If

         End With

         Return True

      Catch ex As Exception
         ' On an exception both keep-in-Outlook flags are set True. Other fields keep whatever was
         ' assigned before the failure.
         Meta.FCCommon.SaveInOL = True
         Meta.FCCommon.SaveInOLParent = True
         LogError(ex.Message)
         Return False
      Finally
         LogMethod(ThisFunc & " (" & TraceSteps & ")", False)
      End Try

   End Function
   ''' <summary>
   ''' An ErrorMsg left over from the previous show is logged before the dialog opens. A non-empty
   ''' ErrorMsg after the dialog returns False. Otherwise True is returned, or False when the form
   ''' cannot be created or an exception occurs.
   ''' </summary>
   Public Function RunBackupNET() As Boolean
      Const ThisFunc As String = "RunBackupNET"

      Try
         LogMethod(ThisFunc)
         If Not InteropFormAvailable(M2FForm.Backup) Then Return Nothing

         With frmBackup
            ' Check error
            If Not .ErrorMsg Like "" Then
               PublicValues.Logger.ErrorR(.ErrorMsg, -122)   ' RunBackupNET
            End If

            ' Teksten
            .FormTitle = LanReg.LAN.ResString(217, ILang.ResStringType.RSCaptions)
            .GroupBoxCaption = LanReg.LAN.ResString(218, ILang.ResStringType.RSCaptions)
            .MakeButtonCaption = LanReg.LAN.ResString(219, ILang.ResStringType.RSCaptions)
            .RestoreButtonCaption = LanReg.LAN.ResString(220, ILang.ResStringType.RSCaptions)
            .ExitButtonCaption = LanReg.LAN.ResString(221, ILang.ResStringType.RSCaptions)
            .TextErrOccurred = LanReg.LAN.ResString(222, ILang.ResStringType.RSCaptions)
            .TextbckQuestion = LanReg.LAN.ResString(223, ILang.ResStringType.RSCaptions)
            .TextbckCreated = LanReg.LAN.ResString(224, ILang.ResStringType.RSCaptions)
            .TextbckNotCreated = LanReg.LAN.ResString(225, ILang.ResStringType.RSCaptions)
            .TextresCannot = LanReg.LAN.ResString(226, ILang.ResStringType.RSCaptions)
            .TextresQuestion = LanReg.LAN.ResString(227, ILang.ResStringType.RSCaptions)
            .TextresSuccess = LanReg.LAN.ResString(228, ILang.ResStringType.RSCaptions)
            .TextresNoSuccess = LanReg.LAN.ResString(229, ILang.ResStringType.RSCaptions)

            ' Form operation
            .ShowDialog()
            ' Statistics
            If .Statistics Then
            End If

            ' Check error
            If Not .ErrorMsg Like "" Then
               PublicValues.LogError(.ErrorMsg, -126)   ' RunBackupNET (5)
               Return False
            End If

         End With
         Return True

      Catch ex As Exception
         LogError(ex.Message)
         Return False
      Finally
         LogMethod(ThisFunc, False)
      End Try

   End Function

   ''' <summary>
   ''' Returns the form's Destination when the user confirms. It returns "" on cancel, when the form
   ''' cannot be created, or on an exception; a form ErrorMsg is logged but does not change the
   ''' result.
   ''' </summary>
   Friend Function RunSharepointScreen(InitialPath As String) As String
      Const ThisFunc As String = "RunSharepointScreen"
      Try
         LogMethod(ThisFunc)
         If Not InteropFormAvailable(M2FForm.Sharepoint) Then Return ""

         With frmSharepoint
            .FormTitle = LanReg.LAN.ResString(237, ILang.ResStringType.RSCaptions)
            .BrowseButtonCaption = LanReg.LAN.ResString(102)
            .CancelButtonCaption = LanReg.LAN.ResString(108)
            .MessageLine1 = LanReg.LAN.ResString(238, ILang.ResStringType.RSCaptions)
            .MessageLine2 = LanReg.LAN.ResString(239, ILang.ResStringType.RSCaptions)
            .InitialPath = InitialPath
            .ShowDialog()
            If .ErrorMsg <> "" Then
               LogError(.ErrorMsg, "frmSharepoint form")
            End If
            If .IsOK Then
               Return .Destination
            Else
               Return ""
            End If
         End With

      Catch ex As Exception
         LogError(ex.Message, ThisFunc)
         Return ""
      Finally
         LogMethod(ThisFunc, False)
      End Try
   End Function
   ''' <summary>
   ''' Creates the shared instance for FormType if missing, and reuses an existing one otherwise,
   ''' except for DragDrop. It returns False only when a constructor throws. ArchiveRule and
   ''' Sharepoint write no log line, and a value that no Case matches changes nothing and returns
   ''' True.
   ''' </summary>
   Public Function InteropFormAvailable(ByRef FormType As M2FForm) As Boolean
      Try
         Select Case FormType
            Case M2FForm.Many2File
               LogMessage("1 (many2file)")
               If frmMany2File Is Nothing Then
                  frmMany2File = New clsManyToFile
               End If
            Case M2FForm.Many2FileSP
               LogMessage("14 (many2fileSP)")
               If frmMany2FileSP Is Nothing Then
                  frmMany2FileSP = New clsManyToFileSP
               End If
            Case M2FForm.Legacy
               LogMessage("2 (legacy)")
               If frmLegacy Is Nothing Then
                  frmLegacy = New clsLecagy
               End If
            Case M2FForm.License
               LogMessage("3 (license)")
               If frmLicense Is Nothing Then
                  frmLicense = New clsLicenseInfo
               End If
            Case M2FForm.Registration
               LogMessage("4 (registration)")
               If frmRegistration Is Nothing Then
                  frmRegistration = New clsRegistration
               End If
            Case M2FForm.Options
               LogMessage("5 (options)")
               If frmOptionsNET Is Nothing Then
                  frmOptionsNET = New clsOptions
               End If
            Case M2FForm.Dialogs
               LogMessage("6 (dialogs)")
               If frmDialogs Is Nothing Then
                  frmDialogs = New clsDialogs
               End If
            Case M2FForm.M2FInfo
               LogMessage("7 (M2FInfocreen)")
               If frmInfoScreen Is Nothing Then
                  frmInfoScreen = New clsInfoScreen
               End If
            Case M2FForm.Interact
               LogMessage("8 (interact)")
               If frmInteractor Is Nothing Then
                  frmInteractor = New clsInteractor
               End If
            Case M2FForm.Backup
               LogMessage("9 (backup)")
               If frmBackup Is Nothing Then
                  frmBackup = New clsBackup
               End If
            Case M2FForm.DragDrop
               LogMessage("10 (Drag n drop)")
               ' While pDragDropOpen is True no new form is built; the existing one is refilled and shown
               ' again. While it is False, any existing instance is dropped, a new one built and
               ' pDragDropOpen set.
               If Not PublicValues.pDragDropOpen Then
                  If frmDragNDrop Is Nothing Then
                     frmDragNDrop = New frmDragDrop
                  Else
                     ' The old instance is only dereferenced here, not closed or disposed.
                     frmDragNDrop = Nothing
                     frmDragNDrop = New frmDragDrop
                  End If
                  PublicValues.pDragDropOpen = True
               End If
            Case M2FForm.AutoArchive
               LogMessage("11 (AutoArchive)")
               If frmAutoArchive Is Nothing Then
                  frmAutoArchive = New clsAutoArchive
               End If
            Case M2FForm.ArchiveRule
               If frmArchiveRule Is Nothing Then
                  frmArchiveRule = New clsArchiveRule
               End If
            Case M2FForm.Sharepoint
               If frmSharepoint Is Nothing Then
                  frmSharepoint = New clsSharepoint
               End If
         End Select

         Return True
      Catch ex As Exception
         LogError(ex.Message, "InteropFormAvailable")
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Without a forced source, the precedence is UseFldr, UseKlPr, UseCorr, UseFavs. ShortcutFldr,
   ''' and a source left at NoSourceProvided, match no branch and give "". Example for KlantProject:
   ''' RootKlPr "D:\Clients\", MapKlPr "Acme", MidDirKl "Projects" and SubKlPr " Offer" give
   ''' "D:\Clients\Acme\Projects\Offer". MidDirKl is added only when both it and SubKlPr are
   ''' non-empty.
   ''' </summary>
   Private Function ConstructPath(ByRef Meta As mcInterface.FCMeta,
                                  Optional ByRef ForceUse As PathSource = PathSource.NoSourceProvided) As String
      Dim PT As PathSource
      Dim ResultPath As String = ""
      ' Untyped, so Object. It is compared with Like and concatenated as a string.
      Dim Separator

      With Meta.FCCommon
         If ForceUse = PathSource.NoSourceProvided Then
            If .UseFldr Then
               PT = PathSource.AndereFolder
            ElseIf .UseKlPr Then
               PT = PathSource.KlantProject
            ElseIf .UseCorr Then
               PT = PathSource.Correspondentie
            ElseIf .UseFavs Then
               PT = PathSource.ShortcutFldr
            End If
         Else
            PT = ForceUse
         End If

         Separator = "\"
         If PT = PathSource.AndereFolder Then
            ResultPath = .MapFldr
         ElseIf PT = PathSource.KlantProject Then
            ' Dubbele backslash voorkomen
            If Right(.RootKlPr, 1) Like Separator Then Separator = ""
            ResultPath = .RootKlPr & Separator & .MapKlPr & "\"
            If Not .MidDirKl Like "" And Not .SubKlPr Like "" Then
               ResultPath &= .MidDirKl & "\"
            End If
            ResultPath &= LTrim(.SubKlPr)
         ElseIf PT = PathSource.Correspondentie Then
            ' Dubbele backslash voorkomen
            If Right(.RootCorr, 1) Like Separator Then Separator = ""
            ResultPath = .RootCorr & Separator & .MapCorr & "\" & LTrim(.SubCorr)
         End If
      End With

      ' https and empty results are returned as they are. Local paths go through DeleteAllCharsRev
      ' with "\ " and then get exactly one "\" appended.
      If ResultPath.StartsWith("https://") OrElse ResultPath = "" Then
         ConstructPath = ResultPath
      Else
         ConstructPath = StringManipulations.DeleteAllCharsRev(ResultPath, "\ ", CompareMethod.Binary) & "\"
      End If
   End Function
   ''' <summary>
   ''' Returns the nearest existing ancestor, with a trailing "\", or "" when none exists. The path
   ''' itself is never tested; the first candidate is its parent. Trace for "C:\A\B\": the trailing
   ''' "\" is stripped, then "C:\A\" is tested, then "C:\". After that "C:" has no "\", so the loop
   ''' ends and "" is returned.
   ''' </summary>
   Private Function HigherFolder(ByRef FolderPath As String) As String
      'Called by RunSaveAs -> CheckPermission...once!!

      'Alert! Needs further testing...unique directory names
      Dim i As Short
      Dim j As String

      j = FolderPath
      ' Strip closing \
      If Right(j, 1) = "\" Then j = Left(j, Len(j) - 1)
      ' Up until i = 0,  isFolder(j) remains False!
      Do While Len(j) > 0
         i = InStrRev(j, "\")
         ' OK, Root too long
         If i = 0 Then Exit Do
         j = Left(j, i)
         If isFolder(j) Then
            HigherFolder = j
            Exit Function
         End If
         j = Left(j, Len(j) - 1)
      Loop
      HigherFolder = ""
   End Function
   ''' <summary>
   ''' https paths pass without touching the disk. A local folder that fails hasPermission triggers
   ''' message 50 naming the folder, and False is returned.
   ''' </summary>
   Friend Function CheckPermissie(ByRef FolderNaam As String) As Boolean
      'LIC0006
      'LIC0007
      Const ThisFunc As String = "CheckPermissie"

      Dim Msg As String

      LogValue("CheckPermissie > FolderNaam", FolderNaam)
      If FolderNaam.StartsWith("https://") Then
         CheckPermissie = True
         Exit Function
      End If
      ' isFolder -> hasPermission -> TryDelete (1x), ChmodOK (max 10x), uiFileAttr (1x) -> CheckPermissie: Up to 22 Disc hits!
      If hasPermission(FolderNaam) Then
         CheckPermissie = True
      Else
         Msg = LanReg.LAN.ResString(50, ILang.ResStringType.RSMsgBoxes, "'" & FolderNaam & "'.")
         MsgBox(Msg, MsgBoxStyle.Exclamation, "MailToFile")
         CheckPermissie = False
      End If
   End Function

   ''' <summary>
   ''' Uses the drive root when the folder does not exist. It writes the probe file if absent, and a
   ''' successful delete proves access. If the delete fails, it tries up to ten times to toggle the
   ''' file's hidden attribute, calling Wait(0.5) after each failure; it returns False if none
   ''' succeed, otherwise the result of a final ChangeHidden(FName, True). Any runtime error, such
   ''' as a device that is not ready, returns False.
   ''' </summary>
   Private Function hasPermission(ByVal FolderName As String) As Boolean
      'LIC0012
      Dim FName As String
      Dim FNr As Short
      Dim i As Short
      Dim bDeleted As Boolean
      Dim bChanged As Boolean

      On Error GoTo Err_Handler

      LogMethod("hasPermission")
      FolderName = M2FLib.GoodPath(FolderName, True)
      If Not System.IO.Directory.Exists(FolderName) Then
         ' Root
         FolderName = FileDirLib.DriveRoot(FolderName)
      End If
      FName = FolderName & M2F_TempFile
      LogValue("FName", FName)
      ' FreeFile supplies an unused file number for the VB file I/O calls below.
      FNr = FreeFile()
      ' An existing probe file is reused as it is, not rewritten.
      If Not System.IO.File.Exists(FName) Then
         ' Create file.
         FileSystem.FileOpen(FNr, FName, OpenMode.Output)
         PrintLine(FNr, " ")
         FileClose(FNr)
      End If
      '############################################################
      ' Direct deleten...
      '############################################################
      If TryDelete(FName) Then
         hasPermission = True
         LogValue("x0450", FolderName)
         LogMethod("hasPermission (TryDelete=True)", False)
         Exit Function
      End If
      '############################################################
      ' CHMOD
      '############################################################
      bChanged = False
      For i = 1 To 10
         If ChangeHidden(FName) Then
            bChanged = True
            Exit For
         End If
         Wait(0.5)
      Next
      LogValue("Change", bChanged)
      If Not bChanged Then
         hasPermission = False
         LogMethod("hasPermission (Change=False)", False)
         Exit Function
      Else
         ' The first ChangeHidden call toggles the attribute. This call re-hides the file if it is
         ' visible and changes nothing if it is already hidden. On this path the probe file is
         ' left on disk, hidden.
         bDeleted = ChangeHidden(FName, True)
      End If
      LogMethod("hasPermission", False)
      hasPermission = bDeleted
      Exit Function

Err_Handler:
      ' Bijv.u8: Device not ready
      PublicValues.Logger.ErrorR(Err.Description, Err.Number)
      LogMethod("hasPermission", False)
      hasPermission = False
   End Function

   ''' <summary>
   ''' True when File.Delete does not throw; deleting a missing file does not throw either. On an
   ''' error the handler falls through to End Function, which returns False.
   ''' </summary>
   Public Function TryDelete(ByRef FullName As String) As Boolean
      'LIC0012
      On Error GoTo Err_Handler
      System.IO.File.Delete(FullName)
      Return True
Err_Handler:
   End Function
   ''' <summary>
   ''' If the file is not hidden, it is hidden. If it is hidden, it is unhidden unless SetHidden is
   ''' True. The Hidden check keeps the + and - arithmetic on the attribute value from touching any
   ''' other bit. Any attribute error returns False.
   ''' </summary>
   Private Function ChangeHidden(ByRef FullName As String, Optional ByRef SetHidden As Boolean = False) As Boolean
      'LIC0012
      'Curdir$ -> OK: no change to original dir needed
      'optie SetHidden:
      'false: return False unless (den) hidden file has been unhidden
      'true: return true unless (een) hidden file couldn't be hidden

      On Error GoTo Err_Handler
      If (GetAttr(FullName) And FileAttribute.Hidden) <> FileAttribute.Hidden Then
         SetAttr(FullName, GetAttr(FullName) + vbHidden)
      Else
         If Not SetHidden Then
            SetAttr(FullName, GetAttr(FullName) - vbHidden)
         End If
      End If

      ChangeHidden = True
      Exit Function

Err_Handler:
      ChangeHidden = False
   End Function

   ''' <summary>
   ''' Chooses the per-language license text in the application's base directory. Any language not
   ''' listed falls back to the English file name.
   ''' </summary>
   Public Function theLicenseFile() As String
      Dim Lang As Short
      Dim BaseDir As String

      Lang = LanReg.LAN.Language
      BaseDir = M2FLib.GoodPath(System.AppDomain.CurrentDomain.BaseDirectory, True)

      Select Case Lang
         Case eLanguages.NLD
            theLicenseFile = BaseDir & "Licentievoorwaarden MailToFile.txt"
         Case eLanguages.ENU
            theLicenseFile = BaseDir & "License Conditions MailToFile.txt"
         Case eLanguages.DEU
            theLicenseFile = BaseDir & "Lizenzkonditionen MailToFile.txt"
         Case eLanguages.FRA
            theLicenseFile = BaseDir & "Conditions de Licence MailToFile.txt"
         Case eLanguages.PLK
            theLicenseFile = BaseDir & "Warunki licencyjne MailToFile.txt"
         Case Else
            theLicenseFile = BaseDir & "License Conditions MailToFile.txt"
      End Select

   End Function
   ''' <summary>
   ''' Errors from the API call are logged, not raised.
   ''' </summary>
   Private Sub SetForegroundWindowSafe(ByRef hWnd As Integer)
      On Error GoTo Err_Handler
      ObvoTor.APIs.SetForegroundWindow(hWnd)
      Exit Sub
Err_Handler:
      PublicValues.Logger.ErrorR(Err.Description, Err.Number)
   End Sub

   ''' <summary>
   ''' Looks up the handle by the active Explorer's caption. When no Explorer is active, reading
   ''' Caption throws and 0 is returned.
   ''' </summary>
   Friend Function GetExplorerHandle() As Integer
      Dim strCaption As String
      Dim WindowType As Boolean
      Try
         'Voorkeur: dit: 
         strCaption = PublicValues.AddIn.Application.ActiveExplorer().Caption

         WindowType = False

         GetExplorerHandle = GetWindowHandle(strCaption, WindowType)

      Catch ex As Exception
         LogError(ex.Message, "GetExplorerHandle")
         Return Nothing
      End Try
   End Function

   ''' <summary>
   ''' Created once from ProgID M2FRdm.SafeExplorer and cached. If creation fails, Nothing is
   ''' returned and the field stays empty, so the next call tries again.
   ''' </summary>
   Friend Function RdmSafeExplorer() As SafeExplorer
      Try
         If m_RdmSafeExplorer Is Nothing Then
            m_RdmSafeExplorer = CreateObject("M2FRdm.SafeExplorer")
         End If
         Return m_RdmSafeExplorer
      Catch ex As Exception
         LogError(ex.Message, "RdmSafeExplorer")
         RdmSafeExplorer = Nothing
      End Try
   End Function

   Friend Function RdmSafeInspector() As SafeInspector
      Try
         If m_RdmSafeInspector Is Nothing Then
            m_RdmSafeInspector = CreateObject("M2FRdm.SafeInspector")
         End If
         Return m_RdmSafeInspector
      Catch ex As Exception
         LogError(ex.Message, "RdmSafeInspector")
         RdmSafeInspector = Nothing
      End Try
   End Function

   ''' <summary>
   ''' The cached SafeExplorer is pointed at OLExplorer to read its HWnd. A positive handle is
   ''' registered and returned; anything else gives 0.
   ''' </summary>
   Friend Function GetSafeExplorerHandle(ByVal OLExplorer As Outlook.Explorer) As Integer
      Dim ExHWND As Integer
      Try
         If OLExplorer Is Nothing Then
            LogMessage("GetSafeExplorerHandle: Explorer Is Nothing")
            Return 0
         End If

         ' A Nothing from RdmSafeExplorer ends in the Catch and gives 0. Only a positive handle is
         ' registered with AddInCode.AddOLHandle.
         Dim SafeEx As SafeExplorer = RdmSafeExplorer()
         SafeEx.Item = OLExplorer
         ExHWND = SafeEx.HWnd
         If SafeEx IsNot Nothing AndAlso ExHWND > 0 Then
            AddInCode.AddOLHandle(ExHWND)
            Return ExHWND
         End If
         Return 0
      Catch ex As Exception
         LogError(ex.Message, "GetSafeExplorerHandle")
         Return 0
      End Try

   End Function
   ''' <summary>
   ''' Works like GetSafeExplorerHandle, but registering the handle is optional. A positive handle
   ''' is returned even when bAddToHandles is False. Example: HWnd 1234 with bAddToHandles False
   ''' returns 1234 without calling AddOLHandle.
   ''' </summary>
   Friend Function GetSafeInspectorHandle(ByVal OLInspector As Outlook.Inspector, Optional bAddToHandles As Boolean = True) As Integer
      Dim ThisHWND As Integer
      Try
         If OLInspector Is Nothing Then
            LogMessage("GetSafeInsporerHandle: Inspector Is Nothing")
            Return 0
         End If

         Dim SafeInsp As SafeInspector = RdmSafeInspector()
         SafeInsp.Item = OLInspector
         ThisHWND = SafeInsp.HWnd

         LogValue("SafeinspectorHandle", ThisHWND.ToString)
         LogValue("Inspector caption", OLInspector.Caption)

         If (SafeInsp IsNot Nothing AndAlso ThisHWND > 0) And bAddToHandles Then
            AddInCode.AddOLHandle(ThisHWND)
            Return ThisHWND
         End If
         If ThisHWND > 0 Then Return ThisHWND
         Return 0
      Catch ex As Exception
         LogError(ex.Message, "GetSafeInsporerHandle")
         Return 0
      End Try
   End Function

   ''' <summary>
   ''' Same lookup as the overload above, using a caller-supplied caption instead of the active
   ''' Explorer's; errors give 0.
   ''' </summary>
   Friend Function GetExplorerHandle(ExCaption As String) As Integer
      Dim strCaption As String
      Dim WindowType As Boolean
      Try
         strCaption = ExCaption
         WindowType = False

         GetExplorerHandle = GetWindowHandle(strCaption, WindowType)

      Catch ex As Exception
         LogError(ex.Message, "GetExplorerHandle")
         Return Nothing
      End Try
   End Function
   ''' <summary>
   ''' Expects exactly three ";"-separated parts: name, path and entry ID. Only the entry ID is
   ''' used, through GetFolderFromID. Nothing is returned for empty text, text without ";", a part
   ''' count other than three (for example a name containing ";"), an ID that is not found, or a
   ''' runtime error.
   ''' </summary>
   Private Function GetPickedFolder(ByRef PFInfo As String) As Outlook.MAPIFolder
      Dim PickedFolderInfo() As String
      Dim FldName As String
      Dim FldPath As String
      Dim FldEID As String
      Dim mFolder As Outlook.MAPIFolder
      ' Get the object based on the path.
      On Error GoTo Err_Handler

      GetPickedFolder = Nothing
      If PFInfo Like "" Then Exit Function
      If InStr(PFInfo, ";") = 0 Then Exit Function

      PickedFolderInfo = Split(PFInfo, ";")
      ' The bounds differ by 2 only for exactly three elements.
      If UBound(PickedFolderInfo) - LBound(PickedFolderInfo) <> 2 Then
         LogError("GetPickedFolder: Unexpected length of PickedFolderInfo (" & UBound(PickedFolderInfo) - LBound(PickedFolderInfo) & ")")
         Exit Function
      End If

      FldName = PickedFolderInfo(LBound(PickedFolderInfo))
      FldPath = PickedFolderInfo(LBound(PickedFolderInfo) + 1)
      FldEID = PickedFolderInfo(LBound(PickedFolderInfo) + 2)

      LogValue("FldName", FldName)
      LogValue("FldPath", FldPath)
      LogValue("FldEID", FldEID)

      mFolder = FolderManipulation.getMAPI.GetFolderFromID(FldEID)
      If mFolder IsNot Nothing Then
         GetPickedFolder = mFolder
         mFolder = Nothing
      Else
         LogError("GetPickedFolder: folder " & FldEID & " niet gevonden")
      End If
      Exit Function

Err_Handler:
      PublicValues.Logger.ErrorR("GetPickedFolder: " & Err.Description, Err.Number)
      mFolder = Nothing

   End Function
   ''' <summary>
   ''' Returns True for https paths (prefix checked ignoring case) and for folders that exist. A
   ''' relative path gets the My Documents folder in front; FullPath is ByRef, so the caller sees
   ''' the expanded path. EvaluatePathNET then splits the path into an existing part and a missing
   ''' part. The user is asked before MakeDirectory creates the missing part. Exceptions set
   ''' LastError and return False.
   ''' </summary>
   Friend Function WillBePathNET(ByRef FullPath As String,
                                  Optional ByRef Existing As String = "",
                                  Optional ByRef LastError As String = "") As Boolean
      'Called by .PathCheck
      Dim NonExistingDirectory As String
      Dim ExistingDirectory As String

      Try
         If FullPath.ToLower.StartsWith("https") Then
            Return True
         End If

         '###########################################################
         ' #100: Makkelijk geval: path already exists
         '###########################################################
         If System.IO.Directory.Exists(M2FLib.GoodPath(FullPath, False)) Then
            WillBePathNET = True
         Else
            ' #200: Eerst inhoud pad
            If Not (FullPath.StartsWith("\\") Or FullPath.Contains(":\") Or FullPath.StartsWith("/")) Then
               ' Example: "Offers\Acme" becomes the My Documents path followed by "Offers\Acme".
               ' Only UNC paths, paths containing ":\" and paths from the root "/" count as absolute.
               FullPath = M2FLib.GoodPath(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), True) & FullPath
            End If

            '###########################################################
            ' #300: Evaluate path
            '###########################################################
            NonExistingDirectory = ""
            ExistingDirectory = FullPath

            If FileSystemManipulation.EvaluatePathNET(FullPath, ExistingDirectory, NonExistingDirectory) Then
               ' Check
               Existing = ExistingDirectory
               If NonExistingDirectory = "" Then
                  PublicValues.LogError("NonExistingDir is empty!")
               End If
               ' With no existing part there is nothing to build on, so RepairDrive is tried once
               ' on the missing part, and its result is returned without asking the user.
               If ExistingDirectory = "" Then
                  ' Try to map once more
                  LogMessage("ExistingDir is empty! Try mapping once more.")
                  Return LocalNetwork.RepairDrive(NonExistingDirectory)
               End If

               '###########################################################
               ' #400:  Vraag gebruiker om permissie uit te voeren
               '###########################################################
               If MsgBox(MakeWillBePathMsg(ExistingDirectory, """" & NonExistingDirectory & """"), vbQuestion + vbYesNo, "MailToFile") = vbYes Then
                  ' Runs only after the user says Yes. The existing and missing parts from
                  ' EvaluatePathNET are passed along.
                  Return FileSystemManipulation.MakeDirectory(FullPath, ExistingDirectory, NonExistingDirectory, True, True)
               Else
                  Return False
               End If
            End If

            ' EvaluatePathNET could not split the path, so the folder is neither checked nor
            ' created.
            PublicValues.LogValue("EvaluatePathNET", "False!!")
            Return False
         End If

      Catch ex As Exception
         LastError = ex.Message
         Return False
      End Try

   End Function

   ''' <summary>
   ''' Template 19 is filled with its own placeholder names so they survive as markers. If a
   ''' translation drops any of $1 to $5, the default message is used. Otherwise $1 and $5 become
   ''' the quoted missing part, $2 and $4 line breaks, and $3 the existing part.
   ''' </summary>
   Private Function MakeWillBePathMsg(Existing As String, Nonexisting As String) As String
      Try
         ' Format string eerst
         Dim sMsg As String = LanReg.LAN.ResString(19, ILang.ResStringType.RSMsgBoxes, Split("$1%&^$2%&^$3%&^$4%&^$5", "%&^"))
         If Not sMsg.Contains("$1") OrElse Not sMsg.Contains("$2") OrElse Not sMsg.Contains("$3") OrElse Not sMsg.Contains("$4") OrElse Not sMsg.Contains("$5") Then
            Return m_WillBePathMsgDefault
         Else
            sMsg = sMsg.Replace("$1", Nonexisting)
            sMsg = sMsg.Replace("$2", vbCrLf)
            sMsg = sMsg.Replace("$3", Existing)
            sMsg = sMsg.Replace("$4", vbCrLf)
            sMsg = sMsg.Replace("$5", Nonexisting)

            Return sMsg
         End If
      Catch
         Return m_WillBePathMsgDefault
      End Try
   End Function
   ''' <summary>
   ''' The setting is converted implicitly to Short. Values of 0 or less become 64, and values from
   ''' 1 to 29 become 30. Example: "0" gives 64, "20" gives 30 and "200" gives 200. Text that is not
   ''' numeric, or too large for a Short, throws and yields 100.
   ''' </summary>
   Friend Function MaxLenSetting() As Short
      Try
         Dim MaxLen As Short = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MaxLen", "100")
         ' MAPIFile? Minimaal 64 om welke reden dan ook
         ' Is het ingevulde positief?
         If MaxLen <= 0 Then MaxLen = 64
         ' Is het ingevulde minimaal 30?
         If MaxLen < 30 Then MaxLen = 30
         MaxLenSetting = MaxLen
      Catch ex As Exception
         LogError(ex.Message, "MaxLenSetting")
         MaxLenSetting = 100
      End Try
   End Function

End Module
