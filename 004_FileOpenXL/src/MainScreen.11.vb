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
    ''' Removes grid row Index together with the mail's row in the bound table. Mono's grid, asked to
    ''' remove a bound row itself, drops the last row from the screen and none from the table.
    ''' </summary>
    Private Sub RemoveGridRow(Index As Integer)
        Dim Bound As DataRowView = TryCast(dgvMsgData.Rows(Index).DataBoundItem, DataRowView)
        If Bound Is Nothing Then
            dgvMsgData.Rows.RemoveAt(Index)
        Else
            Bound.Row.Table.Rows.Remove(Bound.Row)
        End If
    End Sub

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

#Region "Filter and HTML view"

    ''' <summary>
    ''' Shows only the listed mails that hold every word asked for (in subject, addresses, body or
    ''' attachment names). Each filter starts from the rows listed before the first one; an empty
    ''' answer shows them all again.
    ''' </summary>
    Private Sub FilterDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FilterDataToolStripMenuItem.Click
        Dim Listed As DataTable = TryCast(dgvMsgData.DataSource, DataTable)
        If Listed Is Nothing Then Exit Sub
        Dim Words As String
        Using Box As New MyInputBox
            Box.Prompt = My.Resources.EnterWords
            Box.Title = FilterDataToolStripMenuItem.Text.Replace("&", "")
            If Box.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Words = Box.txtInput.Text.Trim
        End Using
        If _DataFilter Is Nothing Then _DataFilter = Listed.Copy
        Dim AllWords As Search.ConditionType
        AllWords.Cond_And = True
        Dim Fields As List(Of String) = AddFields("mi_Title", "mi_Subject", "mi_From", "mi_To", "mi_CC", "mi_BCC", "mi_Body", "mi_Attachments", "mi_DBRef")
        Dim Shown As DataTable = _DataFilter.Clone
        For Each Row As DataRow In _DataFilter.Rows
            If Words = "" OrElse ContainsWords(Row, Fields, Words, AllWords) Then Shown.ImportRow(Row)
        Next
        If Words = "" Then _DataFilter = Nothing
        SetDgvDataSource(Shown, False)
        tsStatusLabel.Text = dgvMsgData.Rows.Count.ToString & " " & My.Resources.ShowRows
    End Sub

    ''' <summary>
    ''' Switches the body view between the mail's HTML and its text, keeps the choice in the user
    ''' settings and shows the selected mail again. The Outlook session that reads the HTML is made
    ''' when the view is first switched on; when that fails, the view stays off.
    ''' </summary>
    Private Sub DisplayHTMLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisplayHTMLToolStripMenuItem.Click
        pDisplayHTML = Not pDisplayHTML
        If pDisplayHTML AndAlso OLApp() Is Nothing Then OLApp(True)
        DisplayHTMLToolStripMenuItem.Checked = pDisplayHTML
        INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", pDisplayHTML.ToString)
        If Not pDisplayHTML Then brwHTMLBody.Visible = False
        If dgvMsgData.CurrentRow IsNot Nothing Then DisplaySingleRow(dgvMsgData.CurrentRow.Index)
    End Sub

    Private Sub brwHTMLBody_GotFocus(sender As Object, e As EventArgs) Handles brwHTMLBody.GotFocus
        _ActiveControl = brwHTMLBody
        EnableDisableFindText(dgvMsgData.Rows.Count > 0)
    End Sub

    Private Sub brwHTMLBody_LostFocus(sender As Object, e As EventArgs) Handles brwHTMLBody.LostFocus
        ' dgvMsgData_LostFocus compares against this time.
        _brwLostFocus = Now
    End Sub

    ''' <summary>
    ''' The mail is loaded as about:blank. A link clicked in it opens outside the viewer, as in the
    ''' text view, and the mail stays shown.
    ''' </summary>
    Private Sub brwHTMLBody_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles brwHTMLBody.Navigating
        If e.Url Is Nothing OrElse e.Url.Scheme = "about" Then Exit Sub
        e.Cancel = True
        Try
            If IsBrowsableLink(e.Url) Then Process.Start(e.Url.ToString)
        Catch ex As Exception
            Logger.Error_("brwHTMLBody_Navigating", ex.Message)
        End Try
    End Sub

    ''' <summary>The text view and the HTML view share one place: the text shows when the HTML does not.</summary>
    Private Sub brwHTMLBody_VisibleChanged(sender As Object, e As EventArgs) Handles brwHTMLBody.VisibleChanged
        rtbBody.Visible = Not brwHTMLBody.Visible
    End Sub

#End Region

End Class
