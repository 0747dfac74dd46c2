''' <summary>
''' The properties of one .msg file as MsgLib.ReadSingleFile reads them. FullName stays empty when
''' the file's properties could not be read.
''' </summary>
Friend Class MsgFile
    Friend FullName As String = ""
    Friend Title As String = ""
    Friend Author As String = ""
    Friend Subject As String = ""
    Friend Comments As String = ""
    Friend Too As String = ""
    Friend CC As String = ""
    Friend BCC As String = ""
    Friend From As String = ""
    Friend Attachments As String = ""
    Friend MailToFile As String = ""
    Friend MailID As String = ""
    Friend InOut As String = ""
    Friend Ref As String = ""
    Friend Body As String = ""
    Friend OutlookVersion As String = ""
    Friend WindowsVersion As String = ""
    Friend Conversation As String = ""
    Friend Location As String = ""
    Friend HTMLBody As String = ""

    ''' <summary>The folder of the file, without a trailing backslash.</summary>
    Friend ReadOnly Property Path As String
        Get
            If FullName.LastIndexOf("\") < 0 Then Return ""
            Return FullName.Substring(0, FullName.LastIndexOf("\"))
        End Get
    End Property

    ''' <summary>The file name, without its folder.</summary>
    Friend ReadOnly Property FileName As String
        Get
            Return FullName.Substring(FullName.LastIndexOf("\") + 1)
        End Get
    End Property

    ''' <summary>
    ''' The row the search dates read: cell 0 is the mail's date and time as yyyyMMddHHmmss, taken
    ''' from MailID. Nothing when the mail has no MailID.
    ''' </summary>
    Friend ReadOnly Property MsgFileRow As String()
        Get
            If MailID = "" Then Return Nothing
            Return {Library.MailID2DateTime(MailID)}
        End Get
    End Property
End Class
