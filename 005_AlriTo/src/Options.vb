' Maps the options screen's selections (list indexes, prefix text, folders) onto the
' registry-backed settings exposed by REG(), and maps stored config keys back to display names.
' SaveOptions is the main path: it converts each combo index into the value to store and writes it
' at once. It returns an empty string on success or an error text on failure. FixSpecificRegValues
' rewrites settings held as localized display text into their canonical values, and the
' module-level REGFixed flag limits that to one successful run. ValidatePrefix checks a date
' prefix against a fixed character set.
Option Explicit On

Imports Microsoft.Win32
Imports AlriTo.INIRegistryLib

Module Options
    ''' <summary>
    ''' Characters allowed in a date prefix: the date/time letters plus separators, brackets and
    ''' space. ValidatePrefix tests each prefix character against this set.
    ''' </summary>
    Private Const cValidDateChars As String = "dmsyMH.,-_()[]{} ~^"
    ''' <summary>
    ''' The subset of cValidDateChars that are date/time format letters rather than separators.
    ''' </summary>
    Private Const cOnlyDateTimeChars As String = "dmsyMH"

    ''' <summary>
    ''' Set only at the end of a successful FixSpecificRegValues run, after which later calls return
    ''' early. Nothing shown here resets it.
    ''' </summary>
    Private REGFixed As Boolean
    ''' <summary>
    ''' Returns "" on success, otherwise "SaveOptions: &lt;HResult&gt;: &lt;message&gt;". Each
    ''' setting is written as soon as it is computed, so an exception partway through leaves the
    ''' earlier settings already saved.
    ''' </summary>
    Public Function SaveOptions(ByRef CbSaveScreenListIndex As Short, ByRef CbActionOnSendListIndex As Short, ByRef CbSaveInOLListIndex As Short, ByRef CbInitialSelectionListIndex As Short, ByRef CbDateFirstListIndex As Short, ByRef CbJolietOpslagEnabled As Boolean,
 ByRef CbJolietOpslagListIndex As Short, ByRef CbAttApartListIndex As Short, ByRef CbRenameAttachmentsListIndex As Short, ByRef TxtDatePrefixText As String, ByRef CbLanguageListIndex As Short, ByRef DefDir1 As String, ByRef DefDir2 As String, ByRef DefDir3 As String, ByRef ShortcutDir As String) As String
        Dim oldConfig_Key As String
        Dim newConfig_Key As String
        Const Key As String = "SaveOptions: "
        Const Key5 As String = ": "

        ' A trail of branch letters that the Finally block logs. For example, with CbSaveInOL 0,
        ' CbDateFirst 2, CbAttApart 0, caching on and ShowLanguage off, the trail is "abcgkos". On
        ' an exception the trail stops at the failing step.
        Dim KKey As String = "a"

        Try
            PublicValues.LogMethod("SaveOptions", True)
            oldConfig_Key = REG().ConfigKey
            newConfig_Key = DisplayString2ConfigKey(CbSaveScreenListIndex)
            REG().ConfigKey = newConfig_Key
            ' The comparison ignores case, so a key that differs only in case counts as unchanged.
            ' A language change further down can still set this flag to True.
            REG().ConfigKeyChanged = StrComp(newConfig_Key, oldConfig_Key, CompareMethod.Text) <> 0
            Dim Test = REG().ConfigKeyChanged

            PublicValues.LogValue("CbActionOnSendListIndex", CbActionOnSendListIndex.ToString)
            ' CBool(1 - index) gives index 0 -> True, 1 -> False and 2 -> -1 -> True, so only
            ' index 1 turns the setting off.
            REG().ActionOnSend = CBool(1 - CbActionOnSendListIndex)
            KKey = KKey & "b"
            ' The mapping runs in reverse order: index 0 stores Value3 and index 2 stores Value1.
            ' Any other index stores the default.
            If CbSaveInOLListIndex = 0 Then ' Map instellingen
                KKey = KKey & "c"
                REG().Behouden = REG().BehoudenValue3
            ElseIf CbSaveInOLListIndex = 1 Then
                KKey = KKey & "d"
                REG().Behouden = REG().BehoudenValue2
            ElseIf CbSaveInOLListIndex = 2 Then
                KKey = KKey & "e"
                REG().Behouden = REG().BehoudenValue1
            Else
                KKey = KKey & "f"
                REG().Behouden = REG().BehoudenValueDefault
            End If
            PublicValues.LogValue("REG.Behouden", REG().Behouden.ToString)

            REG().InitialSelection = CbInitialSelectionListIndex.ToString

            ' Index 2 selects the prefix mode and forces DateFirst to False. Otherwise index 0
            ' gives False and 1 gives True.
            REG().UsePrefix = CbDateFirstListIndex = 2
            If REG().UsePrefix Then
                KKey = KKey & "g"
                ' When using prefix, the value is not used
                REG().DateFirst = False
            Else
                KKey = KKey & "h"
                REG().DateFirst = CBool(CbDateFirstListIndex)
            End If

            ' Static value MaxLen:
            If CbJolietOpslagEnabled Then
                If CbJolietOpslagListIndex = 0 Then
                    ' standard, no Joliet used
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "MaxLen", "100", RegistryValueKind.String)
                ElseIf CbJolietOpslagListIndex = 1 Then
                    ' Joliet used
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "MaxLen", "64", RegistryValueKind.String)
                Else
                    ' Fall back to default Joliet not used
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "MaxLen", "100", RegistryValueKind.String)
                End If
            End If

            If CbAttApartListIndex = 0 Then
                KKey = KKey & "k"
                REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValue1
            ElseIf CbAttApartListIndex = 1 Then
                KKey = KKey & "l"
                REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValue2
            ElseIf CbAttApartListIndex = 2 Then
                KKey = KKey & "m"
                REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValue3
            Else
                KKey = KKey & "n"
                REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValueDefault
            End If
            PublicValues.LogValue("REG.AttachmentsOpslaan", REG().AttachmentsOpslaan.ToString)

            ' Uses the same CBool(1 - index) mapping as ActionOnSend, so only index 1 gives False.
            REG().HernoemAttachments = CBool(1 - CbRenameAttachmentsListIndex)

            REG().PrefixDate = TxtDatePrefixText

            ' With caching on, only a root folder that actually changed is written, and its cache
            ' entry is cleared to empty. With caching off, all three roots are written
            ' unconditionally and no cache entry is touched.
            If M2FRegSetting("Caching", False) Then
                KKey = KKey & "o"
                If REG().RootKlPr <> DefDir1 Then
                    REG().RootKlPr = DefDir1
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "CacheDir1", "", RegistryValueKind.String)
                End If

                If REG().RootCorr <> DefDir2 Then
                    REG().RootCorr = DefDir2
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "CacheDir2", "", RegistryValueKind.String)
                End If

                If REG().RootFldr <> DefDir3 Then
                    REG().RootFldr = DefDir3
                    SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "CacheFavs", "", RegistryValueKind.String)
                End If
            Else
                KKey = KKey & "p"
                REG().RootKlPr = DefDir1
                REG().RootCorr = DefDir2
                REG().RootFldr = DefDir3
            End If
            ' An empty ShortcutDir is replaced with the default folder, which is stored and also
            ' handed back to the caller through ByRef. A non-empty value is not saved here.
            If (ShortcutDir = "") Then
                ShortcutDir = GetM2FShortcutFolder()
                REG().ShortcutFolder = ShortcutDir
            End If

            If REG().ShowLanguage Then
                KKey = KKey & "q"
                ' A language change sets ConfigKeyChanged to True even when the config key itself
                ' stayed the same.
                If LAN.Language <> CbLanguageListIndex Then
                    KKey = KKey & "r"
                    REG().ConfigKeyChanged = True
                    LAN.Language = CbLanguageListIndex
                End If
            End If
            KKey = KKey & "s"
            SaveOptions = ""
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            SaveOptions = Key & ex.HResult & Key5 & ex.Message
        Finally
            PublicValues.LogMethod("SaveOptions (" & KKey & ")", False)
        End Try

    End Function


    Friend Sub FixSpecificRegValues()
        Const KeyA As String = "In FixSpecificRegValues"
        ' This read happens before the Try block, so a failure here is not caught or logged by
        ' this method.
        Dim Behouden As String = REG().Behouden

        Try
            PublicValues.LogMessage(KeyA, CLogger.LogCommandType.StandardLog_Command)
            PublicValues.LogValue("REG.Behouden", Behouden)

            ' The check comes after the log calls, so every call is logged even when it does
            ' nothing.
            If REGFixed Then
                Exit Sub
            End If
            ' Stored values that equal localized strings 16 to 18 are replaced by the canonical
            ' values, again in reverse order (16 becomes Value3). A value that matches none of
            ' them is left unchanged.
            Select Case Behouden
                Case LAN.ResString(16, ILang.ResStringType.RSConstants)   ' Map instellingen
                    REG().Behouden = REG().BehoudenValue3
                Case LAN.ResString(17, ILang.ResStringType.RSConstants)
                    REG().Behouden = REG().BehoudenValue2
                Case LAN.ResString(18, ILang.ResStringType.RSConstants)
                    REG().Behouden = REG().BehoudenValue1
            End Select
            Behouden = REG().AttachmentsOpslaan
            Select Case Behouden
                Case LAN.ResString(22, ILang.ResStringType.RSConstants)
                    REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValue1
                Case LAN.ResString(23, ILang.ResStringType.RSConstants)
                    REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValue2
                Case LAN.ResString(24, ILang.ResStringType.RSConstants)
                    REG().AttachmentsOpslaan = REG().AttachmentsOpslaanValue3
            End Select

            ' A bare drive "c:", matched without regard to case, is rewritten as the root "C:\".
            If LCase(REG().RootCorr) = "c:" Then
                REG().RootCorr = "C:\"
            End If
            ' Reached only when no step threw, so after a failure the next call tries the
            ' conversion again.
            REGFixed = True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "FixSpecificRegValues")
        End Try

    End Sub

    ''' <summary>
    ''' Takes the entry's position in the order RunOptionsScreenNET fills the list: Value1, Value3,
    ''' Value2, then Value4 (Value5 with SharePoint). No entry gives "", stored as the key.
    ''' </summary>
    Private Function DisplayString2ConfigKey(ByVal Index As Short) As String
        Select Case Index
            Case 0 '"Standaard"
                DisplayString2ConfigKey = REG().ConfigKeyValue1
            Case 1 '"Windows Verkenner"
                DisplayString2ConfigKey = REG().ConfigKeyValue3
            Case 2 '"Classificeer"
                DisplayString2ConfigKey = REG().ConfigKeyValue2
            Case 3
                ' Index 3 stores the SharePoint key when pSharepoint is set, and the Smart key
                ' otherwise.
                DisplayString2ConfigKey = If(PublicValues.pSharepoint, REG().ConfigKeyValue5, REG().ConfigKeyValue4)
            Case Else
                DisplayString2ConfigKey = ""
        End Select

    End Function
    ''' <summary>
    ''' Formats the current time with strFormat and reports False if that formatting raises any
    ''' error. The formatted text itself is discarded.
    ''' </summary>
    Public Function ValidDateFormat(ByVal strFormat As String) As Boolean
        On Error GoTo L0
        Now.ToString(strFormat)
        ValidDateFormat = True
        Exit Function
L0:
        ValidDateFormat = False
    End Function

    ''' <summary>
    ''' Returns Yes when every character is allowed, which includes an empty prefix. The first
    ''' disallowed character ends the check: the result is the message box's answer when MsgBoxShow
    ''' is set, otherwise Ok. For example, "dd-MM" gives Yes, while "dd/MM" fails on "/". Callers
    ''' should therefore test the result for Yes.
    ''' </summary>
    Public Function ValidatePrefix(ByVal Prefix As String,
    Optional ByRef MsgBoxShow As Boolean = True) As MsgBoxResult
        Dim teller As Short

        For teller = 1 To Len(Prefix)
            ' InStr and Mid are 1-based, and an InStr result of 0 means the character is not in
            ' the allowed set.
            If InStr(ValidDateChars, Mid(Prefix, teller, 1)) = 0 Then
                If MsgBoxShow Then
                    ValidatePrefix = MsgBox(LAN.ResString(44, ILang.ResStringType.RSErrors, LAN.ResString(183, ILang.ResStringType.RSCaptions)) & vbCrLf & " " &
             LAN.ResString(69, ILang.ResStringType.RSMsgBoxes) & vbCrLf & " " & ValidDateChars(), MsgBoxStyle.Exclamation, "MailToFile")
                Else
                    ValidatePrefix = MsgBoxResult.Ok
                End If
                Exit Function
            End If
        Next teller
        ValidatePrefix = MsgBoxResult.Yes

    End Function

    Public Function ValidDateChars() As String
        ValidDateChars = cValidDateChars

    End Function

    Friend Function OnlyDateTimeChars() As String
        OnlyDateTimeChars = cOnlyDateTimeChars

    End Function

    ''' <summary>
    ''' An unknown key gives "".
    ''' </summary>
    Public Function ConfigKey2DisplayString(configKey As String) As String
        ' Does the reverse of DisplayString2ConfigKey. Keys 4 and 5 get fixed, non-localized
        ' names. If two key values were equal, the first matching Case would win.
        Select Case configKey
            Case REG().ConfigKeyValue1
                ConfigKey2DisplayString = LAN.ResString(34, ILang.ResStringType.RSConstants) '"Standaard"
            Case REG().ConfigKeyValue3
                ConfigKey2DisplayString = LAN.ResString(35, ILang.ResStringType.RSConstants) '"Windows Verkenner"
            Case REG().ConfigKeyValue2
                ConfigKey2DisplayString = LAN.ResString(36, ILang.ResStringType.RSConstants) '"Classificeer"
            Case REG().ConfigKeyValue4
                ConfigKey2DisplayString = "MailToFile Smart"
            Case REG().ConfigKeyValue5
                ConfigKey2DisplayString = "MailToFile Sharepoint"
            Case Else
                ConfigKey2DisplayString = ""
        End Select

    End Function
End Module
