' Builds recipient and sender address strings from Outlook and Redemption mail wrappers, and maps
' those addresses or their domains to storage folders kept in registry strings. Recipient text
' flows from OntvangersEMailWeergaveList through the OntvangerWeergave overloads and
' AddressEntryWeergave, which try the recipient first, then its address entry, and the results are
' joined with ';'. GetPrevious and AddPrevious read and rewrite the 'EmailFolder' list of
' address*folder pairs, Domein and UpdateDomain work on '@domain;subdir' strings, and the MAPI
' folder helpers keep a name*:*path list in LanReg.REG.MAPIFolder. CompressUpdateAndRepair
' normalises these stored strings until it has recorded MRUsChecked2 as true, and the remaining
' helpers decide internal mail, reference tokens and path validity.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Module EmailBewerkingen
    ''' <summary>
    ''' Selects what a recipient is rendered as: Adres gives a validated address, Naam a display
    ''' name, and Beide both combined by SaveProcedures.JoinM2F.
    ''' </summary>
    Public Enum EMailWeergave
        Adres = 1
        Naam = 2
        Beide = 3
    End Enum
    ''' <summary>
    ''' Result of AdresMode: Exchange when the address entry's address type reads 'ex' in any case,
    ''' IMO for any other readable type, and Unknown when reading the type fails.
    ''' </summary>
    Public Enum OutlookMode
        Unknown = 0
        IMO = 1
        Exchange = 2
    End Enum
    Public Enum Shrink
        NoShrink = 0
        ShrinkAt = 1
        ShrinkSpace = 2
        ShrinkAdresses = 3
        ShrinkToTen = 4
    End Enum
    Private Const AD = ";" '= Address Delimiter
    ''' <summary>
    ''' Marks the start of the domain part; in the Dir connection strings every entry begins with
    ''' it, so it doubles as the separator between entries.
    ''' </summary>
    Private Const DS = "@" '= Domain Separator
    ''' <summary>
    ''' Property tags read through Redemption AddressEntry.Item: the first decides the OutlookMode
    ''' in AdresMode, the second supplies the SMTP address returned for Exchange entries.
    ''' </summary>
    Private Const PR_ADDRTYPE As Integer = &H3002001E
    Private Const PR_SMTP_ADDRESS As Integer = &H39FE001E
    Private Const NFDelimiter = "*|*"
    Private Const NFSeparator = "*:*"
    ''' <summary>
    ''' Entry delimiter and name/path separator of the LanReg.REG.MAPIFolder list, for example
    ''' 'Inbox*:*C:\A*|*Sent*:*C:\B'.
    ''' </summary>
    Private Const MAPIDelimiter = "*|*"
    Private Const MAPISeparator = "*:*"
    ''' <summary>
    ''' Layout of the 'EmailFolder' registry list: entries joined by '|', each entry
    ''' 'address*folder', read by GetPrevious and rewritten by AddPrevious and
    ''' CompressUpdateAndRepair.
    ''' </summary>
    Friend Const SepExternal = "|"
    Friend Const SepInternal = "*"

    Private Const m_SepExt = "|"
    Private Const m_SepInt = "*"

    'M2FMail.IsRead & M2FMail.Save, procedure to save an email
    Friend Function EMailSave(ByRef EMail As M2F_Mail,
                              Optional ByRef MeldingAan As Boolean = True,
                              Optional ByRef SetRead As Boolean = False) As Boolean
        ' Returns False when pNoSave is True or the save throws. With pSkipSave set, for .msg files
        ' and for unknown item types, it returns True without saving.
        Try
            ' pNoSave and pSkipSave are module-level switches checked before anything touches the
            ' mail, so neither the read flag nor a save is applied while either is set.
            If pNoSave = True Then
                LogError("EmailSave not executed because pNoSave=True!", "EMailSave")
                Return False
            End If

            If pSkipSave = True Then
                LogError("EmailSave not executed because of DirectSend!", "EMailSave")
                Return True
            End If

            ' Mail opened from a .msg file is left untouched; SetRead is not applied to it either.
            If EMail.IsMsgFile Then Return True

            ' The read flag is set through EMail.IsRead() before the type-specific save below
            ' runs.
            If SetRead Then EMail.IsRead()
            LogMessage("> Saving M2F_Mail if not saved.")

            ' Only Outlook mail, meeting and report items are saved; any other object type falls
            ' through and still returns True. All three save calls pass the same 'z' argument.
            Select Case EMail.M2F_ObjectType
                Case M2F_Mail.ObjectType.OutlookEmail
                    M2FMain.SaveMailItem(EMail, "z")

                Case M2F_Mail.ObjectType.OutlookMeeting
                    M2FMain.SaveMeetingItem(EMail, "z")

                Case M2F_Mail.ObjectType.OutlookReport
                    M2FMain.SaveReportItem(EMail, "z")

            End Select

            Return True
        Catch ex As Exception
            LogError(ex.Message, "EMailSave [M2F_Mail]")
            ' MeldingAan only controls the localized message box (resource string 12); the error
            ' is logged and False returned either way.
            If MeldingAan = True Then
                MsgBox(LanReg.LAN.ResString(12, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Information)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a new late-bound COM object by its ProgID on every call and casts it to the
    ''' Redemption type; GetOutmailSender reads the current user's address from it.
    ''' </summary>
    Public Function GetSafeCurrentUser() As Redemption.SafeCurrentUser
        Return CType(CreateObject("M2FRdm.SafeCurrentUser"), Redemption.SafeCurrentUser)
    End Function


    ''' <summary>
    ''' Cleans a subject for storage: the '&gt;]' markers are removed first, then the reference
    ''' token, and the result is cut to LanReg.REG.MaxSubLength characters.
    ''' </summary>
    Public Function GetSubject(ByRef EMail As M2F_Mail) As String
        Dim Subject As String = ""

        Try
            If EMail Is Nothing Then Return ""
            Subject = EMail.MySubject(True)
            ' The space and non-breaking-space (Chr(160)) variants of '>]' are handled before the
            ' bare '>]', because once the bare marker is gone the longer forms can no longer
            ' match.
            Subject = StringManipulations.RemoveFromNew(Subject, " >]")
            Subject = StringManipulations.RemoveFromNew(Subject, Chr(160) & ">]")

            Subject = StringManipulations.RemoveFromNew(Subject, ">]")
            Subject = StringManipulations.RemoveFromNew(Subject, M2FLib.GetRefToken())
            Subject = Left(Subject, LanReg.REG.MaxSubLength)
            Return Subject

        Catch ex As Exception
            ' On failure the subject as cleaned so far is returned, not an empty string.
            LogError(ex.Message, "GetSubject [M2F_Mail]")
            Return Subject
        End Try
    End Function

    ''' <summary>
    ''' Proposes a subfolder for a mail from its recipients' domains: each domain is looked up in
    ''' DomainNames through Domein, and a hit is accepted only when RootOf plus that subfolder
    ''' exists as a folder.
    ''' </summary>
    Public Function VoorstelDomein(ByRef M2FMail As M2F_Mail, RootOf As String, DomainNames As String) As String
        Try
            LogMethod("VoorstelDomein")

            If M2FMail Is Nothing Then
                LogMessage("M2FMail Is Nothing !!")
                Return ""
            End If

            Dim Voorstel As String = ""
            ' Recipients come from the first non-empty source: GeadresseerdeAdressen, then
            ' Geadresseerde as addresses, then as names, then the raw To field.
            Dim Geadresseerde As String = GeadresseerdeAdressen(M2FMail)
            Dim Gvoorstel As String
            If Geadresseerde = "" Then Geadresseerde = EmailBewerkingen.Geadresseerde(M2FMail, EMailWeergave.Adres)
            If Geadresseerde = "" Then Geadresseerde = EmailBewerkingen.Geadresseerde(M2FMail, EMailWeergave.Naam)
            If Geadresseerde = "" Then Geadresseerde = M2FMail.MyTo(False)

            Dim ToList() As String
            ToList = Split(Geadresseerde, AD)

            Dim ToAdres As String

            For Each ToAdres In ToList
                ToAdres = ToAdres.Trim
                If ToAdres = "" Then Continue For

                ' Reduces the address to the part GetFromWhere yields at '@', so it can be matched
                ' against the '@domain;subdir' entries in DomainNames.
                ToAdres = StringManipulations.GetFromWhere(ToAdres, DS, True)
                Gvoorstel = Domein(DomainNames, ToAdres)
                If Voorstel = "" Then Voorstel = Gvoorstel

                ' Voorstel is emptied whenever its folder is missing, so after each pass it is
                ' either '' or a subfolder whose folder exists; the method therefore returns the
                ' first recipient domain with an existing folder, or ''. An empty Gvoorstel leaves
                ' Voorstel empty and skips the folder check.
                If Voorstel <> "" And StrComp(Voorstel, Gvoorstel, vbTextCompare) = 0 Then
                    'er bestaat een domein
                    ToAdres = M2FLib.GoodPath(RootOf, True, "\") & Voorstel
                    If FileDirLib.isFolder(ToAdres) Then Exit For
                    Voorstel = ""
                End If
            Next

            LogValue("Geadresseerden", Geadresseerde)
            LogValue("VoorstelDomein", Voorstel)
            Return Voorstel

        Catch ex As Exception
            LogError(ex.Message)
            Return ""

        Finally
            LogMethod("VoorstelDomein", False)

        End Try
    End Function

    ' self-defined: based on Outlook.Selection->GeadresseerdeEenAdres
    Public Function Geadresseerden(Optional ByRef Selectie As Microsoft.Office.Interop.Outlook.Selection = Nothing,
                                   Optional ByRef EMail As M2F_Mail = Nothing,
                                   Optional ByRef Weergave As EMailWeergave = EMailWeergave.Adres,
                                   Optional ByRef AllesBehalveBCC As Boolean = False) As String
        Dim XXX As String = "a"
        Dim Adressen As String = ""

        Try


            ' Without a selection only EMail is used; with one, every mail item in it is wrapped
            ' by Make_M2F_Mail and its recipients are appended, joined with ';'.
            If Selectie Is Nothing Then
                XXX &= "b"
                ' Passes AlleenAan as True, so unless AllesBehalveBCC is set only To recipients
                ' are listed; for incoming mail Geadresseerde returns the sender instead.
                Adressen = Geadresseerde(EMail, Weergave, True, AllesBehalveBCC)
            Else
                XXX &= "c"
                For Each Selected In Selectie
                    XXX &= "d"
                    ' Non-mail items in the selection, such as meetings or reports, are skipped.
                    If Selected.Class = Microsoft.Office.Interop.Outlook.OlObjectClass.olMail Then
                        XXX &= "e"
                        If Adressen <> "" Then
                            XXX &= "f"
                            Adressen &= AD
                        End If
                        XXX &= "g"
                        Adressen &= Geadresseerde(Make_M2F_Mail(Selected, True), Weergave, True, AllesBehalveBCC)
                    End If
                Next
            End If

            XXX &= "h"
            Return Adressen

        Catch ex As Exception
            ' Addresses gathered before the failure are still returned.
            LogError(ex.Message, "Geadresseerden (" & XXX & ")")
            Return Adressen

        End Try
    End Function

    'EmailBewerkingen
    Public Function Geadresseerde(ByRef M2FMail As M2F_Mail,
                                  Optional ByRef Weergave As EMailWeergave = EMailWeergave.Adres,
                                  Optional ByRef AlleenAan As Boolean = True, '-> ToField or CcField
                                  Optional ByRef AllesBehalveBCC As Boolean = False) As String

        ' For outgoing mail (isUitMail) the recipients are rendered per Weergave and passed
        ' through StringManipulations.Remove with ' ', which also affects display names in Naam or
        ' Beide mode; incoming mail yields its sender's address from GetFrom.
        Try
            Dim Adres As String = ""

            If isUitMail(M2FMail, False) Then
                Adres = StringManipulations.Remove(OntvangersEMailWeergave(M2FMail, Weergave, , AlleenAan, AllesBehalveBCC), " ")
            Else
                Adres = GetFrom(M2FMail)
            End If

            ' OntvangersEMailWeergave leaves a lone ';' when the only recipient renders empty,
            ' because it trims the trailing delimiter only from strings longer than one character;
            ' that case becomes ''.
            If Adres = AD Then Adres = ""

            Return Adres

        Catch ex As Exception
            LogError(ex.Message, "Geadresseerde")
            Return ""

        End Try
    End Function

    'EmailBewerkingen
    Friend Function GeadresseerdeAdressen(ByRef M2FMail As M2F_Mail) As String
        ' Stap gathers one letter per branch taken and is passed to LogError with the error message.
        ' XXX, f, ZoekStap and STAP do the same elsewhere.
        Dim Stap As String = "a"

        Try
            Dim Adressen As String = ""
            Dim NotSupported As String = ""

            ' Outgoing mail lists recipients: through Redemption every entry from
            ' MyRecipients(True), otherwise only Outlook To recipients. Incoming mail gives the
            ' sender, falling back to the raw SenderEmailAddress when GetFrom finds no valid
            ' address. The Redemption branch is preferred whenever oRDOMail is set.
            If isUitMail(M2FMail, False) Then
                Stap &= "b"
                If Not M2FMail.oRDOMail Is Nothing Then 'Bepaalt of deze outlook of exchange is geweest
                    Stap &= "c"
                    For Each email As String In M2FMail.MyRecipients(True)
                        Stap &= "d"
                        ' Every address gets a trailing ';', including empty ones, which is why a
                        ' single empty recipient leaves exactly ';'.
                        Adressen &= email & ";"
                    Next
                ElseIf Not M2FMail.OLMail Is Nothing Then
                    Stap &= "e"
                    For Each Ontvanger As Microsoft.Office.Interop.Outlook.Recipient In M2FMail.OLMail.Recipients
                        Stap &= "f"
                        If Ontvanger.Type = Outlook.OlMailRecipientType.olTo Then
                            Stap &= "g"
                            Adressen &= GeadresseerdeEenAdres(Ontvanger) & ";"
                            NotSupported &= ";"
                        End If
                    Next
                End If

                If Adressen = ";" Then
                    Stap &= "h"
                    Adressen = "" 'Exchange conversation topic items
                Else
                    Stap &= "i"
                    If Adressen.EndsWith(";") Then Adressen = Adressen.Substring(0, Adressen.Length - 1)
                End If
            Else
                Stap &= "j"
                Adressen = GetFrom(M2FMail)
                If Adressen = "" Then
                    Stap &= "k"
                    If Not M2FMail.OLMail Is Nothing Then
                        Stap &= "l"
                        ' SenderEmailAddress is taken as is here, without the format check GetFrom
                        ' applies.
                        Adressen = M2FMail.OLMail.SenderEmailAddress
                    ElseIf Not M2FMail.oRDOMail Is Nothing Then
                        Stap &= "m"
                        Adressen = M2FMail.oRDOMail.SenderEmailAddress
                    End If
                End If
            End If

            Return Adressen

        Catch ex As Exception
            LogError(ex.Message, "GeadresseerdeAdressen (" & Stap & ")")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Tries four sources in order and keeps the first usable one: the recipient's Address via
    ''' GetValidAddress, its Name if that is itself a well-formed address, then the same two on its
    ''' AddressEntry. The result stays empty when none qualifies.
    ''' </summary>
    Private Function GeadresseerdeEenAdres(Recip As Microsoft.Office.Interop.Outlook.Recipient) As String
        Try
            GeadresseerdeEenAdres = M2FMain.GetValidAddress(Recip.Address)
            If GeadresseerdeEenAdres = "" Then
                If M2FMain.IsValidEmailFormat(Recip.Name) Then
                    GeadresseerdeEenAdres = Recip.Name
                End If
            End If

            If GeadresseerdeEenAdres = "" Then
                GeadresseerdeEenAdres = M2FMain.GetValidAddress(Recip.AddressEntry.Address)
            End If

            If GeadresseerdeEenAdres = "" Then
                If M2FMain.IsValidEmailFormat(Recip.AddressEntry.Name) Then
                    GeadresseerdeEenAdres = Recip.AddressEntry.Name
                End If
            End If

        Catch ex As Exception
            LogError(ex.Message, "GeadresseerdeEenAdres [Outlook]")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same four-step order as the Outlook overload, for a Redemption recipient.
    ''' </summary>
    Private Function GeadresseerdeEenAdres(Recip As Redemption.RDORecipient) As String
        Try
            GeadresseerdeEenAdres = M2FMain.GetValidAddress(Recip.Address)
            If GeadresseerdeEenAdres = "" Then
                If M2FMain.IsValidEmailFormat(Recip.Name) Then
                    GeadresseerdeEenAdres = Recip.Name
                End If
            End If

            If GeadresseerdeEenAdres = "" Then
                GeadresseerdeEenAdres = M2FMain.GetValidAddress(Recip.AddressEntry.Address)
            End If

            If GeadresseerdeEenAdres = "" Then
                If M2FMain.IsValidEmailFormat(Recip.AddressEntry.Name) Then
                    GeadresseerdeEenAdres = Recip.AddressEntry.Name
                End If
            End If

        Catch ex As Exception
            LogError(ex.Message, "GeadresseerdeEenAdres [RDO]")
            Return ""
        End Try
    End Function

    'Used for FidelioIntegratie
    'Called by Basis.Scannen.
    'Called by Basis.DoProjectTo.
    Public Function Domein(ByRef Info As String, ByRef Search As String) As String
        Try
            Dim Start As Integer = InStr(1, Info, Search & AD, vbTextCompare)
            Dim EindDomein As Integer
            Dim EindGebruiker As Integer 'Einde postvak
            Dim Resultaat As String = ""

            If Start <> 0 Then
                EindDomein = InStr(Start + 1, Info, DS, vbBinaryCompare)
                EindGebruiker = Start + Len(Search) + Len(AD)
                If EindDomein <> 0 And EindDomein > EindGebruiker Then
                    'OK, domein gevonden
                    Resultaat = Mid$(Info, EindGebruiker, EindDomein - EindGebruiker)
                Else
                    'Laatste domein geselecteerd, eindigt met ";"
                    Resultaat = Right(Info, Len(Info) - EindGebruiker + Len(DS))
                End If
            End If

            Return Resultaat

        Catch ex As Exception
            LogError(ex.Message, "Domein")
            Return ""

        End Try
    End Function

    'M2FLib.UpdateConnectionsToDB->UpdateDomain
    Public Function UpdateDomain(Info As String, ByRef Search As String, ByRef Update As String) As String
        ' Rewrites a Domein-style string so that the domain of the address Search maps to Update,
        ' adding the domain when it is not yet present; an invalid Search returns Info unchanged.
        Try
            Dim MailAdressen As New List(Of clsLargeRegVals)
            Dim Stap1 As clsLargeRegVals
            Dim Result As String = ""
            Dim UpdateFound As Boolean = False

            If Not M2FMain.IsValidEmailFormat(Search) Then
                Return Info
            Else
                Dim strDomain As String = Search.Substring(Search.IndexOf(DS))

                For Each StapInfo In Split(Info, DS)
                    If StapInfo = "" Then Continue For
                    If Not StapInfo.Contains(AD) Then Continue For
                    Stap1 = New clsLargeRegVals
                    Stap1.DomainName = Split(StapInfo, AD)(0)
                    Stap1.SubdirName = Split(StapInfo, AD)(1)
                    If Stap1.DomainName = "" Or Stap1.SubdirName = "" Then Continue For
                    If Not Stap1.DomainName.StartsWith(DS) Then Stap1.DomainName = DS & Stap1.DomainName
                    Stap1.DomainName = Stap1.DomainName.Replace("'", "")
                    ' A domain is kept only if 'info' plus it forms a valid address; rejected or
                    ' incomplete entries are left out of the rebuilt string, so the call also
                    ' cleans Info.
                    If Not M2FMain.IsValidEmailFormat("info" & Stap1.DomainName) Then Continue For
                    If StrComp(Stap1.DomainName, strDomain, vbTextCompare) = 0 Then
                        Stap1.SubdirName = Update
                        UpdateFound = True
                    End If
                    MailAdressen.Add(Stap1)
                Next

                ' The initializer copies the constructor's MailAddress and MailPath into
                ' DomainName and SubdirName, which the rebuild loop reads.
                If UpdateFound = False Then
                    'nieuwe toevoegen
                    MailAdressen.Add(New clsLargeRegVals(strDomain, Update) With {.DomainName = .MailAddress,
                                    .SubdirName = .MailPath})
                End If

                For i = 0 To MailAdressen.Count - 1
                    Result &= MailAdressen.Item(i).DomainName & AD & MailAdressen.Item(i).SubdirName
                Next
            End If

            Return Result

        Catch ex As Exception
            LogError(ex.Message, "UpdateDomain")
            Return ""
        End Try
    End Function

    'M2FLib.GetDefaultSubdir, retrieves directory to store email starting from email address (In = FROM | Out = TO)
    'Called by Scanner
    Public Function GetPrevious(ByRef M2FMail As M2F_Mail) As String
        Dim f As String = "a"

        Try
            LogMethod("GetPrevious")

            If M2FMail Is Nothing Then
                LogMessage("Mail Is Nothing")
                Return ""
            End If

            ' Uses the same recipient fallback chain as VoorstelDomein; for incoming mail these
            ' functions return the sender, so the sender is the lookup key then.
            Dim Geadresseerde As String = GeadresseerdeAdressen(M2FMail)
            ' Each list item has the form 'address*folder' as written by AddPrevious.
            Dim EmailFolderConnection As List(Of String) = List.RegToList(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "EmailFolder", SepExternal, "")
            Dim Index As Integer = -1
            Dim Dir As String = ""

            If isUitMail(M2FMail, False) Then
                LogMessage("OUT MAIL")
            Else
                LogMessage("IN MAIL")
            End If

            If Geadresseerde = "" Then Geadresseerde = EmailBewerkingen.Geadresseerde(M2FMail, EMailWeergave.Adres)
            If Geadresseerde = "" Then Geadresseerde = EmailBewerkingen.Geadresseerde(M2FMail, EMailWeergave.Naam)
            If Geadresseerde = "" Then Geadresseerde = M2FMail.MyTo(False)
            If Geadresseerde.EndsWith(AD) Then Geadresseerde = Geadresseerde.Substring(0, Geadresseerde.Length - 1)

            If Geadresseerde = "" Then
                LogError("Mail has no recipients", "")
                Return ""
            End If

            Logger.Value("Addressed", Geadresseerde)
            LogMessage("First loop: searching for emailaddress")

            Dim ToList() As String

            ToList = Geadresseerde.Split(AD) 'Geadresseerden
            For Each ToAdres In ToList
                ToAdres = ToAdres.Trim
                If ToAdres = "" Then Continue For
                LogValue("Addressee", ToAdres)
                If Not M2FMain.IsValidEmailFormat(ToAdres) Then
                    LogMessage("Not a valid email address, skipping this one...")
                    Continue For
                End If

                Index = EmailFolderConnection.FindIndex(Function(element) element.ToLower.StartsWith(ToAdres.ToLower & SepInternal))
                Dir = ""
                If Index >= 0 Then Dir = EmailFolderConnection.Item(Index).Substring(EmailFolderConnection.Item(Index).IndexOf(SepInternal) + 1)
                If Dir <> "" Then
                    Exit For
                End If
            Next

            If Dir = "" Then
                LogMessage("Second loop: searching for domain")
                f = f & "b"
                ToList = Geadresseerde.Split(AD)
                For Each ToAdres In ToList
                    f = f & "c"
                    ToAdres = ToAdres.Trim
                    If ToAdres = "" Then Continue For
                    LogValue("Addressee", ToAdres)
                    f = f & "d"
                    If Not ToAdres.Contains(DS) Then
                        LogMessage("Address still not valid (no '@' found)..")
                        Continue For
                    End If

                    Index = EmailFolderConnection.FindIndex(Function(element) element.ToLower.Contains(ToAdres.Substring(ToAdres.IndexOf(DS)).ToLower & SepInternal))
                    f = f & "e"
                    If Index >= 0 Then Dir = EmailFolderConnection.Item(Index).Substring(EmailFolderConnection.Item(Index).IndexOf(SepInternal) + 1)
                    f = f & "f"
                    If Dir <> "" Then Exit For
                Next
            End If

            LogValue("GetPrevious", Dir)
            Return Dir

        Catch ex As Exception
            LogError(ex.Message, "f=" & f)
            Return ""

        Finally
            LogMethod("GetPrevious", False)

        End Try
    End Function

    'M2FLib.SetPrevious->AddPrevious
    Public Sub AddPrevious(ByRef Addressed As String, ByRef FolderPath As String)
        Dim Index As Integer = -1
        Dim LastIndex As Integer = -1

        Try
            LogMethod("AddPrevious")

            ' Nothing is read or written when either argument is empty.
            If Addressed = "" Or FolderPath = "" Then
                LogValue("Addressed", Addressed)
                LogValue("x0404", FolderPath)
                Exit Sub
            End If

            Dim EmailFolderConnection As List(Of String) = List.RegToList(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "EmailFolder", SepExternal, "")
            LogValue("Len(EmailFolderConnection)", EmailFolderConnection.Count.ToString)

            ' Addressed may hold several ';'-separated addresses; each valid one is pointed at the
            ' same folder.
            For Each ToAdres As String In Split(Addressed, AD)
                ToAdres = ToAdres.ToString.Trim
                If ToAdres = "" Then Continue For

                If Not M2FMain.IsValidEmailFormat(ToAdres) Then
                    LogValue("Addressee", ToAdres)
                    LogMessage("Not a valid email address, not added to list...")
                    Continue For
                End If

                Index = EmailFolderConnection.FindIndex(Function(element) element.ToLower.StartsWith(ToAdres.ToLower & SepInternal))

                ' The first matching entry is overwritten in place and any later entries for the
                ' same address are removed from the end backwards, leaving exactly one entry, the
                ' one GetPrevious's FindIndex returns.
                If Index >= 0 Then
                    EmailFolderConnection.Item(Index) = ToAdres & SepInternal & M2FLib.GoodPath(FolderPath, True, "\")
                    LastIndex = EmailFolderConnection.FindLastIndex(Function(element) element.ToLower.StartsWith(ToAdres.ToLower & SepInternal))
                    While LastIndex > Index
                        EmailFolderConnection.RemoveAt(LastIndex)
                        LastIndex = EmailFolderConnection.FindLastIndex(Function(element) element.ToLower.StartsWith(ToAdres.ToLower & SepInternal))
                    End While
                Else
                    ' A new address goes to the end of the list.
                    EmailFolderConnection.Add(ToAdres & SepInternal & M2FLib.GoodPath(FolderPath, True, "\"))
                End If
            Next

            ' The whole list is written back once, after all addresses are processed.
            List.ListToReg(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "EmailFolder", SepExternal, EmailFolderConnection)

        Catch ex As Exception
            LogError(ex.Message)

        Finally
            LogMethod("AddPrevious", False)
        End Try
    End Sub

    'EmailBewerkingen
    Public Function GetOutmailSender(ByRef EMail As M2F_Mail) As String
        ' Returns the mail's Redemption sender name, and only when that is empty the current
        ' user's validated address; a missing oRDOMail ends in the Catch and returns ''.
        Try
            Dim Afzender = EMail.oRDOMail.SenderName

            If Afzender = "" Then
                Afzender = M2FMain.GetValidAddress(GetSafeCurrentUser.Address)
            End If

            Return Afzender

        Catch ex As Exception
            LogError(ex.Message, "GetOutmailSender")
            Return ""
        End Try
    End Function


    'EMailBewerkingen
    Private Function GetFrom(ByRef M2FMail As M2F_Mail) As String
        ' Prefers the sender's SMTP address and falls back to SenderEmailAddress, returning each
        ' only if it passes IsValidEmailFormat; when neither passes the result is ''.
        Try
            If M2FMail Is Nothing Then Return ""
            If M2FMail.oRDOMail Is Nothing Then Return ""
            If M2FMail.oRDOMail.Sender Is Nothing Then Return ""
            Dim Adr As String = M2FMail.oRDOMail.Sender.SMTPAddress
            If M2FMain.IsValidEmailFormat(Adr) Then Return Adr

            Adr = M2FMail.oRDOMail.SenderEmailAddress
            If M2FMain.IsValidEmailFormat(Adr) Then Return Adr

            Return ""

        Catch ex As Exception
            LogError(ex.Message, "GetFrom")
            Return ""
        End Try
    End Function

    'EmailBewerkingen
    Public Function OntvangersEMailWeergave(M2FMail As M2F_Mail,
                                            Optional ByRef Weergave As EMailWeergave = EMailWeergave.Adres,
                                            Optional ByRef BedrijfsAdressenInkorten As Boolean = False,
                                            Optional ByRef AlleenAan As Boolean = False, '-> ToField or CcField
                                            Optional ByRef AllesBehalveBCC As Boolean = False) As String

        ' Joins the list from OntvangersEMailWeergaveList with ';' and drops the final ';'; the
        ' Finally logs the result on every exit.
        Dim OntvangersWeergave As String = ""

        Try
            For Each Ontvanger As String In
                OntvangersEMailWeergaveList(M2FMail, Weergave, , AlleenAan, AllesBehalveBCC)
                OntvangersWeergave &= Ontvanger & AD
            Next

            If OntvangersWeergave.Length > 1 Then
                OntvangersWeergave = OntvangersWeergave.Substring(0, OntvangersWeergave.Length - 1)
            End If

            Return OntvangersWeergave

        Catch ex As Exception
            LogError(ex.Message, "OntvangersEMailWeergave")

            Return OntvangersWeergave

        Finally
            Logger.Value("OntvangersEMailWeergave", OntvangersWeergave)

        End Try
    End Function

    'EMailBewerkingen
    Public Function OntvangersEMailWeergaveList(ByRef M2FMail As M2F_Mail,
                                                Optional ByRef Weergave As EMailWeergave = EMailWeergave.Adres,
                                                Optional ByRef BedrijfsAdressenInkorten As Boolean = False,
                                                Optional ByRef AlleenAan As Boolean = False, '-> ToField or CcField
                                                Optional ByRef AllesBehalveBCC As Boolean = False) As List(Of String)

        ' Builds one display string per recipient. When OLMail is Nothing the raw
        ' MyRecipients(False) strings are copied, and Weergave, AlleenAan and AllesBehalveBCC have
        ' no effect on them.
        Dim RecList As New List(Of String)

        Try
            LogMethod("OntvangersEMailWeergaveList")
            Dim count As Integer = 0

            LogValue("AlleenAan", AlleenAan.ToString)
            LogValue("AllesBehalveBCC", AllesBehalveBCC.ToString)
            LogValue("M2FMail.x0383 Is Nothing", (M2FMail.OLMail Is Nothing).ToString)

            If M2FMail.OLMail Is Nothing Then 'Outlook 2000, Exchange MSG files
                If Not M2FMail.MyRecipients(False) Is Nothing Then
                    For ID As Integer = 1 To M2FMail.MyRecipients(False).Count
                        RecList.Add(M2FMail.MyRecipients(False).Item(ID - 1))
                    Next
                End If

                LogValue("RecList.Count", RecList.Count.ToString)
                Return RecList
            End If

            ' Outlook's Recipients collection is 1-based, hence the loops from 1 to count.
            count = M2FMail.OLMail.Recipients.Count
            LogValue("RecipientCount", count.ToString)
            ' AllesBehalveBCC takes precedence over AlleenAan and lists all To recipients first,
            ' then all CC recipients, so BCC is left out and the order is regrouped. Otherwise
            ' AlleenAan True keeps only To, and False keeps every recipient including BCC, in
            ' collection order.
            If AllesBehalveBCC Then
                For ID As Integer = 1 To count
                    If M2FMail.OLMail.Recipients.Item(ID).Type = Outlook.OlMailRecipientType.olTo Then
                        RecList.Add(OntvangerWeergave(M2FMail.OLMail.Recipients.Item(ID), Weergave, BedrijfsAdressenInkorten))
                    End If
                Next

                For ID As Integer = 1 To count
                    If M2FMail.OLMail.Recipients.Item(ID).Type = Outlook.OlMailRecipientType.olCC Then
                        RecList.Add(OntvangerWeergave(M2FMail.OLMail.Recipients.Item(ID), Weergave, BedrijfsAdressenInkorten))
                    End If
                Next

            Else
                For ID As Integer = 1 To count
                    If (AlleenAan = True And M2FMail.OLMail.Recipients.Item(ID).Type = Outlook.OlMailRecipientType.olTo) Or AlleenAan = False Then
                        RecList.Add(OntvangerWeergave(M2FMail.OLMail.Recipients.Item(ID), Weergave, BedrijfsAdressenInkorten))
                    End If
                Next
            End If

            LogValue("RecList.Count", RecList.Count.ToString)
            Return RecList

        Catch ex As Exception
            LogError(ex.Message)
            Return RecList

        Finally
            LogMethod("OntvangersEMailWeergaveList", False)

        End Try
    End Function

    'EmailBewerkingen.OntvangersEmailAdressenList->OntvangerWeergave
    Private Function OntvangerWeergave(ByRef Ontvanger As Object,
                                       ByRef Weergave As EMailWeergave,
                                       ByRef BedrijfsAdressenInkorten As Boolean) As String

        ' Late-bound version of the recipient rendering below: the AddressEntry is tried first,
        ' then AddressEntryWeergave, then the recipient's own Name and Address. It has fewer
        ' address fallbacks than the typed overloads.
        Dim Resultaat As String = ""
        Dim ZoekStap As String = "a"

        Try
            LogMethod("OntvangerWeergave (object)")
            If Ontvanger Is Nothing Then
                Logger.ErrorR("Ontvanger Is Nothing", "")
                Return ""
            End If

            ZoekStap = "1"
            ' Without an AddressEntry only the recipient's own Name and Address are used; with
            ' Beide, Naam is passed to JoinM2F and then assigned back to the recipient.
            If Ontvanger.AddressEntry Is Nothing Then
                ZoekStap &= "2"
                If Weergave = EMailWeergave.Naam Then
                    ZoekStap &= "3"
                    Resultaat = Ontvanger.Name
                ElseIf Weergave = EMailWeergave.Adres Then
                    ZoekStap &= "4"
                    Resultaat = M2FMain.GetValidAddress(Ontvanger.Address)
                ElseIf Weergave = EMailWeergave.Beide Then
                    ZoekStap &= "5"
                    Dim Naam As String = Ontvanger.Name
                    Dim Address As String = M2FMain.GetValidAddress(Ontvanger.Address)

                    Dim WeergaveOntvanger As String = SaveProcedures.JoinM2F(Naam, Address)
                    Ontvanger.Name = Naam
                    Resultaat = WeergaveOntvanger
                End If
            Else
                ZoekStap &= "6"
                If Weergave = EMailWeergave.Naam Then
                    ZoekStap &= "8"
                    Resultaat = Ontvanger.AddressEntry.Name

                ElseIf Weergave = EMailWeergave.Adres Then
                    ZoekStap &= "9"
                    Resultaat = M2FMain.GetValidAddress(Ontvanger.AddressEntry.Address)

                ElseIf Weergave = EMailWeergave.Beide Then
                    ZoekStap &= "A"
                    Dim Naam As String = Ontvanger.Name
                    Dim Address As String = M2FMain.GetValidAddress(Ontvanger.Address)

                    Dim WeergaveOntvanger As String = SaveProcedures.JoinM2F(Naam, Address)
                    Ontvanger.Name = Naam
                    Resultaat = WeergaveOntvanger

                Else
                    ZoekStap &= "B"
                    Resultaat = ""
                End If
                ' A non-empty value from the entry returns here directly, so the
                ' BedrijfsAdressenInkorten shortening below only applies to values found by the
                ' later fallbacks or by the no-AddressEntry branch. Like "" is true only for the
                ' empty string.
                If Not Resultaat Like "" Then Return Resultaat

                ZoekStap &= "C"
                ' Next fallbacks in order: AddressEntryWeergave, then for Naam the recipient's
                ' Name, and finally the recipient's validated Address.
                Resultaat = AddressEntryWeergave(Ontvanger.AddressEntry, Weergave)
                ZoekStap &= "D"
                If Resultaat Like "" Then
                    If Weergave = EMailWeergave.Naam Then
                        ZoekStap &= "E"
                        Resultaat = Ontvanger.Name
                    End If

                    If Resultaat Like "" Then
                        ZoekStap &= "F"
                        Resultaat = M2FMain.GetValidAddress(Ontvanger.Address)

                    End If
                End If
            End If

            If BedrijfsAdressenInkorten = True Then
                ZoekStap &= "G"
                Resultaat = AuxiliaryFunctions.RemoveExtensions(Resultaat, "")
                ZoekStap &= "H"
            End If

            Return Resultaat

        Catch ex As Exception
            LogError(ex.Message)
            Return ""

        Finally
            LogValue("Flow", ZoekStap)
            LogValue("OntvangerWeergave", Resultaat)
            LogMethod("OntvangerWeergave", False)

        End Try
    End Function

    'EmailBewerkingen
    Private Function OntvangerWeergave(ByRef Ontvanger As Outlook.Recipient,
                                       ByRef Weergave As EMailWeergave,
                                       ByRef BedrijfsAdressenInkorten As Boolean) As String

        ' Resolves one Outlook recipient to text per Weergave. The AddressEntry is tried first,
        ' then AddressEntryWeergave, then the recipient's own Name and Address; the first
        ' non-empty value wins.
        Dim Resultaat As String = ""
        Dim ZoekStap As String = "a"

        Try
            LogMethod("OntvangerWeergave (object)")
            If Ontvanger Is Nothing Then
                Logger.ErrorR("Ontvanger Is Nothing", "")
                Return ""
            End If

            ZoekStap = "1"
            If Ontvanger.AddressEntry Is Nothing Then
                ZoekStap &= "2"
                If Weergave = EMailWeergave.Naam Then
                    ZoekStap &= "3"
                    Resultaat = Ontvanger.Name
                ElseIf Weergave = EMailWeergave.Adres Then
                    ZoekStap &= "4"
                    Resultaat = M2FMain.GetValidAddress(Ontvanger.Address)
                    If Resultaat = "" Then
                        Resultaat = M2FMain.GetValidAddress(Ontvanger.AddressEntry.Address)
                    End If

                ElseIf Weergave = EMailWeergave.Beide Then
                    ZoekStap &= "5"
                    Dim Naam As String = Ontvanger.Name
                    Dim Address As String = M2FMain.GetValidAddress(Ontvanger.Address)

                    Resultaat = SaveProcedures.JoinM2F(Naam, Address)
                End If
            Else
                ZoekStap &= "6"
                ' An exception while reading the entry falls back to the entry's Name, whatever
                ' Weergave asked for.
                Try
                    If Weergave = EMailWeergave.Naam Then
                        ZoekStap &= "8"
                        Resultaat = Ontvanger.AddressEntry.Name

                    ElseIf Weergave = EMailWeergave.Adres Then
                        ZoekStap &= "9"
                        Resultaat = M2FMain.GetValidAddress(Ontvanger.AddressEntry.Address)

                    ElseIf Weergave = EMailWeergave.Beide Then
                        ZoekStap &= "A"
                        Dim Naam As String = Ontvanger.Name
                        Dim Address As String = M2FMain.GetValidAddress(Ontvanger.Address)

                        Resultaat = SaveProcedures.JoinM2F(Naam, Address)

                    Else
                        ZoekStap &= "B"
                        Resultaat = ""
                    End If
                Catch ex As Exception
                    Resultaat = Ontvanger.AddressEntry.Name
                End Try

                If Not Resultaat Like "" Then Return Resultaat
                ZoekStap &= "C"
                Resultaat = AddressEntryWeergave(Ontvanger.AddressEntry, Weergave)
                ZoekStap &= "D"
                If Resultaat Like "" Then

                    If Weergave = EMailWeergave.Naam Then
                        ZoekStap &= "E"
                        Resultaat = Ontvanger.Name
                    End If

                    ' The address fallback tries the recipient's Address before its AddressEntry's
                    ' Address.
                    If Resultaat Like "" Then
                        ZoekStap &= "F"
                        Resultaat = M2FMain.GetValidAddress(Ontvanger.Address)
                        If Resultaat = "" Then
                            Resultaat = M2FMain.GetValidAddress(Ontvanger.AddressEntry.Address)
                        End If
                    End If
                End If
            End If

            If BedrijfsAdressenInkorten = True Then
                ZoekStap &= "G"
                Resultaat = AuxiliaryFunctions.RemoveExtensions(Resultaat, "")
                ZoekStap &= "H"
            End If

            Return Resultaat

        Catch ex As Exception
            LogError(ex.Message)
            Return ""

        Finally
            LogValue("Flow", ZoekStap)
            LogValue("OntvangerWeergave", Resultaat)
            LogMethod("OntvangerWeergave", False)

        End Try
    End Function

    'EmailBewerkingen
    Private Function OntvangerWeergave(ByRef Ontvanger As Redemption.RDORecipient,
                                       ByRef Weergave As EMailWeergave,
                                       ByRef BedrijfsAdressenInkorten As Boolean) As String

        ' Redemption version of the same chain, with extra SMTPAddress fallbacks: the recipient's
        ' for an entry-less recipient in Adres mode, the entry's in Adres mode, and the
        ' recipient's as the last resort.
        Dim Resultaat As String = ""
        Dim ZoekStap As String = "a"

        Try
            LogMethod("OntvangerWeergave (object)")
            If Ontvanger Is Nothing Then
                Logger.ErrorR("Ontvanger Is Nothing", "")
                Return ""
            End If

            ZoekStap = "1"
            If Ontvanger.AddressEntry Is Nothing Then
                ZoekStap &= "2"
                If Weergave = EMailWeergave.Naam Then
                    ZoekStap &= "3"
                    Resultaat = Ontvanger.Name
                ElseIf Weergave = EMailWeergave.Adres Then
                    ZoekStap &= "4"
                    Resultaat = M2FMain.GetValidAddress(Ontvanger.Address)
                    If Resultaat = "" Then
                        ' The raw SMTPAddress is used here without GetValidAddress.
                        Resultaat = Ontvanger.SMTPAddress
                    End If

                ElseIf Weergave = EMailWeergave.Beide Then
                    ZoekStap &= "5"
                    Dim Naam As String = Ontvanger.Name
                    Dim Address As String = M2FMain.GetValidAddress(Ontvanger.Address)

                    Dim WeergaveOntvanger As String = SaveProcedures.JoinM2F(Naam, Address)
                    Ontvanger.Name = Naam
                    Resultaat = WeergaveOntvanger
                End If
            Else
                ZoekStap &= "6"
                If Weergave = EMailWeergave.Naam Then
                    ZoekStap &= "8"
                    Resultaat = Ontvanger.AddressEntry.Name

                ElseIf Weergave = EMailWeergave.Adres Then
                    ZoekStap &= "9"
                    Resultaat = M2FMain.GetValidAddress(Ontvanger.AddressEntry.Address)
                    If Resultaat = "" Then
                        Resultaat = M2FMain.GetValidAddress(Ontvanger.AddressEntry.SMTPAddress)
                    End If

                ElseIf Weergave = EMailWeergave.Beide Then
                    ZoekStap &= "A"
                    Dim Naam As String = Ontvanger.Name
                    Dim Address As String = M2FMain.GetValidAddress(Ontvanger.Address)

                    Dim WeergaveOntvanger As String = SaveProcedures.JoinM2F(Naam, Address)
                    Ontvanger.Name = Naam
                    Resultaat = WeergaveOntvanger
                Else
                    ZoekStap &= "B"
                    Resultaat = ""
                End If

                If Not Resultaat Like "" Then Return Resultaat
                ZoekStap &= "C"
                Resultaat = AddressEntryWeergave(Ontvanger.AddressEntry, Weergave)
                ZoekStap &= "D"
                If Resultaat Like "" Then

                    If Weergave = EMailWeergave.Naam Then
                        ZoekStap &= "E"
                        Resultaat = Ontvanger.Name
                    End If

                    If Resultaat Like "" Then
                        ZoekStap &= "F"
                        Resultaat = M2FMain.GetValidAddress(Ontvanger.Address)
                        If Resultaat = "" Then
                            Resultaat = M2FMain.GetValidAddress(Ontvanger.SMTPAddress)
                        End If

                    End If
                End If
            End If

            If BedrijfsAdressenInkorten = True Then
                ZoekStap &= "G"
                Resultaat = AuxiliaryFunctions.RemoveExtensions(Resultaat, "")
                ZoekStap &= "H"
            End If

            Return Resultaat

        Catch ex As Exception
            LogError(ex.Message)
            Return ""

        Finally
            LogValue("Flow", ZoekStap)
            LogValue("OntvangerWeergave", Resultaat)
            LogMethod("OntvangerWeergave", False)

        End Try
    End Function

    '08.02.2021
    'EmailBewerkingen.OntvangersEmailAdressenList->OntvangerWeergave
    Private Function AddressEntryWeergave(ByRef AE As Redemption.AddressEntry,
                                          ByRef Weergave As EMailWeergave) As String
        ' Renders an address entry. An entry with a member list returns its name for Naam, name
        ' plus address for Beide, and '' for Adres. Other entries go by AdresMode: Exchange
        ' entries return the SMTP address property, IMO entries their name without the '(E-mail)'
        ' suffixes, their validated address, or both. A Nothing entry makes AdresMode fail, giving
        ' Unknown and ''.
        Dim Resultaat As String = ""

        ' On error the handler logs and exits, so the function returns its default value rather
        ' than a partial result.
        On Error GoTo Err_

        LogMethod("AddressEntryWeergave")

        If Not AEMembersIsNothing(AE) Then
            LogValue("AE.Members", "Nothing")
            If Weergave = EMailWeergave.Naam Then
                Resultaat = AE.Name
            ElseIf Weergave = EMailWeergave.Beide Then
                Dim Naam As String = AE.Name
                Dim Address As String = M2FMain.GetValidAddress(AE.Address)

                Dim WeergaveAE As String = SaveProcedures.JoinM2F(Naam, Address)
                AE.Name = Naam
                Resultaat = WeergaveAE
            Else
                Resultaat = ""
            End If
            LogMethod("AddressEntryWeergave", False)
            Return Resultaat
        End If

        ' Reached for Nothing entries and for entries without members.
        Dim Adr As OutlookMode = AdresMode(AE)
        If Adr = OutlookMode.IMO Then
            LogMessage("AdresMode=IMO")
            If Weergave = EMailWeergave.Naam Then
                Resultaat = NoDefaultAddition(AE.Name)
                If StrComp(Resultaat, "") <> 0 Then
                    LogMethod("AddressEntryWeergave", False)
                    Return Resultaat
                End If
            ElseIf Weergave = EMailWeergave.Adres Then
                Resultaat = M2FMain.GetValidAddress(AE.Address)
            ElseIf Weergave = EMailWeergave.Beide Then
                Dim Naam As String = NoDefaultAddition(AE.Name)
                Dim Address As String = M2FMain.GetValidAddress(AE.Address)

                Resultaat = SaveProcedures.JoinM2F(Naam, Address)
            End If
        ElseIf Adr = OutlookMode.Exchange Then
            LogMessage("AdresMode=Exchange")
            ' Returned for every Weergave, since Exchange entries are not split by display mode.
            Resultaat = AE.Item(PR_SMTP_ADDRESS)
        Else
            LogMessage("AdresMode=<unknown>")
        End If

        LogMethod("AddressEntryWeergave", False)
        Return Resultaat

Err_:
        Logger.ErrorR(Err.Description, Err.Number)
        LogMethod("AddressEntryWeergave", False)
        Exit Function
    End Function

    ''' <summary>
    ''' Returns False only when AE exists and AE.Members is set; a Nothing entry or an error while
    ''' reading Members counts as True, so such entries go on to the AdresMode path.
    ''' </summary>
    Private Function AEMembersIsNothing(ByRef AE As Redemption.AddressEntry) As Boolean
        On Error GoTo L0

        If AE Is Nothing Then Return True
        Return AE.Members Is Nothing

L0:
        Logger.ErrorR("AEMembersIsNothing: " & Err.Description, Err.Number)
        Return True
    End Function

    ''' <summary>
    ''' Reads the address type through PR_ADDRTYPE; 'ex' in any case means Exchange, any other
    ''' readable value IMO, and a read failure, including AE being Nothing, Unknown.
    ''' </summary>
    Private Function AdresMode(ByRef AE As Redemption.AddressEntry) As OutlookMode
        Try
            If StrComp(CStr(AE.Item(PR_ADDRTYPE)), "ex", vbTextCompare) = 0 Then
                AdresMode = OutlookMode.Exchange
            Else
                AdresMode = OutlookMode.IMO
            End If

        Catch ex As Exception
            LogError(ex.Message, "AdresMode")
            AdresMode = OutlookMode.Unknown

        End Try
    End Function

    'EmailBewerkingen.Geadresseerde
    Public Function NoDefaultAddition(ByRef CurrentAddress As String) As String
        ' Each suffix is removed through RemoveMultiple with a case-insensitive compare, so
        ' '(e-mail)' written in lower case is removed as well.
        Dim StringsToRemove(2) As String

        StringsToRemove(0) = "(E-mail)" 'Inde Nederlandse taalversie!!!
        StringsToRemove(1) = "(E-mail 2)" 'Inde Nederlandse taalversie!!!
        StringsToRemove(2) = "(E-mail 3)" 'Inde Nederlandse taalversie!!!

        Return StringManipulations.RemoveMultiple(CurrentAddress, StringsToRemove, CompareMethod.Text)
    End Function

    'EmailBewerkingen
    Friend Function Get_Reference_Token() As String 'akkoord ..07.01.2005
        'M2FMain.BBRecipient, M2FMain.EMailSave(2x), Scanner.GetPrevious, Domeinkiezer.MakeOwnDir, SaveWord.AddBarcode, SaveWord.BuildInBBM, SaveProcedures.Replies
        Return M2FLib.GetRefToken() & Trim(LanReg.REG.Voorloop) & LanReg.REG.BBVoorloopSeparator
    End Function

    'EMailBewerkingen
    Public Function Get_Reference_Token_M2F(ByRef EMail As M2F_Mail, Optional ProjDir As String = "") As String 'akkoord ..05.01.2005
        ' Called by SaveADOData, by M2FMain.Replies, M2FMain.BBRecipient, Domeinkiezer.MakeOwnDir, SaveWord.AddBarcode, SaveWord.BuildInBBM
        Try
            ' A mail filed in a project directory (DirProject) gets the bare reference token with
            ' no prefix.
            If Not EMail Is Nothing Then
                If EMail.DirProject Then
                    Return M2FLib.GetRefToken()
                End If
            End If

            ' The prefix defaults to the registry value; an EMail's ProjectDir replaces the
            ' ProjDir argument.
            Dim Voorloop As String = LanReg.REG.Voorloop

            If Not EMail Is Nothing Then
                ProjDir = EMail.ProjectDir
            End If

            ' With BrievenboekINI set and a 'brievenboek.ini' found at ProjDir plus
            ' GetFlexDBPath(), the prefix comes from the central Flex database when pFlexCentralDB
            ' is set, else from the ini's SETTINGS/RegistratieVoorloop; an empty result reverts to
            ' the registry prefix.
            If LanReg.REG.BrievenboekINI = True Then
                If ProjDir <> "" Then
                    Dim IniFilePad As String = M2FLib.GoodPath(ProjDir, True, "\") & GetFlexDBPath() & "brievenboek.ini"
                    If System.IO.File.Exists(IniFilePad) Then
                        If pFlexCentralDB = True Then
                            Voorloop = FileSystemManipulation.FlexVoorloop()
                        Else
                            Voorloop = INIRegistryLib.GetINIFileValue(IniFilePad, "SETTINGS", "RegistratieVoorloop", "")
                        End If
                        If Voorloop = "" Then Voorloop = LanReg.REG.Voorloop
                    End If
                End If
            End If

            ' Only the UseDB branch uses the looked-up prefix, as token + trimmed prefix +
            ' separator; without UseDB the plain registry prefix is returned.
            If LanReg.REG.UseDB = True Then
                Return M2FLib.GetRefToken() & Trim(Voorloop) & LanReg.REG.BBVoorloopSeparator
            Else
                Return LanReg.REG.Voorloop
            End If

        Catch ex As Exception
            LogError(ex.Message, "Get_Reference_Token_M2F")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Turns the FlexDB setting into a folder: when it names a .mdb file, everything after the last
    ''' '\' is cut, and a final 'data\' folder is removed too. Example: 'Flex\Data\flex.mdb' becomes
    ''' 'Flex\Data\', whose last six characters lower-cased are '\data\', so Left(10 - 5) gives
    ''' 'Flex\'. Values not ending in '.mdb' are returned unchanged.
    ''' </summary>
    Private Function GetFlexDBPath() As String
        Try
            Dim Result As String = LanReg.REG.FlexDB

            If Right(Result.ToLower, 4) Like ".mdb" Then 'Filename is included!
                Dim Pos As Short = InStrRev(Result, "\")
                If Pos > 0 Then 'foutafhandeling
                    Result = Left(Result, Pos)

                    If LCase(Right(Result, 6)) Like "\data\" Then
                        Result = Left(Result, Len(Result) - 5)
                    End If
                End If
            End If

            Return Result

        Catch ex As Exception
            LogError(ex.Message, "GetFlexDBPath")
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Looks up the folder path stored for a MAPI folder name in LanReg.REG.MAPIFolder. A path that
    ''' FileSystemManipulation.isPath rejects is removed from the stored list and '' is returned, so
    ''' such an entry is dropped on first lookup.
    ''' </summary>
    Public Function GetFolderMAPIFromReg(MAPIFolderName As String) As String '29.03.2005
        'akkoord..13.08.2002

        'Called by EMailSaveREG & Routine & SOE_setup.EMailSaveREGDeployment
        'Gets reference from REGISTRY to MAPIFolder if MAPIFolder is required but missing
        Dim MAPIFolderList As String
        Dim Rentmp As Object
        Dim PosEnd As Short
        Dim Result As String
        Dim mapimap As String 'default=GlobalValue

        ' These empty checks run before On Error and LogMethod, so these exits are not logged.
        If MAPIFolderName Like "" Then Return ""
        mapimap = LanReg.REG.MAPIFolder

        If mapimap Like "" Then Return ""
        On Error GoTo Err_

        LogMethod("GetFolderMAPIFromReg")
        LogValue("MAPIFolderName", MAPIFolderName)
        LogValue("MapiFolderList", mapimap)

        MAPIFolderList = mapimap
        ' Each piece is one 'name*:*path' entry; pieces without the separator are ignored.
        For Each Rentmp In Split(MAPIFolderList, MAPIDelimiter)
            PosEnd = InStr(CStr(Rentmp), MAPISeparator, vbBinaryCompare)
            If PosEnd > 0 Then
                ' Names are compared case-insensitively with the text before the first '*:*'; the
                ' path is everything after it, trimmed.
                If StrComp(MAPIFolderName, Left(CStr(Rentmp), PosEnd - 1), vbTextCompare) = 0 Then
                    Result = Trim(Mid(CStr(Rentmp), (PosEnd + Len(MAPISeparator))))
                    If FileSystemManipulation.isPath(Result, False, False, False) = False Then
                        ' Removal example: in 'Inbox*:*C:\A*|*Sent*:*C:\B' a rejected 'Sent' entry
                        ' is found at 16; Left(15) plus the rest gives 'Inbox*:*C:\A*|*', and the
                        ' trailing-delimiter check trims it to 'Inbox*:*C:\A'. An entry at
                        ' position 1 is cut off together with the delimiter after it.
                        PosEnd = InStr(mapimap, CStr(Rentmp), vbBinaryCompare)
                        If PosEnd = 1 Then
                            mapimap = Mid$(mapimap, (Len(Rentmp) + 1))
                            If Left(mapimap, Len(MAPIDelimiter)) = MAPIDelimiter Then
                                mapimap = Mid(mapimap, (Len(MAPIDelimiter) + 1))
                            End If
                        Else
                            If PosEnd > 1 Then 'middle
                                mapimap = Left(mapimap, PosEnd - 1) & Mid(mapimap, (PosEnd + Len(Rentmp)))
                            End If
                        End If
                        ' Collapsing doubled delimiters closes the gap left when a middle entry is
                        ' taken out.
                        mapimap = StringManipulations.MyReplace(mapimap, MAPIDelimiter & MAPIDelimiter, MAPIDelimiter, vbBinaryCompare)
                        If mapimap Like "" = False Then
                            If Right(mapimap, Len(MAPIDelimiter)) = MAPIDelimiter Then
                                mapimap = Left(mapimap, Len(mapimap) - Len(MAPIDelimiter))
                            End If
                        End If
                        ' The shortened list is written back before '' is returned.
                        LanReg.REG.MAPIFolder = mapimap
                        Result = ""
                    End If
                    GetFolderMAPIFromReg = Result
                    LogMethod("GetFolderMAPIFromReg [" & GetFolderMAPIFromReg & "]", False)
                    Exit Function
                End If
            End If
        Next
        GetFolderMAPIFromReg = ""
        LogMethod("GetFolderMAPIFromReg [empty]", False)
        Exit Function

Err_:
        Logger.ErrorR(Err.Description, Err.Number)
        LogMethod("GetFolderMAPIFromReg", False)
        Exit Function
    End Function

    ''' <summary>
    ''' Stores or replaces the path for a MAPI folder name in the same 'name*:*path' list; both
    ''' arguments must be non-empty.
    ''' </summary>
    Public Sub AddFolderMAPIToReg(ByRef MAPIFolderName As String, ByRef FolderPath As String) '29.03.2005
        'akkoord..13.08.2002

        'Called by addtoreg & routine
        Dim NewMAPIFolder As String
        Dim MAPIFolderList As String
        Dim ID As Object
        Dim PosEnd As Short

        If MAPIFolderName Like "" Then Exit Sub
        If FolderPath Like "" Then Exit Sub

        MAPIFolderList = LanReg.REG.MAPIFolder

        If MAPIFolderList Like "" Then
            LanReg.REG.MAPIFolder = (MAPIFolderName & MAPISeparator & FolderPath)
            Exit Sub
        End If

        For Each ID In Split(MAPIFolderList, MAPIDelimiter)
            PosEnd = InStr(CStr(ID), MAPISeparator, vbBinaryCompare)
            If PosEnd > 0 Then
                ' A matching name (case-insensitive) has its whole entry text replaced through
                ' MyReplace, and the list is saved at once.
                If StrComp(MAPIFolderName, Left(CStr(ID), PosEnd - 1), vbTextCompare) = 0 Then
                    NewMAPIFolder = MAPIFolderName & MAPISeparator & FolderPath
                    MAPIFolderList = StringManipulations.MyReplace(MAPIFolderList, CStr(ID), NewMAPIFolder, vbTextCompare)
                    LanReg.REG.MAPIFolder = MAPIFolderList
                    Exit Sub
                End If
            End If
        Next

        ' An unknown name is appended after a '*|*' delimiter.
        LanReg.REG.MAPIFolder = MAPIFolderList & MAPIDelimiter & MAPIFolderName & MAPISeparator & FolderPath
    End Sub
    ''' <summary>
    ''' Decides from domains whether a mail stays within the company extensions from
    ''' M2FLib.GetBedrijfsExtensie, a ';'-separated list. It returns True only when every collected
    ''' domain, recipients plus the sender unless ExcludeSender is set, matches an extension or is
    ''' in Exchange form; one other domain, no domains, no extension, or an error give False.
    ''' </summary>
    Public Function InternalMail(ByRef M2FMail As M2F_Mail, Optional ExcludeSender As Boolean = False) As Boolean
        Dim Stap As String = "a"

        Try
            LogMethod("InternalMail")
            Dim BedrijfsExtensie As String = M2FLib.GetBedrijfsExtensie()
            If BedrijfsExtensie Like "" Then Return False

            Dim BedrijfsDeel() As String
            Dim Ontvanger() As String
            Dim AdresList As String = ""
            Dim Internal As Boolean = True
            Dim AdresToCheck As String
            Dim IsInternal As Boolean = False

            LogValue("GetBedrijfsExtensie", BedrijfsExtensie)
            BedrijfsDeel = Split(BedrijfsExtensie, AD)
            Try
                Stap &= "b"
                ' A resolution failure is logged and ignored; unresolved recipients are still
                ' checked below.
                M2FMail.oRDOMail.Recipients.ResolveAll()
            Catch ex As Exception
                Stap &= "c"
                LogError(ex.Message, "M2FMail.oRDOMail.Recipients.ResolveAll()")
            End Try

            For Each Onvanger As Redemption.RDORecipient In M2FMail.oRDOMail.Recipients
                Stap &= "d"
                AdresToCheck = ""
                ' Address to check: the recipient's Name if it is a valid address, else its
                ' SMTPAddress, else its validated Address; recipients with none of these are
                ' skipped.
                If M2FMain.IsValidEmailFormat(Onvanger.Name) Then AdresToCheck = Onvanger.Name

                If AdresToCheck = "" Then
                    Stap &= "e"
                    If M2FMain.IsValidEmailFormat(Onvanger.SMTPAddress) Then AdresToCheck = Onvanger.SMTPAddress
                End If

                If AdresToCheck = "" Then
                    Stap &= "f"
                    If M2FMain.IsValidEmailFormat(M2FMain.GetValidAddress(Onvanger.Address)) Then AdresToCheck = M2FMain.GetValidAddress(Onvanger.Address)
                End If

                If AdresToCheck <> "" Then
                    Stap &= "g"
                    If AdresToCheck.StartsWith("'") And AdresToCheck.EndsWith("'") Then
                        AdresToCheck = AdresToCheck.Substring(1, AdresToCheck.Length - 2)
                    End If
                    AdresList &= StringManipulations.GetFromWhere(AdresToCheck, DS, True) & AD
                End If
                Stap &= "h"
            Next

            If ExcludeSender = False Then
                Stap &= "i"
                If M2FMail.oRDOMail.Sender Is Nothing = False Then
                    ' The sender's part is appended last, without a trailing ';'.
                    AdresList &= StringManipulations.GetFromWhere(M2FMail.oRDOMail.Sender.SMTPAddress, DS, True)
                End If
            End If

            If AdresList = "" Then
                Stap &= "j"
                Internal = True
            Else
                Stap &= "k"
                Ontvanger = Split(AdresList, AD)
                Internal = True
                ' Internal means 'not yet shown to be company-side': each entry resets it to True,
                ' Exchange-form entries and case-insensitive matches with an extension set it to
                ' False, and the first entry left True ends the loop. Example: extensions 'X;Y'
                ' and domain parts X and Z: Z matches nothing, the loop stops with Internal True
                ' and the mail is not internal.
                For ID = LBound(Ontvanger) To UBound(Ontvanger)
                    Stap &= "l"
                    If Ontvanger(ID) = "" Then Continue For

                    Stap &= "m"
                    Internal = True

                    If InStr(Ontvanger(ID), "/O=") > 0 Or InStr(Ontvanger(ID), "/OU=") > 0 Or InStr(Ontvanger(ID), "/CN=") > 0 Then
                        'This is an exchange adress format, so it's always EXTERN!!
                        Stap &= "n"
                        LogValue("InternalMail>Exchange adres internal", Ontvanger(ID))
                        Internal = False
                    Else
                        Stap &= "o"
                        For ID2 = LBound(BedrijfsDeel) To UBound(BedrijfsDeel)
                            If Trim(BedrijfsDeel(ID2)) = "" Then Continue For
                            Stap &= "p"
                            If StrComp(Ontvanger(ID), BedrijfsDeel(ID2), vbTextCompare) = 0 Then
                                Stap &= "q"
                                LogValue("InternalMail>owndomain adres internal", Ontvanger(ID))
                                Internal = False
                            End If
                        Next
                    End If
                    If Internal = True Then
                        Stap &= "r"
                        Exit For
                    End If
                Next
            End If

            Stap &= "s"
            ' The flag is inverted here, so an empty AdresList, which leaves Internal True, also
            ' yields False.
            IsInternal = Not Internal

            LogValue("InternalMail", IsInternal.ToString)
            Return IsInternal

        Catch ex As Exception
            LogError(ex.Message)
            Return False

        Finally
            LogMethod("InternalMail (" & Stap & ")", False)

        End Try
    End Function

    'Reversing conversion performed in M2FMain:SaveToDisk
    Friend Sub CompressUpdateAndRepair()
        ' Skipped once MRUsChecked2 reads 'true'; a run that finds any of the four lists sets that
        ' flag.
        If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MRUsChecked2", "").ToLower = "true" Then Exit Sub
        Dim STAP As String = "a"
        Try
            LogMethod("CompressUpdateAndRepair")
            Dim FinalResult As Boolean = False
            ' '-1' is the default returned for a missing value, so each list is only processed
            ' when it is stored.
            Dim mapiInfo As String = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "EmailFolder", "-1", Nothing)
            Dim Stap1 As clsLargeRegVals
            Dim Stap2 As New List(Of clsLargeRegVals)

            If Not mapiInfo = "-1" Then
                'String reversal, see GetPrevious & AddPrevious
                '[IN = FROM | OUT = TO]
                STAP &= "b"
                LogMessage("Compressing and saving 'EmailFolder'")
                'Type 1 email part is followed by "*"
                For Each OuterGroup In Split(mapiInfo, SepExternal, , vbTextCompare)
                    If OuterGroup = "" Then Continue For
                    Stap1 = New clsLargeRegVals(Split(OuterGroup, SepInternal, , vbTextCompare)(0), Split(OuterGroup, SepInternal, , vbTextCompare)(1))
                    If Stap1.MailAddress = "" Then Continue For 'Skip as nonexistent
                    If Stap1.MailAddress.StartsWith(DS) Then Stap1.MailAddress = Stap1.MailAddress.Substring(1)
                    If Stap1.MailAddress.Contains(AD) Then Stap1.MailAddress = Stap1.MailAddress.Substring(0, Stap1.MailAddress.IndexOf(AD))
                    If M2FMain.IsValidEmailFormat(Stap1.MailAddress) = False Then Continue For

                    'Type 2 email part is followed by folder
                    If Stap1.MailPath = "" Then Continue For 'Skip as nonexistent
                    Stap1.MailPath = M2FLib.GoodPath(Stap1.MailPath, True, "\")
                    Stap2.Add(Stap1)
                Next

                ' Sorting by lower-cased address brings duplicates next to each other; the
                ' backward loop then removes every later neighbour equal ignoring case, leaving
                ' one entry per address. Which duplicate survives is not fixed, because List.Sort
                ' is not stable.
                Stap2.Sort(Function(x, y) x.MailAddress.ToLower.CompareTo(y.MailAddress.ToLower))
                For i = Stap2.Count - 2 To 0 Step -1
                    If StrComp(Stap2.Item(i).MailAddress, Stap2.Item(i + 1).MailAddress, vbTextCompare) = 0 Then Stap2.RemoveAt(i + 1)
                Next

                mapiInfo = ""
                For i = 0 To Stap2.Count - 1
                    mapiInfo &= Stap2.Item(i).MailAddress & SepInternal & Stap2.Item(i).MailPath & SepExternal
                Next
                ' Only the final '|' is cut, and only when at least one entry was written.
                If Stap2.Count > 0 Then mapiInfo = mapiInfo.Substring(0, mapiInfo.Length - SepExternal.Length)

                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "EmailFolder", mapiInfo, Microsoft.Win32.RegistryValueKind.String)
                LogMessage("Ready")
                FinalResult = True
            End If

            mapiInfo = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Dir1Connection", "-1", Nothing)

            If Not mapiInfo = "-1" Then
                STAP &= "c"
                LogMessage("Compressing and saving 'Dir1Connection'")

                Stap2.Clear()
                ' Dir1Connection and Dir2Connection use the '@domain;subdir' layout of Domein;
                ' entries are validated as in UpdateDomain, sorted and deduplicated by domain, and
                ' joined without separators since each domain begins with '@'.
                For Each OuterGroup In Split(mapiInfo, "@")
                    If OuterGroup = "" Then Continue For
                    If Not OuterGroup.Contains(AD) Then Continue For
                    Stap1 = New clsLargeRegVals()
                    Stap1.DomainName = Split(OuterGroup, AD)(0)
                    Stap1.SubdirName = Split(OuterGroup, AD)(1)
                    If Stap1.DomainName = "" Or Stap1.SubdirName = "" Then Continue For
                    If Not Stap1.DomainName.StartsWith(DS) Then Stap1.DomainName = DS & Stap1.DomainName
                    Stap1.DomainName = Stap1.DomainName.Replace("'", "") 'Bug fix for one tester that entered "'" in the given domain name.
                    If Not M2FMain.IsValidEmailFormat("info" & Stap1.DomainName) Then Continue For
                    Stap2.Add(Stap1)
                Next

                Stap2.Sort(Function(x, y) x.DomainName.ToLower.CompareTo(y.DomainName.ToLower))
                For i = Stap2.Count - 2 To 0 Step -1
                    If StrComp(Stap2.Item(i).DomainName, Stap2.Item(i + 1).DomainName, vbTextCompare) = 0 Then Stap2.RemoveAt(i + 1)
                Next

                mapiInfo = ""
                For i = 0 To Stap2.Count - 1
                    mapiInfo &= Stap2.Item(i).DomainName & AD & Stap2.Item(i).SubdirName
                Next

                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Dir1Connection", mapiInfo, Microsoft.Win32.RegistryValueKind.String)
                LogMessage("Ready")
                FinalResult = True
            End If

            mapiInfo = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Dir2Connection", "-1", Nothing)

            If Not mapiInfo = "-1" Then
                STAP &= "d"
                LogMessage("Compressing and saving 'Dir2Connection'")

                Stap2.Clear()
                ' Same parsing, validation, sorting and deduplication as for Dir1Connection.
                Dim mapiInfo2 = Split(mapiInfo, "@")
                STAP &= "e"
                For Each OuterGroup In mapiInfo2
                    If OuterGroup = "" Then Continue For
                    If Not OuterGroup.Contains(AD) Then Continue For
                    Stap1 = New clsLargeRegVals()
                    Stap1.DomainName = Split(OuterGroup, AD)(0)
                    Stap1.SubdirName = Split(OuterGroup, AD)(1)
                    If Stap1.DomainName = "" Or Stap1.SubdirName = "" Then Continue For
                    If Not Stap1.DomainName.StartsWith(DS) Then Stap1.DomainName = DS & Stap1.DomainName
                    Stap1.DomainName = Stap1.DomainName.Replace("'", "") 'Bug fix for one tester that entered "'" in the given domain name.
                    If Not M2FMain.IsValidEmailFormat("info" & Stap1.DomainName) Then Continue For
                    Stap2.Add(Stap1)
                Next
                STAP &= "f"
                Stap2.Sort(Function(x, y) x.DomainName.ToLower.CompareTo(y.DomainName.ToLower))
                STAP &= "g"
                For i = Stap2.Count - 2 To 0 Step -1
                    If StrComp(Stap2.Item(i).DomainName, Stap2.Item(i + 1).DomainName, vbTextCompare) = 0 Then Stap2.RemoveAt(i + 1)
                Next
                STAP &= "h"
                mapiInfo = ""
                For i = 0 To Stap2.Count - 1
                    mapiInfo &= Stap2.Item(i).DomainName & AD & Stap2.Item(i).SubdirName
                Next

                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "Dir2Connection", mapiInfo, Microsoft.Win32.RegistryValueKind.String)
                LogMessage("Ready")
                FinalResult = True
            End If

            mapiInfo = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", "-1", Nothing)

            If Not mapiInfo = "-1" Then
                STAP &= "i"
                LogMessage("Compressing and saving 'MRUFolderList'")
                Dim PathIndex As Integer = -1

                Stap2.Clear()
                ' MRUFolderList keeps its order: PathIndex records each path's original position,
                ' a sort by path removes case-insensitive duplicates, and a second sort by
                ' PathIndex restores the order. Example: 'C:\A|C:\B|c:\a' becomes two entries, the
                ' A path first and then the B path.
                PathIndex = 0
                For Each OuterGroup In Split(mapiInfo, SepExternal)
                    If OuterGroup = "" Then Continue For
                    OuterGroup = M2FLib.GoodPath(OuterGroup, True, "\")
                    Stap1 = New clsLargeRegVals(OuterGroup, PathIndex)
                    Stap2.Add(Stap1)
                    PathIndex += 1
                Next

                Stap2.Sort(Function(x, y) x.MailPath.ToLower.CompareTo(y.MailPath.ToLower))

                For i = Stap2.Count - 2 To 0 Step -1
                    If Stap2.Item(i).MailPath.ToLower = Stap2.Item(i + 1).MailPath.ToLower Then Stap2.RemoveAt(i + 1)
                Next

                Stap2.Sort(Function(x, y) x.PathIndex.CompareTo(y.PathIndex))

                mapiInfo = ""
                For i = 0 To Stap2.Count - 1
                    mapiInfo = mapiInfo & Stap2.Item(i).MailPath & SepExternal
                Next
                ' SepExternal and AD are both one character long, so this trims the final '|'.
                If Stap2.Count > 0 Then mapiInfo = mapiInfo.Substring(0, mapiInfo.Length - AD.Length)

                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", mapiInfo, Microsoft.Win32.RegistryValueKind.String)
                LogMessage("Ready")
                FinalResult = True
            End If

            LogMessage("End checks and saving 'MRUsChecked2'")
            ' Writes 'True' only if at least one list was found; otherwise 'False' is stored and
            ' the next call runs the checks again.
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MRUsChecked2", FinalResult.ToString, Microsoft.Win32.RegistryValueKind.String)

        Catch ex As Exception
            LogError(ex.Message)
        Finally
            ' The wait cursor is reset on every exit path.
            Application.UseWaitCursor = False
            LogMethod("CompressUpdateAndRepair (" & STAP & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only absolute drive paths: the first three characters must be a letter, ':' and '\',
    ''' and the rest may not contain invalid path characters or any of : / ? * ". 'C:\Mail\A' passes
    ''' while 'C:\a:b' and 'C:/x' fail; a path shorter than three characters makes Substring throw
    ''' and returns False.
    ''' </summary>
    Friend Function IsValidPath(FolderPath As String) As Boolean
        Try

            Dim regexItem As New Regex("^[a-zA-Z]:\\$")

            If Not regexItem.IsMatch(FolderPath.Substring(0, 3)) Then Return False

            Dim InvalidChars As String = New String(System.IO.Path.GetInvalidPathChars)
            InvalidChars &= ":/?*"""

            Dim BadCharMatcher As New Regex("[" + Regex.Escape(InvalidChars) + "]")
            If BadCharMatcher.IsMatch(FolderPath.Substring(3, FolderPath.Length - 3)) Then Return False

            Return True

        Catch ex As Exception
            LogError(ex.Message, "IsValidPath (" & FolderPath & ")")
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Holds one parsed registry entry for the list routines: address and path for EmailFolder,
    ''' domain and subfolder for the Dir connection strings, and path and original position for
    ''' MRUFolderList. The two two-argument constructors differ only in the type of the second
    ''' parameter, String or Integer.
    ''' </summary>
    Friend Class clsLargeRegVals
        Friend Sub New()
        End Sub

        Friend Sub New(MailAddress As String, MailPath As String)
            m_MailAddress = MailAddress
            m_MailPath = MailPath
        End Sub

        Friend Sub New(MailPath As String, PathIndex As Integer)
            m_MailPath = MailPath
            m_PathIndex = PathIndex
        End Sub

        Private m_MailAddress As String = ""
        Private m_MailPath As String = ""
        ''' <summary>
        ''' -1 marks an instance that was not created with a position.
        ''' </summary>
        Private m_PathIndex As Integer = -1

        Private m_DomainName As String = ""
        Private m_SubdirName As String = ""

        Friend Property MailAddress() As String
            Get
                Return m_MailAddress
            End Get
            Set
                m_MailAddress = Value
            End Set
        End Property

        Friend Property MailPath() As String
            Get
                Return m_MailPath
            End Get
            Set
                m_MailPath = Value
            End Set
        End Property

        Friend Property PathIndex() As Integer
            Get
                Return m_PathIndex
            End Get
            Set
                m_PathIndex = Value
            End Set
        End Property

        Friend Property DomainName() As String
            Get
                Return m_DomainName
            End Get
            Set
                m_DomainName = Value
            End Set
        End Property

        Friend Property SubdirName() As String
            Get
                Return m_SubdirName
            End Get
            Set
                m_SubdirName = Value
            End Set
        End Property
    End Class
End Module
