Imports System.IO

Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

#Region "Display"

    ''' <summary>
    ''' Gives the main window back the foreground when the grid gets focus while another window
    ''' is in front, unless a dialog of this window is open.
    ''' </summary>
    Private Sub StealBackFocus()
        If _SkipActivateMainscreen Then Exit Sub
        If Form.ActiveForm IsNot Me Then SetActiveWnd(Me.Handle)
    End Sub

    Private Sub FillWebbrowser(HTMLBody As String)
        brwHTMLBody.DocumentText = HTMLBody
    End Sub

    Private Sub FillRichtext(BodyText As String)
        With rtbBody
            .Text = BodyText
            .SelectionStart = 0
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>
    ''' Switches the screens to Language (a two-letter code such as "nl"). An unknown code keeps
    ''' the current culture.
    ''' </summary>
    Private Sub SetLanguage(Language As String)
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(Language)
            Library.pLanguage = Language
        Catch ex As Exception
            Logger.Error_("SetLanguage", ex.Message)
        End Try
    End Sub

#End Region

#Region "Reading"

    ''' <summary>
    ''' Adds one mail read from disk as a row of DT, laid out as MakeNewDataTable makes it. A mail
    ''' whose properties could not be read (no FullName) is left out.
    ''' </summary>
    Private Function AddMsg(DT As DataTable, Msg As MsgFile) As DataTable
        If Msg Is Nothing OrElse Msg.FullName = "" Then Return DT
        Dim Row As DataRow = DT.NewRow
        Row("mi_MsgFile") = Msg.FullName
        Row("mi_MailID") = Msg.MailID
        Row("mi_Title") = Msg.Title
        Row("mi_Subject") = Msg.Subject
        Row("mi_From") = Msg.From
        Row("mi_To") = Msg.Too
        Row("mi_CC") = Msg.CC
        Row("mi_BCC") = Msg.BCC
        Row("mi_MailToFile") = Msg.MailToFile
        Row("mi_InOut") = Msg.InOut
        Row("mi_OutlookVersion") = Msg.OutlookVersion
        Row("mi_WindowsVersion") = Msg.WindowsVersion
        Row("mi_Attachments") = Msg.Attachments
        Row("mi_DBRef") = Msg.Ref
        Row("mi_Database") = ""
        Row("mi_Body") = Msg.Body
        Row("mi_HTMLBody") = Msg.HTMLBody
        Row("mi_Conversation") = Msg.Conversation
        Row("mi_Location") = Msg.Location
        Row("mi_MsgName") = Msg.FileName
        DT.Rows.Add(Row)
        Return DT
    End Function

    ''' <summary>
    ''' Removes the copies of mails that MsgLib.ReadSingleFile left in the roaming AppData folder
    ''' (listed in _RoamingFiles), and empties the list.
    ''' </summary>
    Private Sub ClearAppdataRoamingDir()
        For Each RoamingFile As String In _RoamingFiles
            Try
                If File.Exists(RoamingFile) Then
                    File.SetAttributes(RoamingFile, FileAttributes.Normal)
                    File.Delete(RoamingFile)
                End If
            Catch ex As Exception
                Logger.Error_("ClearAppdataRoamingDir (" & RoamingFile & ")", ex.Message)
            End Try
        Next
        _RoamingFiles.Clear()
    End Sub

#End Region

#Region "Search conditions (DoSearch)"

    ''' <summary>
    ''' The search text without the folder word ("\name") that an And search may hold; DoSearch
    ''' filters that folder separately (SearchSubdir).
    ''' </summary>
    Private Function SearchWords() As String
        Dim Words As String = _Search.Criteria.CTText
        Dim Subdir As String = ""
        If _Search.Criteria.CTCondition.Cond_And Then ContainsSubdir(Words, Subdir)
        Return Words
    End Function

    Private Function SearchSubdir(r As DataRow) As Boolean
        Dim Words As String = _Search.Criteria.CTText
        Dim Subdir As String = ""
        If Not ContainsSubdir(Words, Subdir) Then Return True
        Return FindInSubdir(r.Field(Of String)("mi_MsgFile"), Subdir)
    End Function

    Private Function FromDateMatch(r As DataRow) As Boolean
        Return WithinRange(r, "mi_MailID", _Search.Criteria.CTFromTime, _Search.Criteria.CTTillTime)
    End Function

    ''' <summary>The From text found in any of the address fields, any of its words sufficing.</summary>
    Private Function SearchAnyString(r As DataRow) As Boolean
        Dim AnyCondition As Search.ConditionType
        AnyCondition.Cond_Or = True
        Return ContainsWords(r, AddFields("mi_From", "mi_To", "mi_CC", "mi_BCC"), _Search.Criteria.CTFrom, AnyCondition)
    End Function

    Private Function MatchFrom(r As DataRow) As Boolean
        Return ContainsWords(r, "mi_From", _Search.Criteria.CTFrom, _Search.Criteria.CTCondition)
    End Function

    Private Function MatchTo(r As DataRow) As Boolean
        Return ContainsWords(r, "mi_To", _Search.Criteria.CTTo, _Search.Criteria.CTCondition)
    End Function

    Private Function MatchCC(r As DataRow) As Boolean
        Return ContainsWords(r, "mi_CC", _Search.Criteria.CTCC, _Search.Criteria.CTCondition)
    End Function

    Private Function MatchBCC(r As DataRow) As Boolean
        Return ContainsWords(r, "mi_BCC", _Search.Criteria.CTBCC, _Search.Criteria.CTCondition)
    End Function

    ''' <summary>Any of the ";"-separated names found in the mail's attachment names.</summary>
    Private Function MatchAttachmentName(r As DataRow) As Boolean
        Dim AnyCondition As Search.ConditionType
        AnyCondition.Cond_Or = True
        Return ContainsWords(r, "mi_Attachments", _Search.Criteria.CTAttachNames.Replace(";", " ").Trim, AnyCondition)
    End Function

    Private Function SearchSubjectBodySenderSubdir(r As DataRow) As Boolean
        Return ContainsWords(r, AddFields("mi_Title", "mi_Subject", "mi_Body", "mi_From", "mi_MsgFile"), SearchWords, _Search.Criteria.CTCondition)
    End Function

    Private Function SearchAllFields(r As DataRow) As Boolean
        Return ContainsWords(r, AddFields("mi_Title", "mi_Subject", "mi_Body", "mi_From", "mi_To", "mi_CC", "mi_BCC", "mi_Attachments", "mi_DBRef", "mi_MsgFile"), SearchWords, _Search.Criteria.CTCondition)
    End Function

    Private Function SearchSubjectBody(r As DataRow) As Boolean
        Return ContainsWords(r, AddFields("mi_Title", "mi_Subject", "mi_Body"), SearchWords, _Search.Criteria.CTCondition)
    End Function

    Private Function SearchBody(r As DataRow) As Boolean
        Return ContainsWords(r, "mi_Body", SearchWords, _Search.Criteria.CTCondition)
    End Function

    Private Function SearchSubject(r As DataRow) As Boolean
        Return ContainsWords(r, AddFields("mi_Title", "mi_Subject"), SearchWords, _Search.Criteria.CTCondition)
    End Function

#End Region

End Class
