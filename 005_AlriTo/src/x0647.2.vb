Partial Friend Class x0647
    ''' <summary>Entry IDs of the mails opened in an inspector while unread (no save prompt for them).</summary>
    Private ReadOnly m_UnreadMails As New List(Of String)

    Private Sub UnreadMailsAdd(ByVal EntryID As String)
        If EntryID <> "" AndAlso Not m_UnreadMails.Contains(EntryID) Then m_UnreadMails.Add(EntryID)
    End Sub

    ''' <summary>
    ''' The maintenance password is the LogPw value set for the installation (policy, registry or
    ''' ini file, MailToFile SETTINGS). With none set no entry is correct.
    ''' </summary>
    Private Function CorrectPw(ByVal Pw As String) As Boolean
        Dim expected As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "LogPw", "")
        Return expected <> "" AndAlso Pw = expected
    End Function
End Class
