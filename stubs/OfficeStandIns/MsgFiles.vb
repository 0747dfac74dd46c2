' Part of the Outlook and Redemption stand-ins: moving mail between the stand-in's items and files.
' .msg files are read through MsgReader and written through MsgKit; .eml files are read through
' MimeKit. Only what the items hold is carried: subject, bodies, sender, recipients, dates,
' importance, the receiving name, the internet message id and the attachments.
Imports Microsoft.Office.Interop.Outlook

Friend Module MsgFiles
    Private Const PR_INTERNET_MESSAGE_ID As Integer = &H1035

    ''' <summary>An item read from a .msg file, not stored in a folder.</summary>
    Friend Function ReadMsg(ByVal Session As [NameSpace], ByVal FileName As String) As OutlookItem
        Using Msg As New MsgReader.Outlook.Storage.Message(FileName)
            Dim Item As OutlookItem = OutlookItem.Create(Session, CStr(Msg.GetMapiProperty("001A")))
            Item.Subject = If(Msg.Subject, "")
            Item.Body = If(Msg.BodyText, "")
            Item.HTMLBody = If(Msg.BodyHtml, "")
            Item.BodyFormat = If(Item.HTMLBody <> "", OlBodyFormat.olFormatHTML, OlBodyFormat.olFormatPlain)
            If Msg.Sender IsNot Nothing Then Item.Sender = New AddressEntry(If(Msg.Sender.DisplayName, ""), If(Msg.Sender.Email, ""))
            For Each R As MsgReader.Outlook.Storage.Recipient In Msg.Recipients
                Dim Type As OlMailRecipientType = OlMailRecipientType.olTo
                If R.Type = MsgReader.Outlook.RecipientType.Cc Then Type = OlMailRecipientType.olCC
                If R.Type = MsgReader.Outlook.RecipientType.Bcc Then Type = OlMailRecipientType.olBCC
                Item.Recipients.Add(If(R.DisplayName, ""), If(R.Email, ""), Type)
            Next
            If Msg.SentOn.HasValue Then Item.SentOn = Msg.SentOn.Value.LocalDateTime : Item.Sent = True
            If Msg.ReceivedOn.HasValue Then Item.ReceivedTime = Msg.ReceivedOn.Value.LocalDateTime
            If Msg.Importance.HasValue Then Item.Importance = CType(CInt(Msg.Importance.Value), OlImportance)
            Item.ReceivedByName = If(CStr(Msg.GetMapiProperty("0040")), "")
            Dim MessageId As Object = Msg.GetMapiProperty("1035")
            If MessageId IsNot Nothing Then Item.MapiProperties(PR_INTERNET_MESSAGE_ID) = MessageId
            For Each A As Object In Msg.Attachments
                If TypeOf A Is MsgReader.Outlook.Storage.Attachment Then
                    Dim Att As MsgReader.Outlook.Storage.Attachment = CType(A, MsgReader.Outlook.Storage.Attachment)
                    Item.Attachments.AddData(Att.FileName, Att.Data, Att.ContentId)
                ElseIf TypeOf A Is MsgReader.Outlook.Storage.Message Then
                    ' An attached mail is carried as a .msg file of its own.
                    Using Stream As New MemoryStream()
                        CType(A, MsgReader.Outlook.Storage.Message).Save(Stream)
                        Item.Attachments.AddData(CType(A, MsgReader.Outlook.Storage.Message).Subject & ".msg", Stream.ToArray(), "")
                    End Using
                End If
            Next
            Item.Saved = True
            Return Item
        End Using
    End Function

    ''' <summary>A received mail read from an .eml file, not stored in a folder.</summary>
    Friend Function ReadEml(ByVal Session As [NameSpace], ByVal FileName As String) As OutlookItem
        Dim Mime As MimeKit.MimeMessage = MimeKit.MimeMessage.Load(FileName)
        Dim Item As OutlookItem = OutlookItem.Create(Session, "IPM.Note")
        Item.Subject = If(Mime.Subject, "")
        Item.Body = If(Mime.TextBody, "")
        Item.HTMLBody = If(Mime.HtmlBody, "")
        Item.BodyFormat = If(Item.HTMLBody <> "", OlBodyFormat.olFormatHTML, OlBodyFormat.olFormatPlain)
        Dim From As MimeKit.MailboxAddress = Mime.From.Mailboxes.FirstOrDefault()
        If From IsNot Nothing Then Item.Sender = New AddressEntry(If(From.Name, ""), From.Address)
        AddRecipients(Item, Mime.To, OlMailRecipientType.olTo)
        AddRecipients(Item, Mime.Cc, OlMailRecipientType.olCC)
        AddRecipients(Item, Mime.Bcc, OlMailRecipientType.olBCC)
        ' Received by the mail's recipient, by name as the transport stamps it.
        Dim ReceivedBy As MimeKit.MailboxAddress = Mime.To.Mailboxes.FirstOrDefault()
        If ReceivedBy IsNot Nothing Then Item.ReceivedByName = If(ReceivedBy.Name <> "", ReceivedBy.Name, ReceivedBy.Address)
        Item.Sent = True
        Item.SentOn = Mime.Date.LocalDateTime
        Item.ReceivedTime = Mime.Date.LocalDateTime
        Item.Importance = CType(CInt(Mime.Importance), OlImportance)
        If Mime.MessageId IsNot Nothing Then Item.MapiProperties(PR_INTERNET_MESSAGE_ID) = "<" & Mime.MessageId & ">"
        For Each Part As MimeKit.MimeEntity In Mime.Attachments
            Using Stream As New MemoryStream()
                If TypeOf Part Is MimeKit.MimePart Then
                    CType(Part, MimeKit.MimePart).Content.DecodeTo(Stream)
                    Item.Attachments.AddData(If(CType(Part, MimeKit.MimePart).FileName, "attachment"), Stream.ToArray(), Part.ContentId)
                ElseIf TypeOf Part Is MimeKit.MessagePart Then
                    CType(Part, MimeKit.MessagePart).Message.WriteTo(Stream)
                    Item.Attachments.AddData(If(CType(Part, MimeKit.MessagePart).Message.Subject, "message") & ".eml", Stream.ToArray(), "")
                End If
            End Using
        Next
        Item.Saved = True
        Return Item
    End Function

    Private Sub AddRecipients(ByVal Item As OutlookItem, ByVal List As MimeKit.InternetAddressList, ByVal Type As OlMailRecipientType)
        For Each Box As MimeKit.MailboxAddress In List.Mailboxes
            Item.Recipients.Add(If(Box.Name, ""), Box.Address, Type)
        Next
    End Sub

    ''' <summary>Writes the item as a .msg file (Unicode) through MsgKit.</summary>
    Friend Sub Write(ByVal Item As OutlookItem, ByVal FileName As String)
        Dim SenderAddress As String = If(Item.Sender Is Nothing, "", Item.Sender.Address)
        Dim SenderName As String = If(Item.Sender Is Nothing, "", Item.Sender.Name)
        Using Mail As New MsgKit.Email(New MsgKit.Sender(SenderAddress, SenderName), Item.Subject, Not Item.Sent)
            For Each R As Recipient In Item.Recipients
                Select Case R.Type
                    Case OlMailRecipientType.olCC : Mail.Recipients.AddCc(R.Address, R.Name)
                    Case OlMailRecipientType.olBCC : Mail.Recipients.AddBcc(R.Address, R.Name)
                    Case Else : Mail.Recipients.AddTo(R.Address, R.Name)
                End Select
            Next
            Mail.BodyText = Item.Body
            If Item.HTMLBody <> "" Then Mail.BodyHtml = Item.HTMLBody
            ' Outlook gives an unset date as 1/1/4501, so a year of 4501 or later leaves the date
            ' out of the file.
            If Item.SentOn.Year < 4501 Then Mail.SentOn = Item.SentOn.ToUniversalTime()
            If Item.ReceivedTime.Year < 4501 Then Mail.ReceivedOn = Item.ReceivedTime.ToUniversalTime()
            Mail.Importance = CType(CInt(Item.Importance), MsgKit.Enums.MessageImportance)
            If Item.ReceivedByName <> "" Then Mail.Receiving = New MsgKit.Receiving("", Item.ReceivedByName)
            Dim MessageId As Object = Nothing
            If Item.MapiProperties.TryGetValue(PR_INTERNET_MESSAGE_ID, MessageId) Then Mail.InternetMessageId = CStr(MessageId)
            For Each A As Attachment In Item.Attachments
                Mail.Attachments.Add(New MemoryStream(A.Data), A.FileName, -1, A.ContentId <> "", A.ContentId)
            Next
            Mail.Save(FileName)
        End Using
    End Sub
End Module
