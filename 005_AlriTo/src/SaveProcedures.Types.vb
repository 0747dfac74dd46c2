Partial Module SaveProcedures
    ''' <summary>
    ''' A .msg saved in this session (PublicValues.pSavedMsgs); CheckSavedMsgs sets its file times
    ''' right until a pass finds them correct.
    ''' </summary>
    Friend Class SavedMsg
        Friend FullDestinationName As String = ""
        Friend DateTimeValue As Date
        Friend HasBeenPositiveChecked As Boolean = False
    End Class

    ''' <summary>The file formats a mail can be saved in (GetExt gives each its extension).</summary>
    Friend Enum SaveAsOption
        saoMSG = 0
        saoPDF = 1
        saoRTF = 2
        saoTXT = 3
        saoHTM = 4
    End Enum

    ''' <summary>A file name split into its name and its extension (with the dot).</summary>
    Friend Structure FNParts
        Dim Name As String
        Dim Ext As String
    End Structure
End Module

Partial Module SaveProcedures
    ''' <summary>The MAPI display type of a recipient entry; GAL_USER is a mail user of the address book.</summary>
    Friend Enum MAPI_TYPE
        GAL_USER = 0
        DISTLIST = 1
        FORUM = 2
        AGENT = 3
        ORGANIZATION = 4
        PRIVATE_DISTLIST = 5
        REMOTE_USER = 6
    End Enum

    ''' <summary>Logs the addresses a mail goes to, under the tag that marks the step of the save.</summary>
    Private Sub LogRecipients(ByVal Mail As M2F_Mail, ByVal Tag As String)
        Try
            LogValue("Recipients" & Tag, Conversions.JoinList(EmailBewerkingen.OntvangersEMailWeergaveList(Mail, EmailBewerkingen.EMailWeergave.Beide), "; "))
        Catch ex As Exception
            LogError(ex.Message, "LogRecipients" & Tag)
        End Try
    End Sub

    ''' <summary>Logs the list of mails waiting in the temp folder (setting TempMsgFiles).</summary>
    Private Sub LogTempData()
        LogValue("TempMsgFiles", GetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", Nothing))
    End Sub

    ''' <summary>
    ''' Registers a mail whose move from the temp folder failed, as "source*destination|" in the
    ''' TempMsgFiles setting, so that MoveAllFromTempToDestination moves it later.
    ''' </summary>
    Friend Sub AddTempMsgToReg(ByVal SourcePath As String, ByVal DestinationPath As String)
        Try
            Dim TempFiles As String = GetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", Nothing)
            SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", TempFiles & SourcePath & "*" & DestinationPath & "|", Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            LogError(ex.Message, "AddTempMsgToReg")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the page M2FAttHtml, which links the attachments saved to disk (AttFullnames) and
    ''' names the folder of the saved mail, into the temp folder and returns its full name; it takes
    ''' the place of the attachments removed from the mail.
    ''' </summary>
    Friend Function CreateHtmlFileForAttachments(ByVal AttFullnames As List(Of String), ByVal MailFolder As String) As String
        Dim FullName As String = IO.Path.Combine(IO.Path.GetTempPath(), M2FAttHtml)
        Dim html As New System.Text.StringBuilder
        html.AppendLine("<!DOCTYPE html>")
        html.AppendLine("<html><head><meta charset=""utf-8""><title>MailToFile</title></head><body>")
        html.AppendLine("<p>" & System.Net.WebUtility.HtmlEncode(MailFolder) & "</p>")
        html.AppendLine("<ul>")
        For Each AttFullname As String In AttFullnames
            Dim link As String = "file:///" & AttFullname.Replace("\", "/")
            html.AppendLine("<li><a href=""" & System.Net.WebUtility.HtmlEncode(link) & """>" & System.Net.WebUtility.HtmlEncode(AttFullname) & "</a></li>")
        Next
        html.AppendLine("</ul></body></html>")
        IO.File.WriteAllText(FullName, html.ToString, System.Text.Encoding.UTF8)
        Return FullName
    End Function
End Module
