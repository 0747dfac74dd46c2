' Builds the pieces of file names for saving mail items and their attachments, and extracts body
' text and a usable date from a mail. ConstructFileNameParts is the core. It puts together a
' subject part, an attachment marker, a sender or recipient part, an optional date part and a
' prefix into a FileName_Data. It then shortens them to fit a length budget, and hands the
' resulting MaxAtt back to its caller. ConstructFileName reuses those parts and only swaps in the
' extension for the chosen save type. ConstructAttachmentName uses the mail's stored
' FileName.SndRecPart to name an attachment, and GetAttPrefix supplies its configured prefix.
Imports Redemption
Imports System.Runtime.InteropServices

Partial Module SaveProcedures

    Public Function GetFullBody(ByVal EMail As M2F_Mail) As String
        Try
            Dim bodyText As String = ""
            If EMail.Body = "" AndAlso EMail.HTMLBody <> "" Then
                ' The HTML body is reassigned on the Redemption item only when the plain body is
                ' empty, an HTML body exists and a Redemption item is attached; the plain Body is
                ' read afresh on the next line.
                If Not EMail.oRDOMail Is Nothing Then
                    EMail.oRDOMail.HTMLBody = EMail.oRDOMail.HTMLBody
                End If
            End If
            bodyText = EMail.Body
            If bodyText <> "" Then
                bodyText = MyReplace(bodyText, "'", "'", CompareMethod.Binary)
                bodyText = MyReplace(bodyText, Chr(34), Chr(34), CompareMethod.Binary)
                bodyText = MyReplace(bodyText, "*", "*", CompareMethod.Binary)
                ' Any Chr(18) character in the body becomes an apostrophe; the other replacements
                ' run on every non-empty body.
                If InStr(bodyText, Chr(18)) > 0 Then
                    bodyText = MyReplace(bodyText, Chr(18), "'", CompareMethod.Binary)
                End If
            End If
            GetFullBody = bodyText
        Catch ex As Exception
            LogError(ex.Message, "GetFullBody")
            GetFullBody = ""
        End Try
    End Function

    ''' <summary>
    ''' Prefers the HTML body and falls back to the plain Body when HTML is empty, so a plain-text
    ''' mail still returns its text.
    ''' </summary>
    Public Function GetHTMLBody(ByVal EMail As M2F_Mail) As String
        Try
            LogMethod("GetHTMLBody", True)
            Dim hBody As String = ""
            If EMail.HTMLBody = "" Then
                hBody = EMail.Body
            Else
                hBody = EMail.HTMLBody
            End If
            GetHTMLBody = hBody
        Catch ex As Exception
            LogError(ex.Message, "")
            GetHTMLBody = ""
        Finally
            LogMethod("GetHTMLBody", False)
        End Try
    End Function

    Public Function EMailDate(ByRef EMail As M2F_Mail) As Date
        Dim mailDate As Date = Now
        Try
            ' VB's And binds tighter than Or, so this reads as ItemSending Or (no sender address
            ' And no sender name); either case dates the mail at the current time.
            If EMail.ItemSending Or EMail.MySender = "" And EMail.MySenderName = "" Then
                mailDate = Now
            ElseIf (EMail.SentOn = CDate("1999-01-01") Or EMail.SentOn = CDate("1619-04-05")) Then
                mailDate = Now
            ElseIf DateDiff("yyyy", Now, EMail.SentOn) > 1 Then
                If EMail.ReceivedOn = CDate("1999-01-01") Or EMail.ReceivedOn = CDate("1619-04-05") Then
                    mailDate = Now
                Else
                    mailDate = EMail.ReceivedOn
                End If
            Else
                mailDate = EMail.SentOn
            End If
            EMailDate = mailDate
        Catch ex As Exception
            LogError(ex.Message, "EMailDate")
            EMailDate = mailDate
        End Try
    End Function

    ''' <summary>
    ''' Maps each attachment save state to its text name; any value outside the four cases gets the
    ''' fixed fallback text.
    ''' </summary>
    Private Function GetStatus(ByRef saveStatus As M2F_Attachment.AttachmentSaveIO) As String
        Select Case saveStatus
            Case M2F_Attachment.AttachmentSaveIO.IODont
                GetStatus = "IODont"
            Case M2F_Attachment.AttachmentSaveIO.IOWant
                GetStatus = "IOWant"
            Case M2F_Attachment.AttachmentSaveIO.IOSaved
                GetStatus = "IOSaved"
            Case M2F_Attachment.AttachmentSaveIO.IOError
                GetStatus = "IOerror"
            Case Else
                GetStatus = "KAN NIET!!!"
        End Select
    End Function

    ''' <summary>
    ''' Reuses ConstructFileNameParts and then replaces the msg extension it sets with the one for
    ''' FileType. A failure yields an empty FileName_Data.
    ''' </summary>
    Private Function ConstructFileName(ByRef EMail As M2F_Mail,
                                        ByRef FileType As SaveProcedures.SaveAsOption,
                                        ByVal Meta As mcInterface.FCMeta,
                                        ByRef MaxAtt As Integer) As M2F_Mail.FileName_Data
        Try
            Dim ConName As New M2F_Mail.FileName_Data
            ConName = ConstructFileNameParts(EMail, Meta, MaxAtt)
            ConName.Extension = GetExt(FileType)
            ConstructFileName = ConName
        Catch ex As Exception
            LogError(ex.Message, "ConstructFileName")
            ConstructFileName = New M2F_Mail.FileName_Data
        End Try
    End Function

    Public Function ConstructFileNameParts(ByRef EMail As M2F_Mail, ByRef Meta As mcInterface.FCMeta, ByRef MaxAtt As Integer) As M2F_Mail.FileName_Data
        ' suffix collects one letter per branch reached and is only used in the error log, so a
        ' failure message shows how far the build got. For example, an outgoing mail with an empty
        ' title fails after "ab".
        Dim suffix As String = "a"
        Try
            Dim myMsgFromPart As String, myMsgSrcFil As String
            Dim signOpen As String, signClose As String
            Dim myMail_To As String
            Dim myProjectpart As String
            Dim mDateTimePart As String
            Dim AttStatus As String
            Dim myMsgAttPart As String
            Dim myRecips As List(Of String)
            myProjectpart = ""
            myMsgAttPart = ""
            mDateTimePart = ""
            Dim MyFileName As New M2F_Mail.FileName_Data
            myRecips = New List(Of String)
            AttStatus = ""
            signOpen = EMail.Settings.SignOpen
            signClose = EMail.Settings.SignClose
            Dim mPrefix As String
            mPrefix = ""
            ' Outgoing mail starts the sender/recipient part with the "to" sign, other mail with
            ' the "from" sign. A non-empty pSignTo or pSignFrom overrides the value from Settings.
            If EMail.MailStatus(False) = M2F_Mail.M2F_MailStatus.Outgoing Then
                suffix += "b"
                If pSignTo Like "" Then
                    myMsgFromPart = EMail.Settings.SignTo
                Else
                    myMsgFromPart = pSignTo
                End If
            Else
                suffix += "c"
                If pSignFrom Like "" Then
                    myMsgFromPart = EMail.Settings.SignFrom
                Else
                    myMsgFromPart = pSignFrom
                End If
            End If
            ' An empty title, or a title of exactly two Chr(1) characters, falls back to resource
            ' caption 103; any other title is cleaned and filtered.
            If EMail.FileTitle Like "" Then
                myMsgSrcFil = LAN().ResString(103, ILang.ResStringType.RSCaptions, Nothing)
            ElseIf EMail.FileTitle = Chr(1) & Chr(1) Then
                suffix += "d"
                myMsgSrcFil = LAN().ResString(103, ILang.ResStringType.RSCaptions, Nothing)
            Else
                suffix += "e"
                ' The cleaned title is written back to the mail object, so the change persists
                ' even if a later step fails.
                EMail.FileTitle = RemoveFromNew(EMail.FileTitle, " >]")
                EMail.FileTitle = RemoveFromNew(EMail.FileTitle, ">]")
                myMsgSrcFil = FilterName(EMail.FileTitle)
            End If
            ' When the mail has a file reference, the reference token is removed from the title
            ' and the reference is appended to the end without a separator. x stays 0 when no
            ' token source applies, which leaves the title untouched.
            If EMail.FileRef <> "" Then
                Dim x As Integer
                suffix += "f"
                If REG().BrievenboekINI Or REG().AddProject2Subject Then
                    If REG().UseDB Then
                        If GetRefToken() <> "" Then
                            x = InStr(myMsgSrcFil, GetRefToken)
                        End If
                    ElseIf REG().Voorloop <> "" Then
                        x = InStr(myMsgSrcFil, REG().Voorloop)
                    End If
                Else
                    x = InStr(myMsgSrcFil, Get_Reference_Token)
                End If

                ' Trace with token "REF" and title "Offer REF123 draft": x is 7 and bb becomes
                ' "123 draft". bb is then cut from its first space to " draft", giving "Offer
                ' draft". In the BrievenboekINI/AddProject2Subject branch bb is empty, so
                ' everything from the token on is dropped.
                If x > 0 Then
                    Dim bb As String
                    If REG().BrievenboekINI Or REG().AddProject2Subject Then
                        bb = ""
                    Else
                        bb = Mid(myMsgSrcFil, x + Len(Get_Reference_Token))
                    End If
                    If InStr(bb, " ") > 0 Then
                        bb = Mid(bb, InStr(bb, " "))
                    Else
                        bb = ""
                    End If
                    myMsgSrcFil = Trim(Left(myMsgSrcFil, x - 1)) & bb
                End If
                myProjectpart = EMail.FileRef
            End If
            myMsgSrcFil = Trim(myMsgSrcFil & myProjectpart)
            myMsgSrcFil = FilterName(myMsgSrcFil)
            Dim hasAttachment As Boolean
            hasAttachment = False
            ' Only an entry whose InlineStatus marks it as a real attachment sets the marker;
            ' Nothing entries are skipped and the loop stops at the first match.
            For x As Integer = 0 To EMail.MyAttachments.Count - 1
                suffix += "g"
                If Not EMail.MyAttachments(x) Is Nothing Then
                    If EMail.MyAttachments(x).InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment Then
                        hasAttachment = True : Exit For
                    End If
                End If
            Next
            If hasAttachment Then
                suffix += "h"
                myMsgAttPart = " " & signOpen & "A" & signClose
            End If

            MyFileName.MsgSubjectPart = Trim(myMsgSrcFil & myMsgAttPart)
            MyFileName.MsgSubjectPart = RemoveFromNew(MyFileName.MsgSubjectPart, " >]")
            ' The date part is dropped when the prefix date format already uses every date-time
            ' element, so the date does not appear twice.
            Dim b4 As Boolean = EMail.Settings.DateInFileName
            If REG().UsePrefix And REG().PrefixDate <> "" And b4 Then
                suffix += "i"
                If AllDateTimeElementsUsed(REG().PrefixDate) Then
                    b4 = False
                End If
            End If

            If b4 Then
                suffix += "j"
                EMail.MyDateTime = EMailDate(EMail)
                mDateTimePart = Conversions.M2FDateFormat(EMail.MyDateTime, False)
            End If
            MyFileName.DateTimePart = mDateTimePart
            ' If the cached recipient list is Nothing or empty, it is reused as is; otherwise the
            ' names are collected from the Redemption recipients.
            If EMail.MyRecipients(False) Is Nothing OrElse EMail.MyRecipients(False).Count = 0 Then
                suffix += "k"
                If Not EMail.MyRecipients(False) Is Nothing Then myRecips = EMail.MyRecipients(False)
            Else
                suffix += "l"
                Dim mFTE As String = ""
                Dim bedrijfsextensie As String = GetBedrijfsExtensie()
                For Each recipient As Redemption.RDORecipient In EMail.oRDOMail.Recipients
                    suffix += "m"
                    AttStatus = recipient.Name
                    mFTE = ""
                    ' With a company extension configured, each non-GAL recipient's SMTP address
                    ' is tried through four sources in turn, each swallowing its own exception.
                    ' GAL users are never filtered out.
                    If recipient.Type <> MAPI_TYPE.GAL_USER And bedrijfsextensie <> "" Then
                        Try
                            mFTE = recipient.SMTPAddress
                        Catch ex As Exception
                        End Try
                        If mFTE = "" Then
                            Try
                                mFTE = recipient.Address
                            Catch ex As Exception
                            End Try
                        End If
                        If mFTE = "" Then
                            Try
                                mFTE = recipient.AddressEntry.SMTPAddress
                            Catch ex As Exception
                            End Try
                        End If
                        If mFTE = "" Then
                            Try
                                mFTE = CObj(recipient.AddressEntry).getexchangeuser.primarysmtpaddress
                            Catch ex As Exception
                            End Try
                        End If
                        If M2FMain.IsValidEmailFormat(mFTE) Then
                            mFTE = mFTE.Substring(mFTE.IndexOf("@"))
                            If mFTE <> "" Then
                                If bedrijfsextensie.ToLower.Contains(mFTE.ToLower) Then
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                    ' The display name is cut at its first "(" and then loses quotes only when it
                    ' both starts and ends with one. "'Sales Desk' (HQ)" becomes "Sales Desk", but
                    ' "'Sales Desk (HQ)'" keeps its opening quote.
                    If AttStatus.ToString <> "" Then
                        suffix += "n"
                        If InStr(AttStatus, "(") > 0 Then
                            AttStatus = Trim(Left(AttStatus, InStr(AttStatus, "(") - 1))
                        End If
                        If AttStatus.StartsWith("'") And AttStatus.EndsWith("'") Then
                            AttStatus = AttStatus.Substring(1, AttStatus.Length - 2)
                        End If
                        myRecips.Add(AttStatus)
                    End If
                Next
            End If
            suffix += "o"
            ' If no recipient survived, the address list is rebuilt and stored on the mail, and
            ' only its first entry is used.
            If myRecips.Count = 0 Then
                suffix += "p"
                EMail.MyRecipients(False) = OntvangersEMailWeergaveList(EMail, EmailBewerkingen.EMailWeergave.Adres, True, False, False)
                If Not EMail.MyRecipients(False) Is Nothing Then
                    If EMail.MyRecipients(False).Count > 0 Then
                        If EMail.MyRecipients(False)(0).ToString <> "" Then
                            myRecips.Add(EMail.MyRecipients(False)(0).ToString)
                        End If
                    End If
                End If
            End If

            ' A metadata name change with a new name overrides both the recipient list and the
            ' sender.
            If Meta.FCCommon.NameMailChange And Meta.FCCommon.NameMailNew <> "" Then
                myMail_To = myMsgFromPart & FilterName(Meta.FCCommon.NameMailNew)
            ElseIf EMail.MailStatus(False) = M2F_Mail.M2F_MailStatus.Outgoing Then
                suffix += "q"
                myMail_To = myMsgFromPart & Conversions.JoinList(myRecips, ",")
            Else
                myMail_To = myMsgFromPart & EMail.MySender(False)
            End If

            myMail_To = MyReplace(myMail_To, ";", ",", CompareMethod.Binary)
            myMail_To = FilterName(myMail_To)
            ' Characters from each "(" up to the next ")" are dropped, brackets included, and then
            ' all apostrophes are removed. "Desk (HQ),Ops" becomes "Desk ,Ops"; nested brackets
            ' end at the first ")".
            If InStr(myMail_To, "(") > 0 Then
                Try
                    Dim FirstPart As String = ""
                    Dim OpenBracket = False
                    For i = 0 To myMail_To.Length - 1
                        If myMail_To(i) = "(" Then
                            OpenBracket = True
                        End If
                        If myMail_To(i) = ")" Then
                            OpenBracket = False
                        Else
                            If Not OpenBracket Then FirstPart += myMail_To(i)
                        End If
                    Next
                    myMail_To = FirstPart.Replace("'", "")
                Catch ex As Exception
                    LogError(ex.Message, "trying to remove in between brackets part of recipient names")
                End Try
            End If
            myMail_To = signOpen & myMail_To & signClose

            ' A leading space is added only when there is no attachment marker.
            If myMsgAttPart Like "" Then
                myMail_To = " " & myMail_To
            End If
            MyFileName.SndRecPart = myMail_To
            Dim MaxLen As Short, MaxSndRcp As Short
            MaxLen = InteropForms.MaxLenSetting()

            Dim FileTypeLen As Short = Len(EMail.FilePath)
            ' The name parts may use at most 240 characters less the length of FilePath. For
            ' example, a 200-character path with MaxLenSetting returning 100 leaves MaxLen at 40, which is
            ' below 45 and so gets logged.
            If FileTypeLen + MaxLen > 240 Then MaxLen = 240 - FileTypeLen
            If MaxLen < 45 Then
                LogMessage("LenAllowed = " & MaxLen & "!!", CLogger.LogCommandType.StandardLog_Command)
            End If
            ' When the parts exceed the budget, the sender/recipient part is rebuilt by ShrinkIt
            ' within min(MaxLen/3, current length). With MaxLen 90 that is at most 30 characters.
            ' The rebuild always uses the sender or the recipients, even when the metadata name
            ' was used above.
            If CShort(Len(myMsgSrcFil) + Len(myMsgAttPart) + Len(myMail_To) + Len(mDateTimePart)) > MaxLen Then
                suffix += "r"
                MaxSndRcp = min(Int(MaxLen / 3), Len(myMail_To))
                myMail_To = myMsgFromPart & ShrinkIt(EMail.MySender(False), myRecips, EMail.MailStatus(False) = M2F_Mail.M2F_MailStatus.Outgoing, MaxSndRcp)
                myMail_To = Replace(myMail_To, ";", ",")
                myMail_To = FilterName(myMail_To)
                myMail_To = signOpen & myMail_To & signClose
                If myMsgAttPart Like "" Then
                    myMail_To = " " & myMail_To
                End If
                MyFileName.SndRecPart = myMail_To
            End If

            Dim XLen As Short = Len(myMsgSrcFil) + Len(myMsgAttPart) + Len(myMail_To) + Len(mDateTimePart)
            suffix += "s"
            Dim myOffSet As Short

            ' If the total is still too long, the subject gets the room left over. Because the
            ' total exceeds MaxLen, the subject is longer than that offset, so Substring stays
            ' within the string. If no room is left, it is cut to 3 characters.
            If XLen > MaxLen Then
                ' Example: MaxLen 100, marker 4, sender part 30 and date 16 leave an offset of 50,
                ' so the subject keeps its first 50 characters.
                myOffSet = MaxLen - (Len(myMsgAttPart) + Len(myMail_To) + Len(mDateTimePart))
                If myOffSet > 0 Then
                    myMsgSrcFil = myMsgSrcFil.Substring(0, myOffSet)
                Else
                    If Len(Trim(myMsgSrcFil)) > 3 Then
                        myMsgSrcFil = myMsgSrcFil.Substring(0, 3)
                    End If
                End If
                MyFileName.MsgSubjectPart = Trim(Trim(myMsgSrcFil) & myMsgAttPart)
                ' MaxAtt is returned ByRef only in this branch, as the three stored parts plus 3;
                ' otherwise the caller's value is kept.
                MaxAtt = Len(MyFileName.MsgSubjectPart) +
                                     Len(MyFileName.DateTimePart) + Len(MyFileName.SndRecPart) + 3
            End If
            ' The prefix is made of the before-date text, the mail date in PrefixDate format, then
            ' the after-date text, joined by single spaces. Empty pieces are skipped.
            If Not (REG().PrefixEmailBeforeDate Like "") Then
                mPrefix = REG().PrefixEmailBeforeDate
            End If
            suffix += "t"
            If REG().UsePrefix And Not REG().PrefixDate Like "" Then
                suffix += "u"
                If mPrefix Like "" Then
                    mPrefix = EMail.MyDateTime.ToString(REG().PrefixDate)
                Else
                    mPrefix = Trim(mPrefix) & " " & EMail.MyDateTime.ToString(REG().PrefixDate)
                End If
            End If
            If Not (REG().PrefixEmailAfterDate Like "") Then
                suffix += "v"
                If mPrefix Like "" Then
                    mPrefix = REG().PrefixEmailAfterDate
                Else
                    mPrefix = Trim(mPrefix) & " " & REG().PrefixEmailAfterDate
                End If
            End If
            MyFileName.Prefix = Trim(mPrefix)

            ' The extension is always the msg one here; ConstructFileName overrides it for other
            ' save types.
            MyFileName.Extension = GetExt(SaveProcedures.SaveAsOption.saoMSG)
            suffix += "w"
            ConstructFileNameParts = MyFileName
        Catch ex As Exception
            ' On failure an empty FileName_Data is returned, but changes already made to the mail
            ' (FileTitle, MyDateTime, MyRecipients) and to MaxAtt remain.
            LogError(ex.Message, "ConstructFileNameParts (" & suffix & ")")
            ConstructFileNameParts = New M2F_Mail.FileName_Data
        End Try
    End Function


    Private Function ConstructAttachmentName(ByRef Email As M2F_Mail,
                                            ByRef AttNumber As Integer,
                                            ByVal SaveDate As Date,
                                            ByVal MaxAttLen As Integer) As String
        Dim ConAtt As String = ""
        Try
            Dim AttPND As Short
            Dim x As String
            Dim AttExt As String, AttNaam As String
            Dim mAttLen As Short
            ' On any later failure the original name is returned unchanged, since only AttExt and
            ' AttNaam are modified afterwards.
            ConAtt = Email.MyAttachments(AttNumber).OriginalName
            If InStrRev(ConAtt, "\") > 0 Then
                AttExt = RemoveFromWhereRev(ConAtt, "\", False)
            Else
                AttExt = ConAtt
            End If
            AttExt = Trim(FilterFileASCII(AttExt))
            AttExt = AttExt.Replace(Chr(149), "")
            ' Splits at the last dot: "report.v2.pdf" gives AttNaam ".pdf" and AttExt "report.v2";
            ' a name without a dot gets no extension.
            AttPND = InStrRev(AttExt, ".")
            If AttPND > 0 Then
                AttNaam = Trim(Mid(AttExt, AttPND))
                AttExt = Trim(Left(AttExt, AttPND - 1))
            Else
                AttNaam = ""
            End If
            With Email
                ' Without renaming, only the filtered base name plus its extension is returned.
                If Not .Settings.RenameAttachments Then
                    ConstructAttachmentName = AttExt & AttNaam
                    Exit Function
                Else
                    mAttLen = InteropForms.MaxLenSetting()
                    ' x holds the text that follows the base name. It is the date then SndRecPart
                    ' when DateFirst, SndRecPart alone when the prefix covers the date, otherwise
                    ' SndRecPart with the date in sign marks.
                    If .Settings.DateInFileName Then
                        If REG().DateFirst Then
                            x = Conversions.M2FDateFormat(SaveDate, False) & " " & .FileName.SndRecPart
                        ElseIf REG().UsePrefix AndAlso AllDateTimeElementsUsed(REG().PrefixDate) Then
                            x = .FileName.SndRecPart
                        Else
                            x = .FileName.SndRecPart & .Settings.SignOpen & Conversions.M2FDateFormat(SaveDate, False) & .Settings.SignClose
                        End If
                    Else
                        x = .FileName.SndRecPart
                    End If
                    ' When that text alone reaches the length limit, the original base name is
                    ' replaced by a 1-based marker, so attachment 0 becomes "A1".
                    If Len(x) >= mAttLen Then
                        If REG().DateFirst Then
                            ConstructAttachmentName = GetAttPrefix(SaveDate) & Conversions.M2FDateFormat(SaveDate, False) & " " & .Settings.SignOpen & "A" & AttNumber + 1 & .Settings.SignClose & .FileName.SndRecPart & AttNaam
                            Exit Function
                        Else
                            ConstructAttachmentName = GetAttPrefix(SaveDate) & .Settings.SignOpen & "A" & AttNumber + 1 & .Settings.SignClose & x & AttNaam
                            Exit Function
                        End If
                    End If
                    ' The base name is cut so x plus one separating space fits: with limit 100 and
                    ' x of 70, a 40-character base keeps 29.
                    If Len(x) + Len(AttExt) >= mAttLen AndAlso mAttLen - Len(x) - 1 > 0 Then AttExt = Left(AttExt, mAttLen - Len(x) - 1).Trim
                    If MaxAttLen > 0 Then
                        Dim AttLen As Integer = Len(x) + Len(AttExt)
                        ' The overflow is removed from the base name: x 30, base 25 and MaxAttLen
                        ' 50 keep 20 characters. If the overflow exceeds the base length, Left
                        ' throws, the error is ignored and the base stays whole.
                        If AttLen >= MaxAttLen Then
                            Try
                                AttExt = Left(AttExt, AttExt.Length - AttLen + MaxAttLen)
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    ' With DateFirst, x is rebuilt from the date and SndRecPart, so the date sits
                    ' before the base name; otherwise the base name comes first.
                    If REG().DateFirst Then
                        x = Conversions.M2FDateFormat(SaveDate, False) & " " & AttExt & " " & .FileName.SndRecPart & AttNaam
                    Else
                        x = AttExt & " " & Trim(x) & AttNaam
                    End If
                    x = GetAttPrefix(SaveDate) & x
                    ConstructAttachmentName = x

                End If
            End With
        Catch ex As Exception
            LogError(ex.Message, "ConstructAttachmentName")
            ConstructAttachmentName = ConAtt
        End Try
    End Function

    ''' <summary>
    ''' Builds the attachment prefix from the before-date text, SaveDate in PrefixDate format and
    ''' the after-date text. It ends with one trailing space, or is empty when none are set.
    ''' </summary>
    Private Function GetAttPrefix(ByVal SaveDate As Date) As String
        Dim mPrefix As String = ""
        If Not REG().PrefixAttBeforeDate Like "" Then
            mPrefix = REG().PrefixAttBeforeDate
        End If
        If REG().UsePrefix And Not REG().PrefixDate Like "" Then
            If mPrefix Like "" Then
                mPrefix = SaveDate.ToString(REG().PrefixDate)
            Else
                mPrefix = Trim(mPrefix) & " " & SaveDate.ToString(REG().PrefixDate)
            End If
        End If
        If Not REG().PrefixAttAfterDate Like "" Then
            If mPrefix Like "" Then
                mPrefix = REG().PrefixAttAfterDate
            Else
                mPrefix = Trim(mPrefix) & " " & REG().PrefixAttAfterDate
            End If
        End If
        If Not mPrefix Like "" Then
            GetAttPrefix = Trim(mPrefix) & " "
        Else
            GetAttPrefix = ""
        End If
    End Function


End Module
