' Gathers the settings, license level and mail details that a save dialog needs and writes them
' into an FCMeta record (its FCInput and FCCommon parts), copying many of the values onto the
' M2F_Mail wrapper of the mail being saved. Collect is the entry point. It reads LanReg.REG and
' registry/INI values, uses MovedOrDeleted to decide whether the parent mail is still usable, and
' proposes folders from the root settings and the previous save location. The other functions
' resolve single mode-based settings (either a stored value or a match against a second mode
' value), build the form title, and locate or create the shortcut, temporary and saved-files
' folders. GetTmpSavedir and GetSavedFilesDir cache a non-empty result in module fields, so later
' calls return it without touching the disk again.
Imports System.IO
Imports AlriTo.M2FRoutines
Imports MailToFileProps
Imports AlriTo.mcInterface

Module M2FMetaCollect
    ''' <summary>
    ''' Cache for GetTmpSavedir. An empty string means the folder has not been resolved yet or was
    ''' found unusable, and in that case the next call resolves it again.
    ''' </summary>
    Private m_TempDir As String = ""

    ''' <summary>
    ''' Meta and m2f are filled in place. m2fParent is ByRef and is set to Nothing when the parent
    ''' has been moved or deleted, so the caller loses its reference too. A null Selectie means a
    ''' single mail; otherwise its first item is used to find the previous folder. Every step
    ''' appends a letter to flow, and uppercase letters mark a caught exception, so the trace logged
    ''' in Finally shows which branches ran.
    ''' </summary>
    Public Sub Collect(ByRef Meta As FCMeta, ByRef Selectie As Object, ByRef m2f As M2F_Mail, ByRef m2fParent As M2F_Mail, ByRef ItemSendingStatus As M2FMain.SendStatus)

        Dim InternalDir As String, Prev As String
        Dim Merkel As Boolean

        ' functionname and flow are combined in the Finally block into one exit log entry, for
        ' example "Collect (abcdfhkln...)".
        Const functionname As String = "Collect"
        Dim flow As String = "a"

        Try

            PublicValues.LogMethod(functionname, True)

            ' Merkel is True when there is no parent, or when the parent is gone or can't be
            ' checked (MovedOrDeleted returns True on error). Later branches treat the parent as
            ' absent in that case.
            Merkel = IIf(m2fParent IsNot Nothing, MovedOrDeleted(m2fParent), True)
            flow &= "b"

            ' Every status except NotSending counts as sending. The flag is set on both Meta and
            ' the wrapper so the two stay consistent.
            Meta.ItemSending = (ItemSendingStatus <> M2FMain.SendStatus.NotSending)
            If m2f IsNot Nothing Then
                m2f.ItemSending = (ItemSendingStatus <> M2FMain.SendStatus.NotSending)
            End If

            PublicValues.LogValue("m2f Is Nothing", (m2f Is Nothing).ToString)

            ' Only logs whether the settings object is available. Exceptions are swallowed so that
            ' a logging failure doesn't stop the collection; a missing REG will still fail later,
            ' inside the outer Try.
            Try
                PublicValues.LogValue("REG() Is Nothing", (LanReg.REG() Is Nothing).ToString)
                If LanReg.REG() Is Nothing Then
                    PublicValues.LogError("REG", LanReg.LastError)
                End If
            Catch ex As Exception
            End Try

            With Meta.FCInput
                flow &= "c"
                ' For license levels that MakeFormTitle does not handle (No and Trial), the title
                ' is the bare prefix followed by a space.
                .FormTitl = "MailToFile " & MakeFormTitle()
                If m2f IsNot Nothing Then
                    m2f.FormTitle = "MailToFile " & MakeFormTitle()
                End If

                If m2fParent IsNot Nothing Then
                    flow &= "d"
                    ' Clearing the ByRef parent here makes every later "m2fParent IsNot Nothing"
                    ' test false for a moved or deleted parent, including the subject and
                    ' name-format branches.
                    If Merkel Then m2fParent = Nothing

                    .ShowReFw = Not (m2fParent Is Nothing Or Merkel)
                    If m2fParent IsNot Nothing Then
                        flow &= "e"
                        If m2fParent.IsMsgFile Then
                            .ShowReFw = False
                        End If
                    End If
                    flow &= "0"
                Else
                    If m2f IsNot Nothing Then
                        flow &= "f"
                    End If
                End If

                ' Kept in its own Try so that a failure only marks "G" and the remaining input
                ' flags are still set.
                Try
                    .ShowAtt = LanReg.REG.ShowAtt
                Catch ex As Exception
                    flow &= "G"
                End Try

                ' A null selection means one mail is being handled; with a selection, OneMail is
                ' False.
                .OneMail = (Selectie Is Nothing)
                If m2f IsNot Nothing Then
                    flow &= "h"
                    m2f.OneMail = (Selectie Is Nothing)
                    m2f.UseSimpleSave = PublicValues.UseSimpleSave
                    m2f.UseEasy = PublicValues.UseEasyVersie
                End If
                .UseSS = PublicValues.UseSimpleSave
                .UseFull = PublicValues.UseFull
                .UseEasy = PublicValues.UseEasyVersie
                .UseSmart = PublicValues.UseSmartVersie
                .UseSharepoint = PublicValues.UseSharepointVersie

                flow &= "k"


                ' One Try covers all title-delete settings. If any read throws, the rest are
                ' skipped and only "M" is recorded.
                Try
                    If m2f IsNot Nothing Then m2f.UseFSDlg = LanReg.REG.SSFileOpenDialog

                    .UseFSDlg = LanReg.REG.SSFileOpenDialog
                    If m2f IsNot Nothing Then
                        flow &= "l"
                        ' The same two keys are read separately for the wrapper and for FCInput,
                        ' with defaults "False" and "" when the key is absent.
                        m2f.TitleDeleteSubdir = BasicFunctions.StringToBoolean(LanReg.REG.RegINIValue(IReg.RegKey.Settings, "TitleDeleteSubdir", "False"))
                        m2f.TitleDeleteText = LanReg.REG.RegINIValue(IReg.RegKey.Settings, "TitleDeleteText", "")
                    End If
                    .TDelSubdir = BasicFunctions.StringToBoolean(LanReg.REG.RegINIValue(IReg.RegKey.Settings, "TitleDeleteSubdir", "False"))
                    .TDelText = LanReg.REG.RegINIValue(IReg.RegKey.Settings, "TitleDeleteText", "")
                    .TDelMinLen = PublicValues.pTitleMinLength
                    ' Keeps the minimum title length at least 1. For example, a pTitleMinLength of
                    ' 0 or -5 becomes 1.
                    If .TDelMinLen < 1 Then .TDelMinLen = 1

                Catch ex As Exception
                    flow &= "M"
                End Try

            End With

            With Meta.FCCommon

                flow &= "n"
                ' "-1" is used as the not-found default so that a missing key can be told apart
                ' from a stored value. It is then mapped to an empty initial choice.
                Dim InitCorr As String = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Dir2Connection", "-1", Nothing)
                If InitCorr = "-1" Then InitCorr = ""

                ' The correspondent proposal comes from the parent when a usable one exists,
                ' otherwise from the mail itself. The same rule is used for MapKlPr below.
                If m2fParent Is Nothing Then
                    flow &= "p"
                    .MapCorr = EmailBewerkingen.VoorstelDomein(m2f, LanReg.REG.RootCorr, InitCorr)
                Else
                    flow &= "o"
                    .MapCorr = EmailBewerkingen.VoorstelDomein(m2fParent, LanReg.REG.RootCorr, InitCorr)
                End If

                ' Unlike MapCorr and MapKlPr, the folder map takes the configured root directly,
                ' with no proposal step.
                .MapFldr = LanReg.REG.RootFldr

                Dim InitKlantprospect As String = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Dir1Connection", "-1", Nothing)
                If InitKlantprospect = "-1" Then InitKlantprospect = ""

                If m2fParent Is Nothing Then
                    flow &= "r"
                    .MapKlPr = EmailBewerkingen.VoorstelDomein(m2f, LanReg.REG.RootKlPr, InitKlantprospect)
                Else
                    flow &= "q"
                    .MapKlPr = EmailBewerkingen.VoorstelDomein(m2fParent, LanReg.REG.RootKlPr, InitKlantprospect)
                End If

                If m2f IsNot Nothing Then
                    Try
                        flow &= "s"
                        m2f.RootDirectory1 = LanReg.REG.RootKlPr
                        m2f.RootDirectory2 = LanReg.REG.RootCorr
                        m2f.RootDirectory3 = LanReg.REG.RootFldr
                    Catch ex As Exception
                        flow &= "T"
                    End Try
                End If

                ' DftSendTo and FirstFixedDisk are computed once as fallbacks for all three roots.
                ' Each root is tried in order: configured value, then send directory, then first
                ' fixed drive.
                Try
                    Dim DftSendTo As String = MailToFilePad.GetSendDirValue()
                    Dim FirstFixedDisk As String = FileSystemManipulation.FirstFixedDrive

                    ' A configured root is accepted when its resolved form starts with an existing
                    ' three-character drive root. For example, "D:\Archive" resolves and "D:\" is
                    ' checked; if drive D: is absent, the send directory or first fixed drive is
                    ' used. A resolved path shorter than three characters makes Substring throw,
                    ' and the catch records "V".
                    If LanReg.REG.RootCorr.Length >= 3 AndAlso Directory.Exists(ResolvePath(LanReg.REG.RootCorr).Substring(0, 3)) Then
                        .RootCorr = LanReg.REG.RootCorr
                    ElseIf Directory.Exists(DftSendTo) Then
                        .RootCorr = DftSendTo
                    Else
                        .RootCorr = FirstFixedDisk
                    End If

                    If LanReg.REG.RootKlPr.Length >= 3 AndAlso Directory.Exists(ResolvePath(LanReg.REG.RootKlPr).Substring(0, 3)) Then
                        .RootKlPr = LanReg.REG.RootKlPr
                    ElseIf Directory.Exists(DftSendTo) Then
                        .RootKlPr = DftSendTo
                    Else
                        .RootKlPr = FirstFixedDisk
                    End If

                    ' A root starting with "https" is taken as is, because a web location has no
                    ' drive root to check on disk.
                    If LanReg.REG.RootFldr.StartsWith("https") Then
                        .RootFldr = LanReg.REG.RootFldr
                    ElseIf LanReg.REG.RootFldr.Length >= 3 AndAlso Directory.Exists(ResolvePath(LanReg.REG.RootFldr).Substring(0, 3)) Then
                        .RootFldr = LanReg.REG.RootFldr
                    ElseIf Directory.Exists(DftSendTo) Then
                        .RootFldr = DftSendTo
                    Else
                        .RootFldr = FirstFixedDisk
                    End If

                    flow &= "u"
                Catch ex As Exception
                    flow &= "V"
                End Try

                PublicValues.LogValue(".RootKlPr (radiobtn1)", .RootKlPr)
                PublicValues.LogValue(".RootCorr (radiobtn2)", .RootCorr)
                PublicValues.LogValue(".RootFldr (radiobtn4)", .RootFldr)
                PublicValues.LogValue(".RootPrev", .RootPrev)
                PublicValues.LogValue("Selectie Is Nothing", BasicFunctions.BooleanToString(Selectie Is Nothing))

                ' With a single mail, RootPrev is looked for in the subject marker, then the
                ' archive user property, then the previous-folder lookup. With a selection, only
                ' the first selected mail is examined.
                If Selectie Is Nothing Then
                    flow &= "w"

                    ' The subject marker is searched first with " >]" and then with a non-breaking
                    ' space (Chr(160)) before ">]", so both spacing variants are found.
                    If INIRegistryLib.M2FRegSetting("AddInternalDirToSubject", False) Then
                        If m2f IsNot Nothing Then
                            InternalDir = StringManipulations.GetFromNew(m2f.MySubject(True), " >]")
                            If InternalDir = "" Then
                                InternalDir = StringManipulations.GetFromNew(m2f.MySubject(True), Chr(160) & ">]")
                            End If
                            m2f.RootPrevious = InternalDir
                            .RootPrev = InternalDir
                        End If

                        ' Like "" matches only an empty string, so the parent's subject is
                        ' consulted only when the mail's own subject gave nothing.
                        If .RootPrev Like "" Then
                            If m2fParent IsNot Nothing Then
                                .RootPrev = StringManipulations.GetFromNew(m2fParent.MySubject(True), " >]")
                                If .RootPrev = "" Then
                                    .RootPrev = StringManipulations.GetFromNew(m2fParent.MySubject(True), Chr(160) & ">]")
                                End If
                            End If
                        End If
                    End If


                    If .RootPrev = "" Then
                        flow &= "x"
                        If INIRegistryLib.M2FRegSetting("AddDirToColumn", False) Then
                            flow &= "y"

                            ' The parent's archive property is preferred over the mail's own when
                            ' it is present.
                            If .RootPrev = "" AndAlso m2fParent IsNot Nothing AndAlso m2fParent.UserProperties.Find(UserProp_ArchOK) IsNot Nothing Then
                                Dim cArch As String = m2fParent.UserProperties(UserProp_ArchOK).Value
                                ' The stored value is used from its thirteenth character on. A
                                ' 20-character value yields its last 8 characters, and values of
                                ' 12 characters or fewer leave RootPrev empty.
                                If Len(cArch) > 12 Then
                                    .RootPrev = Mid(cArch, 13)
                                End If
                            End If

                            If .RootPrev = "" Then
                                ' When pMerkel is set, the previous folder comes from GetPrevious
                                ' instead of the archive user property. In both branches the
                                ' wrapper's RootPrevious is kept equal to RootPrev.
                                If PublicValues.pMerkel AndAlso m2f IsNot Nothing Then
                                    .RootPrev = EmailBewerkingen.GetPrevious(m2f)
                                    m2f.RootPrevious = .RootPrev
                                ElseIf m2f IsNot Nothing Then
                                    If m2f.UserProperties.Find(UserProp_ArchOK) IsNot Nothing Then
                                        Dim cArch As String = m2f.UserProperties(UserProp_ArchOK).Value
                                        If Len(cArch) > 12 Then
                                            .RootPrev = Mid(cArch, 13)
                                        End If
                                    End If
                                    m2f.RootPrevious = .RootPrev
                                End If
                            End If

                        End If
                    End If

                Else

                    Try
                        Dim x As New M2F_Mail
                        ' Selectie is late-bound and its items are 1-based, so item(1) is the
                        ' first selected mail. RootPrev is only set when Make succeeds; a failure
                        ' is logged and RootPrev stays empty.
                        If x.Make(Selectie.item(1), False, False, "") Then
                            .RootPrev = EmailBewerkingen.GetPrevious(x)
                        End If
                        x = Nothing
                    Catch ex As Exception
                        PublicValues.LogError(ex.Message, functionname & " > FirstMail")
                    End Try
                End If

                If .RootPrev = "" Then
                    flow &= "z"

                    ' Both settings must be on. The non-short-circuit And reads both of them
                    ' regardless.
                    If INIRegistryLib.M2FRegSetting("AddInternalDirToSubject", False) And _
                            INIRegistryLib.M2FRegSetting("AddDirToColumn", False) Then

                        If (m2fParent IsNot Nothing) AndAlso EmailBewerkingen.InternalMail(m2f, True) Then
                            Prev = EmailBewerkingen.GetPrevious(m2fParent)
                            If Not Prev Like "" Then
                                .RootPrev = Prev
                                flow &= "1"
                            End If
                        End If

                    End If
                End If

                If .RootPrev = "" Then
                    ' Runs only when the wrapper has no previous folder yet. If the parent is an
                    ' internal mail, the mail's own history is used; otherwise the parent's
                    ' history is used. Without a parent, the mail is used.
                    If (m2f IsNot Nothing) AndAlso (m2f.RootPrevious = "") Then
                        If m2fParent IsNot Nothing Then
                            If EmailBewerkingen.InternalMail(m2fParent, False) Then
                                m2f.RootPrevious = EmailBewerkingen.GetPrevious(m2f)
                            Else
                                m2f.RootPrevious = EmailBewerkingen.GetPrevious(m2fParent)
                            End If
                        Else
                            m2f.RootPrevious = EmailBewerkingen.GetPrevious(m2f)
                        End If
                        flow &= "2"
                        ' GoodPath is applied before copying, so that RootPrev and the wrapper
                        ' hold the same path form.
                        m2f.RootPrevious = GoodPath(m2f.RootPrevious, False, "\")
                        PublicValues.LogValue("m2f.RootPrevious", m2f.RootPrevious)

                        .RootPrev = m2f.RootPrevious
                    End If
                End If

                ' This block fills wrapper-specific options and is skipped for a null mail.
                ' FCCommon values that don't need the wrapper are set after it.
                If m2f IsNot Nothing Then
                    flow &= "3"

                    Try
                        m2f.MidDirectory1 = LanReg.REG.MidDirKlValue
                        m2f.MidDirectory2 = LanReg.REG.MidDirCrValue
                        flow &= "4"
                    Catch ex As Exception
                        flow &= "Z"
                    End Try

                    ' These two values are derived again after this block, so FCCommon gets them
                    ' even when m2f is Nothing.
                    .SaveInOL = Conversions.LongToBool(GetSaveInOLValue())
                    .SaveInOLParent = Conversions.LongToBool(SaveInOLParentValue())

                    ' Smart and Sharepoint licenses never save the parent as a message. For other
                    ' levels SaveOrigValue decides, and a SaveParent setting of False (default
                    ' True) overrides it. SaveOrigValue can clear m2fParent through its ByRef
                    ' parameter if it fails.
                    If MailToFileLicense(False) = M2FKeyLevels.M2F_Smart_kl Or MailToFileLicense(False) = M2FKeyLevels.M2F_Sharepoint_kl Then
                        m2f.SaveAsMsgParent = False
                    Else
                        m2f.SaveAsMsgParent = SaveOrigValue(m2fParent)
                        If Not INIRegistryLib.M2FRegSetting("SaveParent", True) Then
                            m2f.SaveAsMsgParent = False
                        End If
                    End If
                    flow &= "5"
                    m2f.SaveAsMsgMail = Conversions.IntToBool(1)
                    m2f.IsDemo = MailToFileLicense(False) = M2FKeyLevels.M2F_Demo_kl
                    m2f.IsEasy = MailToFileLicense(False) = M2FKeyLevels.M2F_Easy_kl
                    m2f.IsFull = MailToFileLicense(False) = M2FKeyLevels.M2F_Full_kl

                    m2f.SaveMailAtts = GetSaveAttValue()

                    ' When the parent-attachment mode equals its default, the parent follows the
                    ' mail's attachment setting; otherwise it uses its own resolved value.
                    If (LanReg.REG.SaveParentAtts Like LanReg.REG.SaveParentAttsValueDefault) Then
                        m2f.SaveAttsParent = GetSaveAttValue()
                    Else
                        m2f.SaveAttsParent = SaveAttParentValue()
                    End If

                    m2f.Sub2Directory1 = ""

                    flow &= "6"

                    ' The subject is stripped of both marker spellings, the bare ">]" and the
                    ' reference token, then cut to MaxSubLength. Left$ returns shorter strings
                    ' unchanged.
                    .OndwMail = m2f.MySubject(True)
                    .OndwMail = StringManipulations.RemoveFromNew(.OndwMail, " >]")
                    .OndwMail = StringManipulations.RemoveFromNew(.OndwMail, Chr(160) & ">]")
                    .OndwMail = StringManipulations.RemoveFromNew(.OndwMail, ">]")
                    .OndwMail = StringManipulations.RemoveFromNew(.OndwMail, GetRefToken())
                    .OndwMail = Left$(.OndwMail, LanReg.REG.MaxSubLength)

                    If Not Meta.FCInput.ShowReFw Then
                        .OndwParent = ""
                    Else
                        .OndwParent = Left$(EmailBewerkingen.GetSubject(m2fParent), LanReg.REG.MaxSubLength)
                    End If

                    m2f.Sub1Directory1 = ""

                    m2f.FavoritesDirectory = GetShortcutFolder()
                    m2f.DefaultFavDirectory = LanReg.REG.ShortcutFolderValueDefault

                    ' Only Full license levels keep the reply/forward option on the wrapper.
                    If Not m2f.IsFull Then
                        m2f.ShowReFw = False
                    End If

                    If m2f.UseEasy Or m2f.UseSimpleSave Then
                        m2f.UseDirectory1 = False
                        m2f.UseDirectory2 = False
                        m2f.UseDirectory3 = True
                    Else
                        m2f.UseDirectory1 = True
                        m2f.UseDirectory2 = False
                        m2f.UseDirectory3 = False
                    End If

                    .InitRadio = LanReg.REG.InitialSelection

                    m2f.AttsDiffPath = INIRegistryLib.M2FRegSetting("AttachmentFolders", False)
                    .NameMailChange = INIRegistryLib.M2FRegSetting("ChangeNames", False)
                    m2f.ChangeName = .NameMailChange

                    ' With pMerkel, file names are built from the mail's format functions. Without
                    ' a usable parent, an outgoing mail (isUitMail) gets the To format and any
                    ' other mail the From format. With a live parent, the mail gets the To format
                    ' and the parent the From format.
                    If PublicValues.pMerkel Then
                        flow &= "7"

                        ' Or evaluates both sides, but MovedOrDeleted returns True for Nothing, so
                        ' the result is the same as a short-circuit test.
                        If (m2fParent Is Nothing) Or MovedOrDeleted(m2fParent) Then
                            flow &= "a"
                            If isUitMail(m2f, False) Then
                                flow &= "b"
                                m2f.NameMailNew = SaveProcedures.GetToFormat(m2f)
                                .NameMailNew = m2f.NameMailNew
                            Else
                                flow &= "c"
                                m2f.NameMailNew = SaveProcedures.GetFromFormat(m2f)
                                .NameMailNew = m2f.NameMailNew
                            End If
                        Else
                            flow &= "d"
                            m2f.NameMailNew = SaveProcedures.GetToFormat(m2f)
                            m2f.NameParentNew = SaveProcedures.GetFromFormat(m2fParent)

                            .NameMailNew = m2f.NameMailNew
                            .NameParentNew = m2f.NameParentNew
                        End If
                    End If

                End If

                ' Last fallback when every earlier source left RootPrev empty. GoodPath runs
                ' afterwards regardless, so an empty value is passed through it as well.
                If .RootPrev = "" Then
                    If m2f IsNot Nothing Then
                        .RootPrev = EmailBewerkingen.GetPrevious(m2f)
                    End If
                    flow &= "9"
                End If
                .RootPrev = GoodPath(.RootPrev, False, "\")
                PublicValues.LogValue(".RootPrev", .RootPrev)
                PublicValues.LogValue(".MapKlPr [1]", .MapKlPr)
                PublicValues.LogValue(".MapCorr [1]", .MapCorr)

                ' Derives the first folder level under a root from the previous path,
                ' case-insensitively. For example, RootKlPr "D:\Clients" and RootPrev
                ' "D:\Clients\ClientA\Orders" give "\ClientA\Orders", then "ClientA\Orders", then
                ' "ClientA". Existing MapKlPr or MapCorr proposals are not replaced.
                If .RootPrev <> "" Then
                    If .MapKlPr = "" Then
                        If .RootPrev.ToLower.StartsWith(.RootKlPr.ToLower) Then
                            .MapKlPr = .RootPrev.Substring(.RootKlPr.Length)
                            If .MapKlPr <> "" Then
                                If .MapKlPr.StartsWith("\") Then
                                    .MapKlPr = .MapKlPr.Substring(1)
                                End If
                                If .MapKlPr.Contains("\") Then
                                    .MapKlPr = .MapKlPr.Substring(0, .MapKlPr.IndexOf("\"))
                                End If
                            End If
                        End If
                        PublicValues.LogValue(".MapKlPr [2]", .MapKlPr)
                    End If
                    If .MapCorr = "" Then
                        If .RootPrev.ToLower.StartsWith(.RootCorr.ToLower) Then
                            .MapCorr = .RootPrev.Substring(.RootCorr.Length)
                            If .MapCorr <> "" Then
                                If .MapCorr.StartsWith("\") Then
                                    .MapCorr = .MapCorr.Substring(1)
                                End If
                                If .MapCorr.Contains("\") Then
                                    .MapCorr = .MapCorr.Substring(0, .MapCorr.IndexOf("\"))
                                End If
                            End If
                        End If
                        PublicValues.LogValue(".MapCorr [2]", .MapCorr)
                    End If
                End If

                .MidDirKl = LanReg.REG.MidDirKlValue
                .MidDirCr = LanReg.REG.MidDirCrValue

                ' Set here independently of m2f, so the FCCommon value exists even without a
                ' wrapper.
                .SaveInOL = Conversions.LongToBool(GetSaveInOLValue())
                .SaveInOLParent = Conversions.LongToBool(SaveInOLParentValue())

                ' StrComp without a compare method uses binary comparison, so the ConfigKeyValue2
                ' match is case-sensitive here, unlike in MakeFormTitle. Any of the three
                ' conditions turns off saving the parent.
                If (MailToFileLicense(False) = M2FKeyLevels.M2F_Smart_kl) Or (MailToFileLicense(False) = M2FKeyLevels.M2F_Sharepoint_kl) Or StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue2) = 0 Then
                    .SaveParent = False

                Else
                    ' Without a wrapper, SaveParent keeps whatever value it had, except that the
                    ' setting check below can still force False.
                    If m2f IsNot Nothing Then
                        .SaveParent = SaveOrigValue(m2fParent)
                    End If

                    If Not INIRegistryLib.M2FRegSetting("SaveParent", True) Then
                        .SaveParent = False
                    End If
                End If

                .ShowPrintOption = True

                ' The two branches read through different accessors and use different PrintParent
                ' defaults: "True" when pMerkel is set, "False" otherwise.
                If PublicValues.pMerkel Then
                    .PrintMail = BasicFunctions.StringToBoolean(INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "PrintMail", "False", Nothing))
                    .PrintParent = BasicFunctions.StringToBoolean(INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "PrintParent", "True", Nothing))
                Else
                    .PrintMail = BasicFunctions.StringToBoolean(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "PrintMail", "False"))
                    .PrintParent = BasicFunctions.StringToBoolean(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "PrintParent", "False"))
                End If

                .IsDemo = (MailToFileLicense(False) = M2FKeyLevels.M2F_Demo_kl)
                .IsEasy = (MailToFileLicense(False) = M2FKeyLevels.M2F_Easy_kl)

                ' The mail itself is saved (SaveMailItem), as m2f.SaveAsMsgMail says; the dialog may turn it off.
                .SaveMail = True
                .SaveAtt = GetSaveAttValue()
                If (LanReg.REG.SaveParentAtts Like LanReg.REG.SaveParentAttsValueDefault) Then
                    .SaveAttParent = GetSaveAttValue()
                Else
                    .SaveAttParent = SaveAttParentValue()
                End If
                .SubCorr = ""
                ' Replaces the stripped and truncated subject computed in the wrapper block with
                ' GetSubject's result.
                If m2f IsNot Nothing Then .OndwMail = EmailBewerkingen.GetSubject(m2f)
                If Not Meta.FCInput.ShowReFw Then
                    .OndwParent = ""
                Else
                    If m2fParent IsNot Nothing Then .OndwParent = EmailBewerkingen.GetSubject(m2fParent)
                End If
                .SubKlPr = ""

                .FavDir = GetShortcutFolder()
                .FavDefault = LanReg.REG.ShortcutFolderValueDefault

                ' Reply/forward is hidden when both the Easy mode flag and the Easy license level
                ' apply.
                If Meta.FCInput.UseEasy And .IsEasy Then
                    Meta.FCInput.ShowReFw = False
                End If

                If Meta.FCInput.UseEasy Or Meta.FCInput.UseSS Then
                    .UseKlPr = False
                    .UseCorr = False
                    .UseFldr = True
                Else
                    .UseKlPr = True
                    .UseCorr = False
                    .UseFldr = False
                End If

                .InitRadio = LanReg.REG.InitialSelection

                .AttFolders = INIRegistryLib.M2FRegSetting("AttachmentFolders", False)
            End With

        Catch ex As Exception
            ' Values assigned before the exception remain in Meta, so the caller may receive a
            ' partly filled record.
            PublicValues.LogError(ex.Message, "")
        Finally
            PublicValues.LogMethod(functionname & " (" & flow & ")", False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True for a null mail, a mail with no parent folder, a mail in the Deleted Items
    ''' folder of its original store, or any exception. False means the mail is still in place and
    ''' usable as a parent.
    ''' </summary>
    Public Function MovedOrDeleted(ByRef SomeMail As M2F_Mail) As Boolean

        Try

            If SomeMail Is Nothing Then
                Return True
            End If

            If SomeMail.oRDOMail.Parent Is Nothing Then
                Return True
            End If

            ' The reference test catches the same folder object. The EntryID test below catches a
            ' different wrapper object for the same folder.
            If SomeMail.oRDOMail.Parent Is FolderManipulation.GetMAPIDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDeletedItems, SomeMail.StoreIDOriginal, True) Then
                Return True
            End If

            If SomeMail.oRDOMail.Parent.EntryID = FolderManipulation.GetMAPIDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDeletedItems, SomeMail.StoreIDOriginal, True).EntryID Then
                Return True
            End If

            Return False

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "MovedOrDeleted")
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Chooses the title suffix from the license level and, for Easy and Smart levels, from
    ''' ConfigKey compared case-insensitively. The No and Trial cases are empty, so they fall
    ''' through to the empty return, as do levels that are not listed. Several titles add a
    ''' localized caption (resource 153) in parentheses.
    ''' </summary>
    Private Function MakeFormTitle() As String

        Select Case MailToFileLicense(False)
            Case M2FKeyLevels.M2F_No_kl
            Case M2FKeyLevels.M2F_Trial_kl
            Case M2FKeyLevels.M2F_Easy_kl
                If (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue1, CompareMethod.Text) = 0) Then
                    Return "Full (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                ElseIf (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue3, CompareMethod.Text) = 0) Then
                    Return "Easy"
                ElseIf (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue4, CompareMethod.Text) = 0) Then
                    Return "Smart (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                ElseIf (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue5, CompareMethod.Text) = 0) Then
                    Return "Sharepoint (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                Else
                    Return "Easy"
                End If
            Case M2FKeyLevels.M2F_Smart_kl
                If (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue1, CompareMethod.Text) = 0) Then
                    Return "Full (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                ElseIf (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue3, CompareMethod.Text) = 0) Then
                    Return "Easy (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                ElseIf (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue4, CompareMethod.Text) = 0) Then
                    Return "Smart (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                ElseIf (StrComp(LanReg.REG.ConfigKey, LanReg.REG.ConfigKeyValue5, CompareMethod.Text) = 0) Then
                    Return "Sharepoint (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
                Else
                    Return "SaveAs"
                End If
            Case M2FKeyLevels.M2F_Demo_kl
                Return "Demo (" & LanReg.LAN().ResString(153, ILang.ResStringType.RSCaptions, Nothing) & ")"
            Case M2FKeyLevels.M2F_Full_kl
                Return "Full"
        End Select

        Return ""

    End Function

    ''' <summary>
    ''' Reads Key from the SETTINGS section of the company settings, passing pDefault through for
    ''' when it is absent.
    ''' </summary>
    Public Function GetINISettingValue(ByRef Key As String, Optional ByRef pDefault As String = "") As String

        Return LanReg.REG.GetCompanySetting("MailToFile", "SETTINGS", Key, pDefault)

    End Function

    ''' <summary>
    ''' Same lookup as GetINISettingValue, but in the DEBUG section.
    ''' </summary>
    Public Function GetINIDebugValue(ByRef Key As String, Optional ByRef pDefault As String = "") As String

        Return LanReg.REG.GetCompanySetting("MailToFile", "DEBUG", Key, pDefault)

    End Function

    ''' <summary>
    ''' Reports a config-key change once: the flag is cleared on reading, so a second call returns
    ''' False until the flag is set again.
    ''' </summary>
    Private Function ReloadMIScreen() As Boolean
        If LanReg.REG.ConfigKeyChanged Then
            LanReg.REG.ConfigKeyChanged = False
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' If Behouden matches BehoudenValue1, the stored BewaarInOutlook value is returned. Otherwise
    ''' the result is BoolToInt of whether Behouden matches BehoudenValue2. Like does pattern
    ''' matching, so wildcard characters in the mode values take effect.
    ''' </summary>
    Friend Function GetSaveInOLValue() As Integer
        Try
            If LanReg.REG.Behouden Like LanReg.REG.BehoudenValue1 Then
                Return LanReg.REG.BewaarInOutlook
            Else
                Return Conversions.BoolToInt(LanReg.REG.Behouden Like LanReg.REG.BehoudenValue2)
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetSaveInOLValue")
            Return LanReg.REG.BehoudenValue2
        End Try

    End Function
    ''' <summary>
    ''' The value is stored only in the BehoudenValue1 mode. In other modes the result comes from
    ''' the mode itself and the call has no effect.
    ''' </summary>
    Friend Sub SetSaveInOLValue(ByVal SetValue As Integer)
        Try
            If LanReg.REG.Behouden Like LanReg.REG.BehoudenValue1 Then
                LanReg.REG.BewaarInOutlook = SetValue
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "SetSaveInOLValue")
        End Try
    End Sub

    ''' <summary>
    ''' Same scheme as GetSaveInOLValue: a stored SaveAtt in mode value 1, otherwise whether the
    ''' mode equals value 2. Errors give False.
    ''' </summary>
    Friend Function GetSaveAttValue() As Boolean
        Try
            If LanReg.REG.AttachmentsOpslaan Like LanReg.REG.AttachmentsOpslaanValue1 Then
                Return LanReg.REG.SaveAtt
            Else
                Return LanReg.REG.AttachmentsOpslaan = LanReg.REG.AttachmentsOpslaanValue2
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetSaveAttValue")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Persists only in mode value 1. This check uses = rather than the Like used by
    ''' GetSaveAttValue.
    ''' </summary>
    Friend Sub SetSaveAttValue(ByVal SetValue As Boolean)
        Try
            If LanReg.REG.AttachmentsOpslaan = LanReg.REG.AttachmentsOpslaanValue1 Then
                LanReg.REG.SaveAtt = SetValue
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "SetSaveAttValue")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the parent's keep-in-mail-store value in three steps. If the mode matches its
    ''' default, the mail's own GetSaveInOLValue is reused. If it matches value 1, the stored
    ''' BewaarParentInOutlook is returned. Otherwise a match against value 2 is converted with
    ''' BoolToInt. On error the result is BoolToInt(False). The flow letters show which step
    ''' answered.
    ''' </summary>
    Public Function SaveInOLParentValue() As Integer
        Dim flow As String = "a"
        Dim BehoudValue As String
        Dim BehoudDefault As String

        Try
            PublicValues.LogMethod("TIJDELIJK " & "SaveInOLParentValue", True)

            BehoudValue = LanReg.REG.BehoudParent
            BehoudDefault = LanReg.REG.BehoudParentValueDefault

            flow &= "b"
            PublicValues.LogValue("REG.BehoudParent", BehoudValue)
            PublicValues.LogValue("REG.BehoudParentValueDefault", BehoudDefault)

            If (BehoudValue Like BehoudDefault) Then
                flow &= "c"
                Dim cReturn As Integer = GetSaveInOLValue()
                PublicValues.LogValue("GetSaveInOLValue()", cReturn.ToString)
                PublicValues.LogMessage("Return value = " & cReturn.ToString, CLogger.LogCommandType.StandardLog_Command)
                flow &= "d"
                Return cReturn
            End If

            flow &= "d"

            Dim waarde1 As String = LanReg.REG.BehoudParentValue1
            Dim waarde2 As String = LanReg.REG.BehoudParentValue2
            Dim LeenWaarde As Integer = LanReg.REG.BewaarParentInOutlook

            PublicValues.LogValue("REG.BehoudParentValue1", waarde1)
            PublicValues.LogValue("REG.BehoudParentValue2", waarde2)
            PublicValues.LogValue("REG.BewaarParentInOutlook", LeenWaarde.ToString)

            If LanReg.REG.BehoudParent Like waarde1 Then
                flow &= "e"
                PublicValues.LogMessage("Return value = " & LeenWaarde.ToString, CLogger.LogCommandType.StandardLog_Command)
                Return LeenWaarde
            End If

            flow &= "f"
            Dim xx As Boolean = LanReg.REG.BehoudParent Like waarde2
            Dim x As Boolean = Conversions.BoolToInt(xx)
            PublicValues.LogMessage("Return value = 'REG.BehoudParent Like REG.BehoudParentValue2' = " & x.ToString, CLogger.LogCommandType.StandardLog_Command)
            Return Conversions.BoolToInt(x)

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "TIJDELIJK " & "SaveInOLParentValue")
            Dim xx As Boolean = False
            Return Conversions.BoolToInt(xx)
        Finally
            PublicValues.LogMethod("TIJDELIJK " & "SaveInOLParentValue" & " (" & flow & ")", False)
        End Try
    End Function
    ''' <summary>
    ''' Unlike SaveInOLParentValue there is no default branch here; callers check
    ''' SaveParentAttsValueDefault themselves before calling.
    ''' </summary>
    Public Function SaveAttParentValue() As Boolean
        If LanReg.REG.SaveParentAtts Like LanReg.REG.SaveParentAttsValue1 Then
            Return LanReg.REG.SaveAttParent
        End If

        Return (LanReg.REG.SaveParentAtts Like LanReg.REG.SaveParentAttsValue2)

    End Function
    ''' <summary>
    ''' Each check returns False in turn: no parent, parent moved or deleted, known sender domain,
    ''' existing stored info. Only then does the ReFw mode decide: the stored BewaarReFw in value-1
    ''' mode, otherwise a match against value 2. On an exception the ByRef parent is set to Nothing,
    ''' which clears the caller's variable.
    ''' </summary>
    Private Function SaveOrigValue(ByRef parent As M2F_Mail) As Boolean
        Dim flow As String = ""
        Try
            If parent Is Nothing Then Return False
            flow &= "a"

            If MovedOrDeleted(parent) Then Return False

            flow &= "b"
            If parent.SenderDomainKnown Then Return False

            flow &= "c"
            If existsM2FInfo(parent) Then Return False

            flow &= "d"
            If LanReg.REG.ReFw Like LanReg.REG.ReFwValue1 Then
                Return Conversions.LongToBool(LanReg.REG.BewaarReFw)
            End If

            flow &= "e"
            Return (LanReg.REG.ReFw Like LanReg.REG.ReFwValue2)

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "SaveOrigValue")
            parent = Nothing
            Return False
        Finally
            PublicValues.LogValue("SaveOrigValue flow", flow)
        End Try
    End Function

#Region "MetaCollect screen variables"
    ''' <summary>
    ''' Uses the configured folder when it resolves to something non-empty. Otherwise it creates the
    ''' default folder and writes it back to the settings, so later calls skip creation. If creation
    ''' fails, "" is stored and returned. An exception falls back to the user's Favorites folder.
    ''' </summary>
    Friend Function GetShortcutFolder() As String
        Try
            Dim Dir As String = GoodPath(ResolvePath(LanReg.REG.ShortcutFolder), True, "\")
            If Dir = "" Then
                Dir = GetM2FShortcutFolder()
                LanReg.REG.ShortcutFolder = Dir
            End If
            Return Dir
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetShortcutFolder")
            Return GoodPath(Environment.GetFolderPath(Environment.SpecialFolder.Favorites), True, "\")
        End Try
    End Function
    ''' <summary>
    ''' The default is a "Shortcuts\" subfolder of the user folder, created when missing. It is
    ''' appended directly after GoodPath with True, which the concatenation relies on to supply the
    ''' trailing separator. Any failure yields "".
    ''' </summary>
    Friend Function GetM2FShortcutFolder() As String
        Try
            Dim DefaultDir As String = MailToFilePad.GetUserFolder(False, True, MailToFilePad.GetSendDirValue())
            DefaultDir = GoodPath(DefaultDir, True, "\") & "Shortcuts\"
            If My.Computer.FileSystem.DirectoryExists(DefaultDir) = False Then
                Try
                    My.Computer.FileSystem.CreateDirectory(DefaultDir)
                Catch ex As Exception
                    PublicValues.LogError(ex.Message, "GetM2FShortcutFolder->Create directory '" & DefaultDir & "'")
                    Return ""
                End Try
            End If
            PublicValues.LogValue("m2f ShortcutDir [created]", DefaultDir)
            Return DefaultDir
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetM2FShortcutFolder")
            Return ""
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Tries the TempSaveFolder setting first, then a fixed subfolder of LocalApplicationData,
    ''' creating it if needed. If creation fails, a "Tmp\" folder under the user folder is tried
    ''' without creating it. The result is converted to a UNC path and cached only if it exists;
    ''' otherwise "" is returned and the next call tries again.
    ''' </summary>
    Friend Function GetTmpSavedir() As String
        Dim DefaultDir As String

        If m_TempDir <> "" Then
            Return m_TempDir
        End If

        Try
            DefaultDir = GoodPath(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "TempSaveFolder", ""), True, "\")
            If DefaultDir = "" Then
                DefaultDir = GoodPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), True, "\") & "MailToFile\"
            End If
            If My.Computer.FileSystem.DirectoryExists(DefaultDir) = False Then
                Try
                    My.Computer.FileSystem.CreateDirectory(DefaultDir)
                Catch ex As Exception
                    PublicValues.LogError(ex.Message, "Create directory '" & DefaultDir & "'")
                    DefaultDir = GoodPath(MailToFilePad.GetUserFolder(False, True, MailToFilePad.GetSendDirValue()), True, "\") & "Tmp\"
                End Try
            End If

            m_TempDir = DefaultDir
            m_TempDir = EFLibrary.GetUNCPath(m_TempDir)
            PublicValues.LogValue("Temp folder", m_TempDir)
            If My.Computer.FileSystem.DirectoryExists(m_TempDir) = False Then
                m_TempDir = ""
            End If
            Return m_TempDir
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetTmpSavedir '" & m_TempDir & "'")
            m_TempDir = ""
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Cache for GetSavedFilesDir. It is filled after the first successful pass and returned
    ''' unchecked after that.
    ''' </summary>
    Private m_SavedFilesDir As String = ""
    ''' <summary>
    ''' The target is a SavedFiles folder under LocalApplicationData. When it doesn't exist yet and
    ''' the older SavedFiles folder under the user folder does, the top-level .lnk files are moved
    ''' across and the old folder is removed. Otherwise the new folder is simply created.
    ''' </summary>
    Friend Function GetSavedFilesDir() As String
        Dim PubDir As String
        Dim ShoDir As String

        If m_SavedFilesDir <> "" Then
            Return m_SavedFilesDir
        End If

        Try
            PubDir = GoodPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), True, "\") & "MailToFile\SavedFiles\"
            ShoDir = MailToFilePad.GetUserFolder(False, True, MailToFilePad.GetSendDirValue())
            ShoDir = GoodPath(ShoDir, True, "\") & "SavedFiles\"

            ' An existing target needs no migration, so this branch is empty.
            If Directory.Exists(PubDir) Then
            Else
                Dim ShortDir As New DirectoryInfo(ShoDir)
                If ShortDir.Exists Then
                    Dim flow As String = "a"
                    Try
                        Directory.CreateDirectory(PubDir)
                        flow &= "b"

                        ' MoveTo throws if a file of the same name is already in the target. The
                        ' empty catch then stops the migration, leaving the rest of the files in
                        ' the old folder.
                        For Each Bestand As FileInfo In ShortDir.GetFiles("*.lnk", SearchOption.TopDirectoryOnly)
                            Bestand.MoveTo(PubDir & Bestand.Name)
                        Next
                        flow &= "c"
                        ' DirectoryInfo.Delete without the recursive flag throws when the folder
                        ' still holds other files. The empty catch keeps the old folder in that
                        ' case.
                        ShortDir.Delete()
                        flow &= "d"
                        Exit Try
                    Catch ex As Exception

                    End Try

                Else
                    Directory.CreateDirectory(PubDir)
                End If
            End If

            ' The target path is cached even after a silently failed migration, so later calls
            ' return it at once.
            m_SavedFilesDir = PubDir

            Return m_SavedFilesDir
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetTmpSavedir '" & m_SavedFilesDir & "'")
            m_SavedFilesDir = ""
            Return m_SavedFilesDir
        End Try

    End Function
End Module
