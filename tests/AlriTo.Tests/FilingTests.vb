Imports System.IO
Imports System.Windows.Forms
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' Filing selected mails: the job through the example host and the add-in's own path, then the
''' rules it rests on. The licence stays refused, so every step runs as the code runs it without one.
''' </summary>
<Collection("Registry")>
Public Class FilingTests

    ''' <summary>
    ''' Makes a fresh folder under the temp path, unique through a GUID in "N" form. Each test
    ''' deletes its own folder at the end.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Writes an .eml file: a plain mail, with a text attachment when one is named.</summary>
    Private Shared Sub WriteEml(ByVal Dir As String, ByVal Subject As String, ByVal Sent As Date, Optional ByVal AttName As String = "")
        ' The file gets a GUID name, so two mails with the same subject do not overwrite each
        ' other's file.
        Dim file As String = Path.Combine(Dir, Guid.NewGuid().ToString("N") & ".eml")
        ' The date is formatted with the invariant culture, so day and month names come out in
        ' English on any machine. The Message-ID gets a new GUID for each mail.
        Dim head As String = "From: Anna Jansen <anna@example.com>" & vbCrLf & "To: Bob Smit <bob@example.com>" & vbCrLf &
            "Subject: " & Subject & vbCrLf &
            "Date: " & Sent.ToString("ddd, dd MMM yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " +0000" & vbCrLf &
            "Message-ID: <" & Guid.NewGuid().ToString("N") & "@example.com>" & vbCrLf & "MIME-Version: 1.0" & vbCrLf
        ' Without an attachment the body is a single text/plain part. With one, a multipart/mixed
        ' body holds the text part, then a part named AttName marked as an attachment, and closes
        ' with "--b1--".
        If AttName = "" Then
            IO.File.WriteAllText(file, head & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Body of " & Subject & vbCrLf)
        Else
            IO.File.WriteAllText(file, head & "Content-Type: multipart/mixed; boundary=""b1""" & vbCrLf & vbCrLf &
                "--b1" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Body of " & Subject & vbCrLf &
                "--b1" & vbCrLf & "Content-Type: text/plain; name=""" & AttName & """" & vbCrLf &
                "Content-Disposition: attachment; filename=""" & AttName & """" & vbCrLf & vbCrLf & "attached text" & vbCrLf & "--b1--" & vbCrLf)
        End If
    End Sub

    ''' <summary>Runs in a domain of its own (the add-in object is set once a domain): the host's Outlook and the add-in.</summary>
    Public Class HostSession
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Maps each setting name to its former value, with Nothing for a setting that was absent.
        ''' Shutdown restores from it.
        ''' </summary>
        Private ReadOnly m_Before As New Dictionary(Of String, String)

        ''' <summary>Sets the add-in's settings (name=value) through its own functions, then starts Outlook and the add-in.</summary>
        Public Sub Start(ByVal EmlDir As String, ByVal Settings As String())
            For Each setting As String In Settings
                ' This split has no limit, so a setting's value must not contain "=": "A=b=c"
                ' would keep only "b".
                Dim pair As String() = setting.Split("="c)
                m_Before(pair(0)) = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair(0), Nothing, Nothing)
                ' The settings are written before Outlook and the add-in start, so the add-in
                ' finds them when it starts.
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair(0), pair(1))
            Next
            ' The recent-folder list is kept here because filing adds the target to it. Shutdown
            ' puts it back.
            m_MRU = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", Nothing, Nothing)
            OutlookHost.Program.Start(EmlDir)
        End Sub

        ''' <summary>
        ''' Holds the recent-folder list from before the session, or Nothing if there was none.
        ''' </summary>
        Private m_MRU As String

        ''' <summary>The recent-folder list that the filing dialog offers.</summary>
        Public Function RecentFolders() As String
            ' Reads "" when the list is absent.
            Return INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", "", Nothing)
        End Function

        ''' <summary>
        ''' Selects the mails with these subjects in the folder and presses the ribbon control. The filing
        ''' dialog is answered through its controls as a user would (a disabled box, or the keep box when
        ''' KeepInOutlook is Nothing, is left alone), a
        ''' message box is closed. Returns what showed: "D" for the filing dialog, "S" for the simple
        ''' Save-As dialog, "M" for a message box.
        ''' </summary>
        Public Function Press(ByVal ControlId As String, ByVal Folder As OL.OlDefaultFolders, ByVal Subjects As String(),
                              ByVal Target As String, ByVal SaveAtt As Boolean, ByVal KeepInOutlook As Boolean?) As String
            Dim expl As OL.ExplorerWindow = CType(OutlookHost.Program.App.ActiveExplorer, OL.ExplorerWindow)
            expl.CurrentFolder = OutlookHost.Program.App.Session.GetDefaultFolder(Folder)
            ' Each item whose subject is in Subjects is added to the selection. One subject can
            ' select several items, and an empty array leaves the selection empty.
            For Each item As Object In expl.CurrentFolder.Items
                If Subjects.Contains(CStr(item.Subject)) Then expl.AddToSelection(item)
            Next
            ' Reset on each press. AnswerForms appends one letter for each form it answers.
            m_Shown = ""
            ' These values are read by AnswerForms on the timer ticks while the callback below is
            ' running.
            m_Target = Target : m_SaveAtt = SaveAtt : m_Keep = KeepInOutlook
            ' A new Windows Forms timer is made for each press. It ticks during the modal dialogs
            ' that the callback opens, and it is stopped once the callback returns.
            Dim timer As New Timer() With {.Interval = 100}
            AddHandler timer.Tick, AddressOf AnswerForms
            timer.Start()
            ' CStr on a missing attribute gives Nothing rather than throwing, so ribbon controls
            ' without an id are passed over.
            Dim control As Xml.Linq.XElement = OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).First(Function(c) CStr(c.Attribute("id")) = ControlId)
            OutlookHost.Program.Callback(control, "onAction", expl)
            timer.Stop()
            ' Returns the letters in the order the forms were met. For example, "DM" means the
            ' filing dialog and then one message box.
            Return m_Shown
        End Function

        ''' <summary>
        ''' Holds the letters for the forms shown and the folder to file into.
        ''' </summary>
        Private m_Shown, m_Target As String
        Private m_SaveAtt As Boolean
        ''' <summary>
        ''' Holds the value for the keep-in-Outlook box. Nothing leaves the box as the dialog shows
        ''' it.
        ''' </summary>
        Private m_Keep As Boolean?

        Private Sub AnswerForms(ByVal sender As Object, ByVal e As EventArgs)
            ' The visible forms are copied to a list first, because closing a form in the loop
            ' changes OpenForms.
            Dim forms As List(Of Form) = Application.OpenForms.OfType(Of Form)().Where(Function(x) x.Visible).ToList()
            For Each f As Form In forms
                Dim dialog As clsInteractor = TryCast(f, clsInteractor)
                If dialog IsNot Nothing Then
                    ' The dialog waits while a message box of its own is up; still open after its answer, it is closed.
                    If forms.Any(Function(x) x.GetType().Name.Contains("MessageBox")) Then Continue For
                    ' Once "D" is recorded, a filing dialog seen again is one still open after its
                    ' save. It is closed rather than answered twice.
                    If m_Shown.Contains("D") Then dialog.Close() : Continue For
                    m_Shown &= "D"
                    dialog.cboSaveIn.Text = m_Target
                    If dialog.chkSaveAtt.Enabled Then dialog.chkSaveAtt.Checked = m_SaveAtt
                    If dialog.chkSaveInOL.Enabled AndAlso m_Keep.HasValue Then dialog.chkSaveInOL.Checked = m_Keep.Value
                    ' The click is posted, so the save, and any message box it raises, run after
                    ' this tick returns. The next ticks can then answer that box.
                    dialog.BeginInvoke(New MethodInvoker(AddressOf dialog.btnSave.PerformClick))
                ElseIf f.Text = "Save As" Then
                    ' The simple Save-As dialog: the file name it offers, in the target folder.
                    m_Shown &= "S"
                    ' The file-name box is the combo box whose text ends in ".msg". The offered
                    ' name is put in the target folder: "Keep me [...].msg" becomes the target, a
                    ' backslash, then that name.
                    Dim name As Control = f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".msg"))
                    name.Text = Path.Combine(m_Target, name.Text)
                    ' The Save button is clicked directly here, not posted.
                    f.Controls.OfType(Of Button)().First(Function(c) c.Text = "Save").PerformClick()
                ElseIf f.GetType().Name.Contains("MessageBox") Then
                    ' A question is answered Yes; any other box is closed.
                    m_Shown &= "M"
                    Dim yes As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                    ' A box without a Yes button is closed. It is recorded as "M" either way.
                    If yes Is Nothing Then f.Close() Else yes.PerformClick()
                End If
            Next
        End Sub

        ''' <summary>The Inbox's item with this subject: moved to another folder, or made an item of another kind.</summary>
        Public Sub Change(ByVal Subject As String, ByVal Folder As OL.OlDefaultFolders, ByVal MessageClass As String)
            Dim app As OL.Application = OutlookHost.Program.App
            For Each item As Object In app.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Items
                If CStr(item.Subject) <> Subject Then Continue For
                ' An empty MessageClass keeps the item's kind.
                If MessageClass <> "" Then item.MessageClass = MessageClass
                If Folder <> OL.OlDefaultFolders.olFolderInbox Then item.Move(app.Session.GetDefaultFolder(Folder))
                ' The loop stops after the first match, since moving an item changes the items
                ' being enumerated.
                Exit For
            Next
        End Sub

        ''' <summary>The Inbox's item with this subject made a delivery report (a copy of that kind; the item itself deleted for good); the folder's items.</summary>
        Public Function Report(ByVal Subject As String, ByVal Folder As OL.OlDefaultFolders) As String
            For Each item As Object In OutlookHost.Program.App.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Items
                ' Class, Copy and Delete are chained on the first matching item, and the loop
                ' stops there because the folder's items change. An empty subject matches none of
                ' the mails these tests write, so the call then only lists the folder.
                If CStr(item.Subject) = Subject Then item.MessageClass = "REPORT.IPM.Note.DR" : item.Copy() : item.Delete() : item.Delete() : Exit For
            Next
            ' Each item appears as "class:subject", and items are joined by "|". For example,
            ' "REPORT.IPM.Note.DR:Delivered".
            Return String.Join("|", OutlookHost.Program.App.Session.GetDefaultFolder(Folder).Items.Cast(Of Object)().Select(Function(i) i.MessageClass & ":" & i.Subject))
        End Function

        Public Function FolderCount(ByVal Folder As OL.OlDefaultFolders) As Integer
            Return OutlookHost.Program.App.Session.GetDefaultFolder(Folder).Items.Count
        End Function

        ''' <summary>Outlook closes (the add-in's shutdown); the settings and the recent-folder list are put back.</summary>
        Public Sub Shutdown()
            ' The host is shut down first, so whatever the add-in writes while closing is
            ' overwritten by the restore that follows.
            OutlookHost.Program.Shutdown()
            ' Nothing means the list was absent before, so it is deleted rather than written.
            If m_MRU Is Nothing Then
                INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList")
            Else
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", m_MRU)
            End If
            For Each pair As KeyValuePair(Of String, String) In m_Before
                ' A setting that was absent before is deleted again.
                If pair.Value Is Nothing Then
                    INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair.Key)
                Else
                    INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair.Key, pair.Value)
                End If
            Next
        End Sub
    End Class

    Private Shared Function NewSession(ByVal EmlDir As String, ParamArray Settings As String()) As HostSession
        ' The new domain shares the test's base directory, so the test assembly and the add-in
        ' load from there.
        Dim info As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory}
        Dim domain As AppDomain = AppDomain.CreateDomain("filing-" & Guid.NewGuid().ToString("N"), Nothing, info)
        ' HostSession is a MarshalByRefObject, so this is a proxy. Start and each later call run
        ' inside the new domain.
        Dim session As HostSession = CType(domain.CreateInstanceAndUnwrap(GetType(HostSession).Assembly.FullName, GetType(HostSession).FullName), HostSession)
        session.Start(EmlDir, Settings)
        Return session
    End Function

    Private Shared Function FileNames(ByVal Dir As String) As String()
        ' Names are sorted ordinally, so the expected arrays have a fixed order under any culture.
        ' ".m2fxml" sorts before ".msg" because '2' comes before 's', "Offer" before "Order"
        ' because 'f' comes before 'r', and "prices" after both because 'p' comes after 'O'.
        Return Directory.GetFiles(Dir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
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
        ' Emailbehoud 1: the dialog asks whether the mail stays in Outlook.
        Dim session As HostSession = NewSession(mails, "SaveXml=True", "Emailbehoud=1")
        ' Both mails are filed through one filing dialog. Attachments are saved and the keep box
        ' is unchecked.
        Assert.Equal("D", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Offer 2026", "Order: confirmed?"}, target, True, False))
        ' The counts are read before Shutdown, while the session's Outlook still runs.
        Dim inbox As Integer = session.FolderCount(OL.OlDefaultFolders.olFolderInbox)
        Dim deleted As Integer = session.FolderCount(OL.OlDefaultFolders.olFolderDeletedItems)
        Dim recent As String = session.RecentFolders()
        session.Shutdown()
        ' The target is first in the list. Entries end with their separator and are joined by "|".
        Assert.StartsWith(target & "\|", recent)
        ' "0/2" means both mails left the Inbox and both went to Deleted Items, since the keep box
        ' was unchecked.
        Assert.Equal("0/2", inbox & "/" & deleted)

        ' "[A]" appears only in the name of the mail that has an attachment. The ":" and "?" of
        ' "Order: confirmed?" are gone from the second name.
        Dim offer As String = "Offer 2026 [A][«anna@example.com][2026-03-04 10.20.00]"
        Dim order As String = "Order confirmed [«anna@example.com][2026-03-05 11.00.00]"
        Dim files As String() = FileNames(target)
        ' The index entries (.m2fxml) go with each mail; the attachment is named after the mail.
        Assert.Equal({offer & ".m2fxml", offer & ".msg", order & ".m2fxml", order & ".msg", "prices [«anna@example.com][2026-03-04 10.20.00].txt"}, files)
        ' The saved text ends in a line break, which Trim removes.
        Assert.Equal("attached text", File.ReadAllText(Path.Combine(target, files(4))).Trim())
        ' MsgReader opening the file shows that it is a real Outlook message with the subject, the
        ' sender and the one attachment.
        Using msg As New MsgReader.Outlook.Storage.Message(Path.Combine(target, offer & ".msg"))
            Assert.Equal("Offer 2026", msg.Subject)
            Assert.Equal("anna@example.com", msg.Sender.Email)
            Assert.Single(msg.Attachments)
        End Using
        Dim props As New DSOFile.OleDocumentProperties()
        ' DSOFile opens the file's document properties read-only. The add-in has written the
        ' subject and the To and From custom properties there.
        props.Open(Path.Combine(target, order & ".msg"), True)
        Assert.Equal("Order: confirmed?", props.SummaryProperties.Subject)
        Assert.Contains("bob@example.com", CStr(props.CustomProperties("To").Value))
        Assert.Contains("anna@example.com", CStr(props.CustomProperties("From").Value))
        props.Close()
        ' The index file keeps the subject as the mail had it, punctuation included.
        Assert.Contains("Order: confirmed?", File.ReadAllText(Path.Combine(target, order & ".m2fxml")))
        ' A shortcut to each saved file goes to the saved-files folder.
        For Each saved As String In {offer & ".msg", order & ".msg", files(4)}
            ' Each saved file, the attachment included, gets a shortcut named after it plus ".lnk"
            ' in the local application data folder. The shortcut is deleted here because it lies
            ' outside the temp folder.
            Dim link As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MailToFile", "SavedFiles", saved & ".lnk")
            Assert.True(File.Exists(link), link)
            File.Delete(link)
        Next
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AFolderFromTheRootThatDoesNotExistYetIsMadeAndTheMailFiledThere()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Directory.CreateDirectory(mails)
        WriteEml(mails, "Keep me", New Date(2026, 3, 4, 10, 20, 0))
        ' A path from "/": the dialog asks whether to make the missing folders, and is answered Yes.
        Dim target As String = dir & "/filed/new"
        ' With Emailbehoud=2 and KeepInOutlook Nothing, the keep box is left as it stands.
        Dim session As HostSession = NewSession(mails, "Emailbehoud=2")
        Dim shown As String = session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Keep me"}, target, False, Nothing)
        session.Shutdown()
        ' "DM" means the filing dialog, then its question about making the folders, answered Yes.
        Assert.Equal("DM", shown)
        Assert.Equal({"Keep me [«anna@example.com][2026-03-04 10.20.00].msg"}, FileNames(target))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub NamesFollowThePrefixSettingsLoseForbiddenCharactersAndCountUpOnAClash()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Re: a/b\c*d?", New Date(2026, 3, 4, 10, 20, 0))
        WriteEml(mails, "Re: a/b\c*d?", New Date(2026, 3, 6, 9, 0, 0))
        ' No date in the name but a date prefix: the two mails' names clash.
        Dim session As HostSession = NewSession(mails, "DatumInBestandsnaam=False", "UsePrefix=True", "PrefixDate=yyyyMM")
        ' One subject in the array selects both mails, since they share it.
        Assert.Equal("D", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Re: a/b\c*d?"}, target, False, True))
        session.Shutdown()
        ' "Re: a/b\c*d?" comes out as "Re a b c d". The second file gets "_#1" before the
        ' extension.
        Assert.Equal({"202603 Re a b c d [«anna@example.com].msg", "202603 Re a b c d [«anna@example.com]_#1.msg"}, FileNames(target))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub WithConfigKeySaveAsTheSimpleSaveAsDialogFilesTheMail()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Keep me", New Date(2026, 3, 4, 10, 20, 0))
        ' ConfigKey=SaveAs sends filing to the simple Save-As dialog instead of the filing dialog,
        ' so the result is "S".
        Dim session As HostSession = NewSession(mails, "ConfigKey=SaveAs")
        Assert.Equal("S", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Keep me"}, target, False, Nothing))
        session.Shutdown()
        Assert.Equal({"Keep me [«anna@example.com][2026-03-04 10.20.00].msg"}, FileNames(target))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub TheSaveAsDialogsPreselectedFilterKeepsSavingAttachmentsWhenThatIsTheDefault()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Offer", New Date(2026, 3, 4, 10, 20, 0), "prices.txt")
        ' AttachmentsMeeOpslaan 2: attachments are always saved; the user keeps the filter the dialog offers.
        Dim session As HostSession = NewSession(mails, "ConfigKey=SaveAs", "AttachmentsMeeOpslaan=2")
        ' SaveAtt does not reach the Save-As path, because only the filing dialog reads it.
        Assert.Equal("S", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Offer"}, target, False, Nothing))
        session.Shutdown()
        ' Contains is used because the .msg file is saved next to the attachment.
        Assert.Contains("prices [«anna@example.com][2026-03-04 10.20.00].txt", FileNames(target))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AFiledReportGetsTheFolderInItsSubjectLikeAMail()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Delivered", New Date(2026, 3, 4, 10, 20, 0))
        ' Both addresses are of the company's domain, so the folder is added to the subject, after a plain space as for a mail.
        Dim session As HostSession = NewSession(mails, "AddInternalDirToSubject=True", "CompanyDomainNames=@example.com")
        ' Turns the Inbox mail into a delivery report before it is filed.
        session.Report("Delivered", OL.OlDefaultFolders.olFolderInbox)
        ' The keep box is unchecked, so the filed report leaves the Inbox for Deleted Items.
        Assert.Equal("D", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Delivered"}, target, False, False))
        Dim items As String = session.Report("", OL.OlDefaultFolders.olFolderDeletedItems)
        session.Shutdown()
        ' The subject gains a space, ">]" and the target folder with its trailing separator.
        Assert.Equal("REPORT.IPM.Note.DR:Delivered >]" & target & "\", items)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AReportKeptInOutlookIsFiledWithoutAnError()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Delivered", New Date(2026, 3, 4, 10, 20, 0))
        ' No settings are given, so the report's subject is not changed when it is filed.
        Dim session As HostSession = NewSession(mails)
        session.Report("Delivered", OL.OlDefaultFolders.olFolderInbox)
        ' The keep box is checked, so the filed report stays in the Inbox.
        Dim shown As String = session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Delivered"}, target, False, True)
        Dim items As String = session.Report("", OL.OlDefaultFolders.olFolderInbox)
        session.Shutdown()
        Assert.Equal("D", shown)
        Assert.Equal("REPORT.IPM.Note.DR:Delivered", items)
        Assert.Equal({"Delivered [«anna@example.com][2026-03-04 10.20.00].msg"}, FileNames(target))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub TheOutboxNothingSelectedAndAnItemThatIsNoMailAreRefused()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Waiting", New Date(2026, 3, 4, 10, 20, 0))
        WriteEml(mails, "Contact card", New Date(2026, 3, 5, 10, 20, 0))
        Dim session As HostSession = NewSession(mails)
        ' "Waiting" is moved to the Outbox, and "Contact card" is given a contact item's class.
        session.Change("Waiting", OL.OlDefaultFolders.olFolderOutbox, "")
        session.Change("Contact card", OL.OlDefaultFolders.olFolderInbox, "IPM.Contact")
        Assert.Equal("M", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderOutbox, {"Waiting"}, target, False, True))
        ' An empty subject array leaves nothing selected, and filing is refused with a message
        ' box.
        Assert.Equal("M", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {}, target, False, True))
        Assert.Equal("M", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Contact card"}, target, False, True))
        session.Shutdown()
        ' None of the three refusals saved a file.
        Assert.Empty(FileNames(target))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub TheDialogStartsWithTheKeepChoiceThatEmailbehoudGives()
        Dim dir As String = TempDir()
        Dim mails As String = Path.Combine(dir, "mails")
        Dim target As String = Path.Combine(dir, "Clients")
        Directory.CreateDirectory(mails)
        Directory.CreateDirectory(target)
        WriteEml(mails, "Keep me", New Date(2026, 3, 4, 10, 20, 0))
        For Each choice As String In {"2", "4"}
            ' Each choice gets its own session, since the setting is written before Outlook and
            ' the add-in start.
            Dim session As HostSession = NewSession(mails, "Emailbehoud=" & choice)
            ' 2: keep the mail, 4: remove it; the user leaves the box as the dialog shows it.
            Assert.Equal("D", session.Press("M2F_M2F_Exp", OL.OlDefaultFolders.olFolderInbox, {"Keep me"}, target, False, Nothing))
            ' Recorded as "Inbox/Deleted Items" counts: "1/0" when the mail is kept and "0/1" when
            ' it is removed.
            Dim kept As String = session.FolderCount(OL.OlDefaultFolders.olFolderInbox) & "/" & session.FolderCount(OL.OlDefaultFolders.olFolderDeletedItems)
            session.Shutdown()
            Assert.Equal(If(choice = "2", "1/0", "0/1"), kept)
        Next
        Directory.Delete(dir, True)
    End Sub
End Class
