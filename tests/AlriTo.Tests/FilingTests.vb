Imports System.IO
Imports System.Windows.Forms
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' Filing selected mails (issue: file the selected mails to a folder): the job through the example
''' host and the add-in's own path, then the rules it rests on. The licence stays refused, so every
''' step runs as the code runs it without one.
''' </summary>
<Collection("Registry")>
Public Class FilingTests

    Private Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Writes an .eml file: a plain mail, with a text attachment when one is named.</summary>
    Friend Shared Function WriteEml(ByVal Dir As String, ByVal Subject As String, ByVal Sent As Date, Optional ByVal AttName As String = "") As String
        Dim file As String = Path.Combine(Dir, Guid.NewGuid().ToString("N") & ".eml")
        Dim head As String = "From: Anna Jansen <anna@example.com>" & vbCrLf & "To: Bob Smit <bob@example.com>" & vbCrLf &
            "Subject: " & Subject & vbCrLf &
            "Date: " & Sent.ToString("ddd, dd MMM yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " +0000" & vbCrLf &
            "Message-ID: <" & Guid.NewGuid().ToString("N") & "@example.com>" & vbCrLf & "MIME-Version: 1.0" & vbCrLf
        If AttName = "" Then
            IO.File.WriteAllText(file, head & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Body of " & Subject & vbCrLf)
        Else
            IO.File.WriteAllText(file, head & "Content-Type: multipart/mixed; boundary=""b1""" & vbCrLf & vbCrLf &
                "--b1" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Body of " & Subject & vbCrLf &
                "--b1" & vbCrLf & "Content-Type: text/plain; name=""" & AttName & """" & vbCrLf &
                "Content-Disposition: attachment; filename=""" & AttName & """" & vbCrLf & vbCrLf & "attached text" & vbCrLf & "--b1--" & vbCrLf)
        End If
        Return file
    End Function

    ''' <summary>Answers the next form of type T that shows, from the message loop, with the given action.</summary>
    Friend Shared Sub Answer(Of T As Form)(ByVal Action As Action(Of T))
        Dim timer As New Timer() With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If f Is Nothing OrElse Not f.Visible Then Exit Sub
                                   timer.Stop()
                                   Action(f)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Runs in a domain of its own (the add-in object is set once a domain): the host's Outlook and the add-in.</summary>
    Public Class HostSession
        Inherits MarshalByRefObject

        Public LogFile As String

        Private ReadOnly m_Before As New Dictionary(Of String, String)

        ''' <summary>Sets the add-in's settings (name=value) through its own functions, then starts Outlook and the add-in.</summary>
        Public Sub Start(ByVal EmlDir As String, ByVal Settings As String())
            For Each setting As String In Settings
                Dim pair As String() = setting.Split("="c)
                m_Before(pair(0)) = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair(0), Nothing, Nothing)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair(0), pair(1))
            Next
            OutlookHost.Program.Start(EmlDir)
            LogFile = PublicValues.x0668.FileName
        End Sub

        ''' <summary>Selects the Inbox's mails with these subjects and presses the ribbon control; the filing dialog is answered through its controls.</summary>
        Public Sub FileSelected(ByVal ControlId As String, ByVal Target As String, ByVal SaveAtt As Boolean, ByVal KeepInOutlook As Boolean, ByVal Subjects As String())
            Dim expl As OL.ExplorerWindow = CType(OutlookHost.Program.App.ActiveExplorer, OL.ExplorerWindow)
            expl.ClearSelection()
            For Each item As Object In expl.CurrentFolder.Items
                If Subjects.Contains(CStr(item.Subject)) Then expl.AddToSelection(item)
            Next
            Answer(Of clsInteractor)(Sub(f)
                                         f.cboSaveIn.Text = Target
                                         f.chkSaveAtt.Checked = SaveAtt
                                         f.chkSaveInOL.Checked = KeepInOutlook
                                         f.btnSave.PerformClick()
                                     End Sub)
            Dim control As Xml.Linq.XElement = OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).First(Function(c) CStr(c.Attribute("id")) = ControlId)
            OutlookHost.Program.Callback(control, "onAction", expl)
        End Sub

        Public Function FolderCount(ByVal Folder As OL.OlDefaultFolders) As Integer
            Return OutlookHost.Program.App.Session.GetDefaultFolder(Folder).Items.Count
        End Function

        Public Sub Shutdown()
            OutlookHost.Program.Shutdown()
            For Each pair As KeyValuePair(Of String, String) In m_Before
                If pair.Value Is Nothing Then
                    INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair.Key)
                Else
                    INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair.Key, pair.Value)
                End If
            Next
        End Sub
    End Class

    Private Shared Function NewSession(ByVal EmlDir As String, ParamArray Settings As String()) As HostSession
        Dim info As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory}
        Dim domain As AppDomain = AppDomain.CreateDomain("filing-" & Guid.NewGuid().ToString("N"), Nothing, info)
        Dim session As HostSession = CType(domain.CreateInstanceAndUnwrap(GetType(HostSession).Assembly.FullName, GetType(HostSession).FullName), HostSession)
        session.Start(EmlDir, Settings)
        Return session
    End Function

    <Fact>
    Public Sub TwoSelectedMailsAreFiledAsMsgFilesWithAttachmentAndIndex()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Offer 2026", New Date(2026, 3, 4, 10, 20, 0), "prices.txt")
        WriteEml(mails, "Order: confirmed?", New Date(2026, 3, 5, 11, 0, 0))
        Dim session As HostSession = NewSession(mails, "SaveXml=True")
        session.FileSelected("M2F_M2F_Exp", target, True, False, {"Offer 2026", "Order: confirmed?"})
        Dim inbox As Integer = session.FolderCount(OL.OlDefaultFolders.olFolderInbox)
        Dim deleted As Integer = session.FolderCount(OL.OlDefaultFolders.olFolderDeletedItems)
        session.Shutdown()
        Assert.Equal("0/2", inbox & "/" & deleted)
        Dim offer As String = "Offer 2026 [A][«anna@example.com][2026-03-04 10.20.00]"
        Dim order As String = "Order confirmed [«anna@example.com][2026-03-05 11.00.00]"
        Dim files As String() = Directory.GetFiles(target).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
        ' The index entries (.m2fxml) go with each mail; the attachment is renamed after the mail.
        Assert.Equal({offer & ".m2fxml", offer & ".msg", order & ".m2fxml", order & ".msg", "prices [«anna@example.com][2026-03-04 10.20.00].txt"}, files)
        Assert.Equal("attached text", File.ReadAllText(Path.Combine(target, files(4))).Trim())
        Using msg As New MsgReader.Outlook.Storage.Message(Path.Combine(target, offer & ".msg"))
            Assert.Equal("Offer 2026", msg.Subject)
            Assert.Equal("anna@example.com", msg.Sender.Email)
            Assert.Single(msg.Attachments)
        End Using
        Dim props As New DSOFile.OleDocumentProperties()
        props.Open(Path.Combine(target, order & ".msg"), True)
        Assert.Equal("Order: confirmed?", props.SummaryProperties.Subject)
        Assert.Contains("bob@example.com", CStr(props.CustomProperties("To").Value))
        Assert.Contains("anna@example.com", CStr(props.CustomProperties("From").Value))
        props.Close()
        Assert.Contains("Order: confirmed?", File.ReadAllText(Path.Combine(target, order & ".m2fxml")))
        Directory.Delete(dir, True)
    End Sub
End Class
