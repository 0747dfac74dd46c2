' Converts booleans to and from integers, formats dates, and turns mail save information into
' delimited strings and back. SaveInformation2Str flattens an M2F_Mail into a 24-field record
' joined with "#$%^". Inside that record, file-name parts, save options, attachments and
' recipients each use their own separator. Str2SaveInformation and Str2SaveInformationM2FMail
' split the record by the same field positions, into a SaveInformation structure or a new
' M2F_Mail. Attachments travel as "?"-separated strings, and post-book references are split or
' built according to REG.GebruikJaar and REG.GebruikAchterRef.
Option Explicit On

Friend Module Conversions
    ''' <summary>
    ''' Both formats put dots rather than colons in the time part; 5 March 2024 14:07:09 becomes
    ''' "05-03-2024 14.07.09" here and "2024-03-05 14.07.09" with the year-first format.
    ''' </summary>
    Friend Const cM2FDateFormatDayFirst = "dd-MM-yyyy HH.mm.ss"
    Friend Const cM2FDateFormatYearFirst = "yyyy-MM-dd HH.mm.ss"

    ''' <summary>
    ''' BoolToInt and BoolToLong give the same result, 1 for True and 0 for False, and both return
    ''' Integer; the ByRef arguments are only read.
    ''' </summary>
    Public Function BoolToInt(ByRef b As Boolean) As Integer
        If b = True Then BoolToInt = 1 Else BoolToInt = 0
    End Function
    ''' <summary>
    ''' Any nonzero value counts as True, so -1 and 5 both give True; the same holds for LongToBool.
    ''' </summary>
    Public Function IntToBool(ByRef l As Integer) As Boolean
        IntToBool = (l <> 0)
    End Function
    Public Function BoolToLong(ByRef b As Boolean) As Integer
        If b = True Then BoolToLong = 1 Else BoolToLong = 0
    End Function
    Public Function LongToBool(ByRef l As Integer) As Boolean
        LongToBool = (l <> 0)
    End Function

    ''' <summary>
    ''' If formatting throws, the error is logged and the date's default ToString text is returned
    ''' instead of the fixed pattern.
    ''' </summary>
    Friend Function M2FDateFormat(d As Date, Optional ByVal DayFirst As Boolean = False) As String
        Try
            If DayFirst Then
                Return d.ToString(cM2FDateFormatDayFirst)
            Else
                Return d.ToString(cM2FDateFormatYearFirst)
            End If
        Catch ex1 As Exception
            Call LogError(ex1.Message, "M2FDate")
            Return d.ToString
        End Try
    End Function

#Region "object <-> string conversion"

    ''' <summary>
    ''' Writes seven "?"-separated fields in a fixed order: Status, Filename, FullName,
    ''' OriginalName, DateTime, RenameToZip, InlineStatus. Both StrToAttachIO functions read them
    ''' back by these positions, so no field may itself contain "?".
    ''' </summary>
    Private Function AttachIOToStr(ByRef Attach As M2F_Attachment) As String
        Try
            ' DateTime is turned into text by implicit conversion here, and the readers turn it
            ' back with CDate.
            AttachIOToStr = Attach.Status & "?" & Attach.Filename & "?" & Attach.FullName & "?" & Attach.OriginalName
            AttachIOToStr = AttachIOToStr & "?" & Attach.DateTime & "?" & Attach.RenameToZip & "?" & Attach.InlineStatus
        Catch EX As Exception
            Call LogError(EX.Message, "AttachIOToStr")
            AttachIOToStr = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty Info string, because Like "" matches only the empty string, and
    ''' also when any conversion fails.
    ''' </summary>
    Private Function StrToAttachIO(ByRef Info As String) As M2F_Mail.AttIO
        Dim AID As M2F_Mail.AttIO
        Dim AID2(6) As String
        Dim InfoArray() As String
        Try
            StrToAttachIO = Nothing

            If Info Like "" Then Exit Function
            AID = New M2F_Mail.AttIO
            InfoArray = Split(Info, "?")
            ' Copies the split fields by position into the seven-slot array; when Info has fewer
            ' than seven fields, the remaining slots stay Nothing.
            For i As Short = 0 To min(6, UBound(InfoArray))
                AID2(i) = InfoArray(i)
            Next
            ' A non-numeric Status or InlineStatus makes CShort throw, which is caught below and
            ' gives Nothing.
            AID.Status = CShort(AID2(0))
            AID.Filename = AID2(1)
            AID.FullName = AID2(2)
            AID.OriginalName = AID2(3)
            ' An empty date field leaves DateTime at its default instead of letting CDate fail on
            ' "".
            If AID2(4) <> "" Then AID.DateTime = CDate(AID2(4))
            AID.RenameToZip = AID2(5)
            AID.InlineStatus = CShort(AID2(6))
            StrToAttachIO = AID
        Catch EX As Exception
            Call LogError(EX.Message, "StrToAttachIO")
            StrToAttachIO = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Parses the same seven-field layout into an M2F_Attachment. Empty Info gives Nothing, but
    ''' when a conversion fails the partly filled AID is returned, keeping the fields set before the
    ''' failing step.
    ''' </summary>
    Private Function StrToAttachIOM2FItem(ByRef Info As String) As M2F_Attachment
        Dim AID As New M2F_Attachment
        Dim AID2(6) As String
        Dim InfoArray() As String
        Try
            StrToAttachIOM2FItem = Nothing

            If Info Like "" Then Exit Function
            InfoArray = Split(Info, "?")
            For i As Short = 0 To min(6, UBound(InfoArray))
                AID2(i) = InfoArray(i)
            Next
            With AID
                .Status = CShort(AID2(0))
                .Filename = AID2(1)
                .FullName = AID2(2)
                .OriginalName = AID2(3)
                If (AID2(4) Like "") = False Then .DateTime = CDate(AID2(4))
                .RenameToZip = AID2(5)
                .InlineStatus = CShort(AID2(6))
            End With
            StrToAttachIOM2FItem = AID

        Catch EX As Exception
            Call LogError(EX.Message, "StrToAttachIOM2FItem")
            StrToAttachIOM2FItem = AID
        End Try
    End Function

    ''' <summary>
    ''' Joins prefix, reference and suffix with no separator, e.g. "24." &amp; "123" &amp; "u" =
    ''' "24.123u", which StrToTPBI_M2F splits back. On error it returns "" without logging.
    ''' </summary>
    Public Function TPBIToStr(ByRef tpbi As M2F_Mail.TypPostBoekInfo) As String
        Try
            TPBIToStr = tpbi.VoorloopRef & tpbi.Referentie & tpbi.AchterRef
        Catch EX As Exception
            TPBIToStr = ""
        End Try
    End Function

    Public Function StrToTPBI_M2F(ByRef Info As String) As M2F_Mail.TypPostBoekInfo
        Dim tbpi As M2F_Mail.TypPostBoekInfo
        Try
            tbpi = Nothing

            If Info Like "" Then Exit Function
            ' Only with the year option on (GebruikJaar):
            ' Expects a 3-character prefix, such as "24." from DBRefToTPBIm2f. With a suffix,
            ' "24.123u" (length 7) gives "24.", Mid(4, 3) = "123" and "u".
            Dim s As Integer = 1
            If REG.GebruikJaar Then
                tbpi.VoorloopRef = Microsoft.VisualBasic.Left(Info, 3) : s = 4
            Else
                tbpi.VoorloopRef = ""
            End If
            If REG.GebruikAchterRef Then
                ' The last character is always taken as the suffix. Without the year option s
                ' stays 1, so "123u" gives Mid(1, 3) = "123" and "u". If Info is shorter than s,
                ' the length becomes negative, Mid throws, and the catch returns Nothing.
                tbpi.Referentie = Mid(Info, s, Microsoft.VisualBasic.Len(Info) - s)
                tbpi.AchterRef = Microsoft.VisualBasic.Right(Info, 1)
            Else
                tbpi.Referentie = Mid(Info, s)
                tbpi.AchterRef = ""
            End If
            StrToTPBI_M2F = tbpi
        Catch EX As Exception
            Call LogError(EX.Message, "StrToTPBI")
            StrToTPBI_M2F = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Splits a database reference at its first dot and keeps the dot with the prefix: "24.123"
    ''' gives "24." and "123", and a reference without a dot gives an empty prefix. With GebruikJaar
    ''' off the prefix is dropped but the reference still excludes it.
    ''' </summary>
    Public Function DBRefToTPBIm2f(ByRef DBRef As String, ByRef Outgoing As Boolean) As M2F_Mail.TypPostBoekInfo
        Dim p As Short
        Dim tpbi As M2F_Mail.TypPostBoekInfo
        Dim j As String
        Dim R As String
        tpbi = Nothing
        If DBRef Like "" Then
            DBRefToTPBIm2f = Nothing
            Exit Function
        End If
        p = InStr(DBRef, ".")
        If p = 0 Then
            j = "" : R = DBRef
        Else
            j = Left$(DBRef, CInt(p)) : R = Mid$(DBRef, p + 1)
        End If
        If REG.GebruikJaar Then
            tpbi.VoorloopRef = j
        Else
            tpbi.VoorloopRef = ""
        End If
        tpbi.Referentie = R
        ' The suffix comes from the direction, not from DBRef: "u" for outgoing and "i" otherwise,
        ' and only when GebruikAchterRef is on.
        If REG.GebruikAchterRef Then
            If Outgoing = True Then
                tpbi.AchterRef = "u"
            Else
                tpbi.AchterRef = "i"
            End If
        Else
            tpbi.AchterRef = ""
        End If
        DBRefToTPBIm2f = tpbi
    End Function
    ''' <summary>
    ''' Returns True when DateDiff counts fewer than three hours from Time1 to Time2. When Time2 is
    ''' earlier, the count is negative and therefore also below 3, so the result is True.
    ''' </summary>
    Public Function CompareTimes(ByRef Time1 As Date, ByRef Time2 As Date) As Boolean
        Try
            CompareTimes = DateAndTime.DateDiff(DateInterval.Hour, Time1, Time2) < 3
        Catch ex1 As Exception
            Call LogError(ex1.Message, "CompareTimes")
            Call LogValue("Time1.ToString", Time1.ToString)

            Call LogValue("Time1.ToString", Time1.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Tries cheap text checks before parsing. Identical strings match first; next, both strings
    ''' have "-", "/" and ":" replaced by ".", so "05-03 14:07" matches "05.03 14.07". Only then are
    ''' both parsed as dates and compared by hour count.
    ''' </summary>
    Public Function CompareTimes(ByVal Time1String As String, ByVal Time2String As String) As Boolean
        ' step1 collects one letter per stage reached, so the logged error message shows how far
        ' the comparison got.
        Dim d1 As Date = Now(), d2 As Date = Now(), step1 As String = "a"
        Try
            If Time1String = Time2String Then
                step1 = step1 & "b"
                Return True
            End If
            If Time1String.Replace("-", ".").Replace("/", ".").Replace(":", ".") = Time2String.Replace("-", ".").Replace("/", ".").Replace(":", ".") Then
                step1 = step1 & "c"
                Return True
            End If
            Try
                ' The string is converted to Date implicitly; text that cannot be parsed returns
                ' False here without logging.
                d1 = Time1String
                step1 = step1 & "d"
            Catch ex As Exception
                step1 = step1 & "E"
                Return False
            End Try
            Try
                d2 = Time2String
                step1 = step1 & "f"
            Catch ex As Exception
                step1 = step1 & "G"
                Return False
            End Try
            step1 = step1 & "h"
            Return CompareTimes(d1, d2)
        Catch ex1 As Exception
            Call LogError(ex1.Message, "CompareTimes (string) (" & step1 & ")")
            Call LogValue("Time1.ToString", d1.ToString)

            Call LogValue("Time1.ToString", d1.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a filter list of null-separated pairs ending in an extra null. Filter {pdf, "PDF"}
    ''' gives " PDF (*.pdf)" &amp; vbNullChar &amp; "*.pdf" &amp; vbNullChar &amp; vbNullChar, and
    ''' an empty array gives only the final vbNullChar.
    ''' </summary>
    Public Function FileFilterToStr(ByRef Filter_Renamed() As FileFilter) As String
        Dim s As String
        Dim i As Integer
        FileFilterToStr = ""
        For i = LBound(Filter_Renamed) To UBound(Filter_Renamed)
            s = "(*." & Filter_Renamed(i).Extension & ")" & vbNullChar & "*." & Filter_Renamed(i).Extension & vbNullChar
            FileFilterToStr = FileFilterToStr & " " & Filter_Renamed(i).description & " " & s
        Next i
        FileFilterToStr = FileFilterToStr & vbNullChar
    End Function


    Friend Function JoinList(ByVal AList As List(Of String), ByVal Separator As String) As String
        Try

            Dim S As String = ""
            If AList Is Nothing Then Return ""
            For Each ss As String In AList
                S &= ss & Separator
            Next
            ' A separator is appended after every item and the last one is cut off here: {"a","b"}
            ' with ";" builds "a;b;" and returns "a;b". An empty or Nothing list gives "".
            If S <> "" Then S = S.Substring(0, S.Length - Separator.Length)
            Return S
        Catch ex As Exception
            Call LogError(ex.Message, "JoinList")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds the record read by Str2SaveInformation and Str2SaveInformationM2FMail. Fields are
    ''' identified only by their index, so adding or moving a field means changing all three
    ''' functions together.
    ''' </summary>
    Public Function SaveInformation2Str(ByRef EMail As M2F_Mail) As String
        Try
            Dim SaveAs_Str As String()
            SaveAs_Str = New String(1) {}
            Dim AttachIOStr() As String = Nothing
            Dim FileName_Data(4) As String
            Dim SIRecord(23) As String

            SaveAs_Str(0) = EMail.SaveAsMsgMail.ToString
            SaveAs_Str(1) = EMail.SaveMailAtts.ToString

            If EMail.MyAttachments.Count > 0 Then
                Try
                    ' Walks backward so RemoveAt does not shift entries that are still to be
                    ' checked. This removes Nothing entries from the caller's own attachment list,
                    ' not from a copy.
                    For a As Integer = EMail.MyAttachments.Count - 1 To 0 Step -1
                        If EMail.MyAttachments.Item(a) Is Nothing Then
                            LogError("MyAttachment.Item(" & a.ToString & ") Is Nothing and will be removed!", "")
                            EMail.MyAttachments.RemoveAt(a)
                        End If
                    Next
                Catch EX As Exception
                    Call LogError(EX.Message, "Check MyAttachments")
                End Try
                ' Runs only when attachments remain; otherwise AttachIOStr stays Nothing when it
                ' is joined into field 10.
                ReDim AttachIOStr(EMail.MyAttachments.Count - 1)
                For a As Integer = 0 To EMail.MyAttachments.Count - 1
                    AttachIOStr(a) = AttachIOToStr(EMail.MyAttachments(a))
                Next
            End If
            With EMail.FileName
                FileName_Data(0) = .MsgSubjectPart
                FileName_Data(1) = .SndRecPart
                FileName_Data(2) = .DateTimePart
                FileName_Data(3) = .Extension
                FileName_Data(4) = .Prefix
            End With
            SIRecord(0) = EMail.FilePath
            ' The five file-name parts are joined in this order, and both readers take them back
            ' by the indexes 0 to 4.
            SIRecord(1) = Join(FileName_Data, "%&*~")
            SIRecord(2) = EMail.AttMailPath
            SIRecord(3) = EMail.AttParentPath
            SIRecord(4) = EMail.NewName
            SIRecord(5) = EMail.RemoveFromOL
            SIRecord(6) = EMail.MyDateTime
            SIRecord(7) = EMail.ItemSending
            SIRecord(8) = EMail.NewMail
            SIRecord(9) = Join(SaveAs_Str, ";")
            SIRecord(10) = Join(AttachIOStr, "~%~")
            SIRecord(11) = EMail.FileTitle
            LogValue(".Data.Sender", EMail.MySender)
            SIRecord(12) = EMail.MySender
            SIRecord(13) = JoinList(EMail.MyRecipients, "@*&%")
            SIRecord(14) = EMail.FileRef
            ' Only whether the mail is outgoing is stored, as "True" or "False"; the readers turn
            ' this back with CBool or an implicit Boolean conversion.
            SIRecord(15) = (EMail.MailStatus(False) = M2F_Mail.M2F_MailStatus.Outgoing).ToString
            SIRecord(16) = EMail.SavedFolderID
            SIRecord(17) = EMail.StoreIDOriginal
            ' Field 18 is written as "*" and neither reader reads it, but it keeps the later
            ' fields at their expected indexes.
            SIRecord(18) = "*"
            SIRecord(19) = EMail.ProjectDir
            SIRecord(20) = EMail.PrintMail
            SIRecord(21) = EMail.ChangeName
            SIRecord(22) = EMail.RemoveAtts
            SIRecord(23) = EMail.InternalID
            ' No field may contain "#$%^", and the nested fields must not contain their own
            ' separators either, or the readers would shift every later field.
            SaveInformation2Str = Join(SIRecord, "#$%^")
        Catch EX As Exception
            Call LogError(EX.Message, "SaveInformation2Str")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' If Data has fewer than 24 fields, an index error is logged, and whatever SI_Return holds at
    ''' that point is returned.
    ''' </summary>
    Public Function Str2SaveInformation(ByRef Data As String) As M2F_Mail.SaveInformation
        Dim SI_myString As String()
        Dim SaveAsOptions As String()
        Dim AttDelimStr As String()
        Dim FileNameArray As String()
        Dim SI_Return As M2F_Mail.SaveInformation
        SI_Return = Nothing
        Try
            SI_myString = Split(Data, "#$%^")
            SaveAsOptions = Split(SI_myString(9), ";")
            AttDelimStr = Split(SI_myString(10), "~%~")
            FileNameArray = Split(SI_myString(1), "%&*~")

            ' There are seven option slots, but the writer stores only two, so slots 2 to 6 keep
            ' their default values.
            ReDim SI_Return.SaveAsOptions(6)
            ' Allocates one entry per attachment string. An empty field 10 still splits into one
            ' "" element, for which StrToAttachIO returns Nothing.
            ReDim SI_Return.AttachmentIO(UBound(AttDelimStr) - LBound(AttDelimStr))
            SI_Return.Data.FilePath = SI_myString(0)
            SI_Return.Data.filename.MsgSubjectPart = FileNameArray(0)
            SI_Return.Data.filename.SndRecPart = FileNameArray(1)
            SI_Return.Data.filename.DateTimePart = FileNameArray(2)
            SI_Return.Data.filename.Extension = FileNameArray(3)
            SI_Return.Data.filename.Prefix = FileNameArray(4)
            SI_Return.Data.SI_AttMailPath = SI_myString(2)
            SI_Return.Data.SI_AttParentPath = SI_myString(3)
            SI_Return.Data.NewName = SI_myString(4)
            SI_Return.Data.RemoveFromOL = SI_myString(5)
            If IsDate(SI_myString(6)) Then SI_Return.Data.SI_DateTime = CDate(SI_myString(6))
            SI_Return.ItemSending = CBool(SI_myString(7))
            SI_Return.NewMail = CBool(SI_myString(8))
            ' The writer's "True"/"False" texts become 1 or 0 through CBool and BoolToLong.
            For I As Integer = 0 To min(6, UBound(SaveAsOptions) - LBound(SaveAsOptions))
                SI_Return.SaveAsOptions(I) = BoolToLong(CBool(SaveAsOptions(I - LBound(SaveAsOptions))))
            Next
            For I As Integer = LBound(SI_Return.AttachmentIO) To UBound(SI_Return.AttachmentIO)
                SI_Return.AttachmentIO(I) = StrToAttachIO(AttDelimStr(I))
            Next
            SI_Return.Data.FileTitle = SI_myString(11)

            SI_Return.Data.Sender = SI_myString(12)
            ' Field 21 is the writer's ChangeName, converted to Boolean. When it is true and
            ' NewName is not empty, NewName replaces the sender read from field 12.
            If SI_myString(21) AndAlso SI_Return.Data.NewName <> "" Then SI_Return.Data.Sender = SI_Return.Data.NewName
            ' Empty text splits into a single "" receiver, whereas the M2F_Mail reader skips empty
            ' recipients.
            SI_Return.Data.Receivers = Split(SI_myString(13), "@*&%")
            SI_Return.Data.FileRef = SI_myString(14)
            SI_Return.Data.Outgoing = CBool(SI_myString(15))
            SI_Return.Data.FolderID = SI_myString(16)
            SI_Return.Data.StoreIDOriginal = SI_myString(17)

            SI_Return.ProjectFolder = SI_myString(19)
            SI_Return.Data.PrintIt = SI_myString(20)
            SI_Return.RemoveAtts = SI_myString(22)
            SI_Return.InternalID = SI_myString(23)
            Return SI_Return
        Catch EX As Exception
            Call LogError(EX.Message, "Str2SaveInformation")
            Return SI_Return
        End Try
    End Function


    ''' <summary>
    ''' Reads the same record into a new M2F_Mail. Unlike Str2SaveInformation, a failure returns
    ''' Nothing rather than a partial result.
    ''' </summary>
    Public Function Str2SaveInformationM2FMail(ByRef Data As String) As M2F_Mail
        Dim SI_myString As String()
        Dim SaveAsOptions As String()
        Dim FileNameArray As String()
        Dim AttDelimStr As String()
        Dim SI_Return As New M2F_Mail
        Dim FN_Data As New M2F_Mail.FileName_Data
        Try
            SI_myString = Split(Data, "#$%^")
            FileNameArray = Split(SI_myString(1), "%&*~")
            SaveAsOptions = Split(SI_myString(9), ";")
            AttDelimStr = Split(SI_myString(10), "~%~")

            FN_Data.MsgSubjectPart = FileNameArray(0)
            FN_Data.SndRecPart = FileNameArray(1)
            FN_Data.DateTimePart = FileNameArray(2)
            FN_Data.Extension = FileNameArray(3)
            FN_Data.Prefix = FileNameArray(4)

            With SI_Return
                .FilePath = SI_myString(0)
                .FileName = FN_Data
                .AttMailPath = SI_myString(2)
                .AttParentPath = SI_myString(3)
                .NewName = SI_myString(4)
                .RemoveFromOL = SI_myString(5)
                If IsDate(SI_myString(6)) Then .MyDateTime = CDate(SI_myString(6))
                .ItemSending = CBool(SI_myString(7))
                .NewMail = CBool(SI_myString(8))

                .SaveAsMsgMail = CBool(SaveAsOptions(0))
                .SaveMailAtts = CBool(SaveAsOptions(1))

                For I As Integer = LBound(AttDelimStr) To UBound(AttDelimStr)
                    ' Empty attachment strings are skipped, so a mail saved without attachments
                    ' gets no attachment entries back.
                    If AttDelimStr(I) <> "" Then .MyAttachments.Add(StrToAttachIOM2FItem(AttDelimStr(I)))
                Next

                .FileTitle = SI_myString(11)

                .MySender = SI_myString(12)
                For Each X As String In Split(SI_myString(13), "@*&%")
                    If X <> "" Then .AddRecipients(X)
                Next

                .FileRef = SI_myString(14)
                ' Field 15 holds "True" or "False" and is converted to Boolean implicitly, giving
                ' Outgoing or Incoming to match the writer's field 15.
                If SI_myString(15) Then .SetMailStatus = M2F_Mail.M2F_MailStatus.Outgoing Else .SetMailStatus = M2F_Mail.M2F_MailStatus.Incoming
                .SavedFolderID = SI_myString(16)
                .StoreIDOriginal = SI_myString(17)

                .ProjectDir = SI_myString(19)
                .PrintMail = SI_myString(20)
                ' Here ChangeName is restored as its own property, and the sender is not replaced
                ' by NewName as Str2SaveInformation does.
                .ChangeName = SI_myString(21)
                .RemoveAtts = SI_myString(22)
                .InternalID = SI_myString(23)

            End With
            Return SI_Return
        Catch EX As Exception
            Call LogError(EX.Message, "Str2SaveInformation [M2F_Mail]")
            Return Nothing
        End Try

    End Function
#End Region

End Module
