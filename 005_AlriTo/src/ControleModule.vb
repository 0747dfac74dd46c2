''' <summary>
''' Tests on Outlook items: the kind of item, read from its MessageClass (a mail is "IPM.Note" and
''' every class below it), and the direction and user properties of a wrapped mail. Any failure to
''' read the item counts as "no".
''' </summary>
Module ControleModule
    Private Function ClassStartsWith(ByVal Item As Object, ByVal Prefix As String) As Boolean
        Try
            If Item Is Nothing Then Return False
            Dim messageClass As String = CStr(Item.MessageClass)
            Return messageClass IsNot Nothing AndAlso messageClass.StartsWith(Prefix, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function IsEmail(ByVal Item As Object) As Boolean
        Return ClassStartsWith(Item, "IPM.Note")
    End Function

    ''' <summary>Delivery, read and non-delivery reports ("REPORT.IPM.Note.NDR" and the like).</summary>
    Friend Function IsReport(ByVal Item As Object) As Boolean
        Return ClassStartsWith(Item, "REPORT.")
    End Function

    ''' <summary>Meeting requests, responses and cancellations.</summary>
    Friend Function IsMeetingItem(ByVal Item As Object) As Boolean
        Return ClassStartsWith(Item, "IPM.Schedule.Meeting")
    End Function

    Friend Function IsPostItem(ByVal Item As Object) As Boolean
        Return ClassStartsWith(Item, "IPM.Post")
    End Function

    ''' <summary>True for a mail that goes out (sent or being sent).</summary>
    Friend Function isUitMail(ByVal Mail As M2F_Mail, Optional ByVal Redetermine As Boolean = False) As Boolean
        If Mail Is Nothing Then Return False
        Return Mail.MailStatus(Redetermine) = M2F_Mail.M2F_MailStatus.Outgoing
    End Function

    ''' <summary>True for a mail that came in.</summary>
    Friend Function isInMail(ByVal Mail As M2F_Mail, Optional ByVal Redetermine As Boolean = False) As Boolean
        If Mail Is Nothing Then Return False
        Return Mail.MailStatus(Redetermine) = M2F_Mail.M2F_MailStatus.Incoming
    End Function

    ''' <summary>True when the mail holds the user property Name with the value Value.</summary>
    Friend Function HasUserProperty(ByVal Mail As M2F_Mail, ByVal Name As String, ByVal Value As String) As Boolean
        Try
            If Mail Is Nothing OrElse Mail.UserProperties Is Nothing Then Return False
            Dim prop As Object = Mail.UserProperties.Find(Name)
            Return prop IsNot Nothing AndAlso CStr(prop.Value) = Value
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
