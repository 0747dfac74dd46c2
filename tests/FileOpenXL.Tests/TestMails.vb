Imports System.IO
Imports System.IO.Compression
Imports MsgKit

''' <summary>
''' Makes the inputs of the tests: .msg files (written by MsgKit) stamped with the properties that
''' the filing add-in writes (through DSOFile), and folder indexes (mailtofileindex.xml.gz).
''' </summary>
Public Module TestMails
    Public Class Mail
        Public Subject As String = ""
        Public From As String = ""
        Public [To] As String = ""
        Public CC As String = ""
        Public Body As String = ""
        Public InOut As String = "In"
        Public MailID As String = "2024-03-05 14.22.10"
        Public Attachments As String = ""
        Public Ref As String = ""
    End Class

    ''' <summary>A new empty folder under the temp folder, in the program's path form.</summary>
    Public Function NewFolder(ByVal Name As String) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "h004tests", Guid.NewGuid().ToString("N").Substring(0, 8), Name)
        Directory.CreateDirectory(Folder)
        Return FileOpenXL.Library.GetDir(Folder, False)
    End Function

    ''' <summary>Writes the mail as FileName in Folder and stamps its properties; returns the path.</summary>
    Public Function WriteMsg(ByVal Folder As String, ByVal FileName As String, ByVal M As Mail) As String
        Dim FullName As String = Folder & "\" & FileName
        Using Email As New Email(New Sender(M.From, M.From), M.Subject)
            Email.Recipients.AddTo(M.To, M.To)
            Email.BodyText = M.Body
            Email.BodyHtml = "<html><body><p>" & M.Body & "</p></body></html>"
            Email.Save(FullName.Replace("\", "/"))
        End Using
        Dim Props As New DSOFile.OleDocumentProperties
        Props.Open(FullName)
        Props.SummaryProperties.Title = M.Subject
        Props.SummaryProperties.Subject = M.Subject
        Props.SummaryProperties.Author = M.From
        For Each P In {({"To", M.To}), ({"CC", M.CC}), ({"From", M.From}), ({"MailID", M.MailID}), ({"In/Out", M.InOut}),
                       ({"Attachments", M.Attachments}), ({"Ref", M.Ref}), ({"Body0", M.Body})}
            If P(1) <> "" Then Props.CustomProperties.Add(P(0), CObj(P(1)))
        Next
        Props.Close(True)
        Return FullName
    End Function

    ''' <summary>Writes the folder's index with one MailItem per mail (file name, then its fields).</summary>
    Public Sub WriteIndex(ByVal Folder As String, ByVal Mails As IEnumerable(Of KeyValuePair(Of String, Mail)))
        Dim Doc As New XElement("DirectoryInfo")
        For Each Pair In Mails
            Dim M As Mail = Pair.Value
            Doc.Add(New XElement("MailItem",
                New XElement("mi_MsgFile", Folder & "\" & Pair.Key), New XElement("mi_MailID", M.MailID),
                New XElement("mi_Title", M.Subject), New XElement("mi_Subject", M.Subject),
                New XElement("mi_From", M.From), New XElement("mi_To", M.To), New XElement("mi_CC", M.CC),
                New XElement("mi_BCC", ""), New XElement("mi_MailToFile", "6.2"), New XElement("mi_InOut", M.InOut),
                New XElement("mi_OutlookVersion", "16"), New XElement("mi_WindowsVersion", "10"),
                New XElement("mi_Attachments", M.Attachments), New XElement("mi_DBRef", M.Ref), New XElement("mi_Database", ""),
                New XElement("mi_Body", M.Body), New XElement("mi_HTMLBody", ""), New XElement("mi_Conversation", "")))
        Next
        Using F As FileStream = File.Create(Folder & "\mailtofileindex.xml.gz"), Z As New GZipStream(F, CompressionMode.Compress)
            Doc.Save(Z)
        End Using
    End Sub
End Module
