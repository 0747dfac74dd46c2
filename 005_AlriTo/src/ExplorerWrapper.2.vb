Partial Friend Class ExplorerWrapper
    ''' <summary>Entry IDs of the mails opened in an inspector while unread (no save prompt for them).</summary>
    Private ReadOnly m_UnreadMails As New List(Of String)

    Private Sub UnreadMailsAdd(ByVal EntryID As String)
        If EntryID <> "" AndAlso Not m_UnreadMails.Contains(EntryID) Then m_UnreadMails.Add(EntryID)
    End Sub

    ''' <summary>
    ''' Checks the maintenance password that switches debug logging. The password itself is not
    ''' part of the code handed over, so no entry is accepted and debug mode stays as it is.
    ''' </summary>
    Private Function CorrectPw(ByVal Pw As String) As Boolean
        Return False
    End Function
End Class
