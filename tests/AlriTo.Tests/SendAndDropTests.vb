Imports System.IO
Imports System.Windows.Forms
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' Filing on send, from an open mail and through the drag-and-drop window: each job through the
''' example host and the add-in's own path, then the rules they rest on. The licence stays refused.
''' </summary>
<Collection("Registry")>
Public Class SendAndDropTests

    ''' <summary>Runs in a domain of its own (the add-in object is set once a domain): the host's Outlook and the add-in.</summary>
    Public Class Session
        Inherits MarshalByRefObject

        Private ReadOnly m_Before As New Dictionary(Of String, String)
        Private m_Last As OL.MailItem
        Private m_Window As Form

        ''' <summary>Starts Outlook and the add-in with these settings (name=value), set through the add-in's own functions.</summary>
        Public Sub Start(ByVal Dir As String, ByVal Settings As String())
            For Each setting As String In Settings
                Dim pair As String() = setting.Split("="c)
                m_Before(pair(0)) = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair(0), Nothing, Nothing)
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair(0), pair(1))
            Next
            OutlookHost.Program.Start(Dir)
            ' The add-in has read its settings: they are put back at once, so that no test leaves them behind.
            For Each pair As KeyValuePair(Of String, String) In m_Before
                If pair.Value Is Nothing Then
                    INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair.Key)
                Else
                    INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, pair.Key, pair.Value)
                End If
            Next
        End Sub

        ''' <summary>Answers the next filing dialog from the message loop: saves to the target, or cancels when it is empty.</summary>
        Private Shared Sub Answer(ByVal Target As String)
            Dim timer As New Timer() With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       Dim f As clsInteractor = Application.OpenForms.OfType(Of clsInteractor)().FirstOrDefault()
                                       If f Is Nothing OrElse Not f.Visible Then Exit Sub
                                       timer.Stop()
                                       If Target = "" Then f.btnCancel.PerformClick() : Exit Sub
                                       f.cboSaveIn.Text = Target
                                       f.btnSave.PerformClick()
                                   End Sub
            timer.Start()
        End Sub

        Private Shared Sub Press(ByVal Xml As Xml.Linq.XDocument, ByVal Id As String, ByVal Context As Object)
            OutlookHost.Program.Callback(OutlookHost.Program.RibbonControls(Xml).First(Function(c) CStr(c.Attribute("id")) = Id), "onAction", Context)
        End Sub

        ''' <summary>Writes and sends a new mail, the dialog answered with the target; Unwatched drops the temp folder's
        ''' ItemAdd first, as when Outlook closes before the sent mail lands. Gives the mail's folder, and whether its
        ''' number stands in EMAIL_INFO.</summary>
        Public Function Send(ByVal Subject As String, ByVal Target As String, Optional ByVal Unwatched As Boolean = False) As String
            Dim mail As OL.MailItem = CType(OutlookHost.Program.App.CreateItem(OL.OlItemType.olMailItem), OL.MailItem)
            mail.Subject = Subject : mail.To = "anna@example.com" : mail.Body = "Body of " & Subject
            mail.Display()
            If Unwatched Then PublicValues.AddIn.GetOLMailToArchiveItems(True)
            Answer(Target)
            mail.Send()
            m_Last = mail
            Return CType(mail.Parent, OL.MAPIFolder).Name & "/" & ExternalDataModule.InReg(UserPropsModule.OLMail_getID(mail))
        End Function

        ''' <summary>The add-in's start over again (x0275), as at the next start of Outlook; whether the last mail sent still stands in EMAIL_INFO.</summary>
        Public Function StartAgain() As Boolean
            AddInCode.x0275()
            Return ExternalDataModule.InReg(UserPropsModule.OLMail_getID(m_Last))
        End Function

        ''' <summary>Opens the Inbox mail with this subject and presses the inspector's ribbon button.</summary>
        Public Sub FileOpenMail(ByVal Subject As String, ByVal Target As String)
            Dim app As OL.Application = OutlookHost.Program.App
            Dim item As Object = app.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Items.Cast(Of Object).First(Function(i) CStr(i.Subject) = Subject)
            item.Display()
            Answer(Target)
            Press(OutlookHost.Program.InspectorXml, "M2F_M2F_Insp", app.ActiveInspector())
        End Sub

        ''' <summary>Selects the folder's mails, shows them in the host's main window (its list follows the folder), opens the
        ''' drag-and-drop window, sets its folder and "keep" box, and drops on it.</summary>
        Public Sub Drop(ByVal Folder As OL.OlDefaultFolders, ByVal Target As String, ByVal Keep As Boolean)
            Dim expl As OL.ExplorerWindow = CType(OutlookHost.Program.App.ActiveExplorer, OL.ExplorerWindow)
            expl.CurrentFolder = OutlookHost.Program.App.Session.GetDefaultFolder(Folder)
            expl.ClearSelection()
            For Each item As Object In expl.CurrentFolder.Items
                expl.AddToSelection(item)
            Next
            If m_Window Is Nothing Then m_Window = New OutlookHost.HostWindow(expl, Nothing) : m_Window.Show()
            Press(OutlookHost.Program.ExplorerXml, "M2F_Drop", expl)
            Dim f As frmDragDrop = Application.OpenForms.OfType(Of frmDragDrop)().First()
            f.cboSaveIn.Text = Target
            f.chkKeepInOL.Checked = Keep
            f.ValidateChildren()
            Dim args As New DragEventArgs(New DataObject(DataFormats.StringFormat, "mails"), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            For Each name As String In {"OnDragEnter", "OnDragDrop"}
                GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.lblDrop, {args})
            Next
            f.Close()
        End Sub

        ''' <summary>Makes a shortcut to the folder in the add-in's shortcut folder, picks it in the drag-and-drop window's list, and gives the folder that the window then shows.</summary>
        Public Function PickShortcut(ByVal Folder As String) As String
            M2FLib.MakeShortcut(M2FMetaCollect.GetShortcutFolder, "J12 target", Folder, True)
            Try
                Press(OutlookHost.Program.ExplorerXml, "M2F_Drop", OutlookHost.Program.App.ActiveExplorer)
                Dim f As frmDragDrop = Application.OpenForms.OfType(Of frmDragDrop)().First()
                f.drpShortcuts.SelectedItem = "J12 target"
                Dim shown As String = f.cboSaveIn.Text
                f.Close()
                Return shown
            Finally
                File.Delete(M2FLib.GoodPath(M2FMetaCollect.GetShortcutFolder, True, "/") & "J12 target.lnk")
            End Try
        End Function

        ''' <summary>The item counts of Inbox, Drafts, Sent Items, Deleted Items and every MailToFile_temp folder.</summary>
        Public Function Folders() As String
            Dim s As New List(Of String)
            For Each kind As OL.OlDefaultFolders In {OL.OlDefaultFolders.olFolderInbox, OL.OlDefaultFolders.olFolderDrafts, OL.OlDefaultFolders.olFolderSentMail, OL.OlDefaultFolders.olFolderDeletedItems}
                Dim folder As OL.MAPIFolder = OutlookHost.Program.App.Session.GetDefaultFolder(kind)
                s.Add(folder.Name & "=" & folder.Items.Count)
                For Each child As OL.MAPIFolder In folder.Folders
                    s.Add(child.Name & "=" & child.Items.Count)
                Next
            Next
            Return String.Join(",", s)
        End Function

        ''' <summary>Outlook's end: its main window closed, where a drop showed it.</summary>
        Public Sub Shutdown()
            If m_Window IsNot Nothing Then m_Window.Close() Else OutlookHost.Program.Shutdown()
        End Sub
    End Class

    ''' <summary>A folder with an Inbox of mails with these subjects, and the session started on it.</summary>
    Private Shared Function NewSession(ByRef Dir As String, ByVal Subjects As String(), ParamArray Settings As String()) As Session
        Dir = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Dir, "Filed"))
        For Each subject As String In Subjects
            File.WriteAllText(Path.Combine(Dir, Guid.NewGuid().ToString("N") & ".eml"), "From: Anna Jansen <anna@example.com>" & vbCrLf & "To: Bob <bob@example.com>" & vbCrLf &
                "Subject: " & subject & vbCrLf & "Date: Tue, 3 Mar 2026 10:20:00 +0000" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Body of " & subject & vbCrLf)
        Next
        Dim domain As AppDomain = AppDomain.CreateDomain("j12-" & Guid.NewGuid().ToString("N"), Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory})
        Dim s As Session = CType(domain.CreateInstanceAndUnwrap(GetType(Session).Assembly.FullName, GetType(Session).FullName), Session)
        s.Start(Dir, Settings)
        Return s
    End Function

    Private Shared Function Filed(ByVal Dir As String) As String
        Return String.Join("|", Directory.GetFiles(Path.Combine(Dir, "Filed")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
    End Function

    <Fact>
    Public Sub SendingAMailFilesItWhenItLandsInTheTempFolder()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {}, "ActieBijSend=True")
        Assert.Equal("Sent Items/False", s.Send("Quote 7", Path.Combine(dir, "Filed")))
        Assert.Equal("Inbox=0,Drafts=0,MailToFile_temp=0,Sent Items=1,Deleted Items=0", s.Folders())
        s.Shutdown()
        Assert.Matches("^Quote 7 \[»anna@example.com\]\[[-0-9 .]+\]\.msg$", Filed(dir))
    End Sub

    <Fact>
    Public Sub PressingTheButtonInAnOpenMailFilesIt()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {"Offer 9"}, "ActieBijSend=False")
        s.FileOpenMail("Offer 9", Path.Combine(dir, "Filed"))
        Assert.Equal("Inbox=1,Drafts=0,Sent Items=0,Deleted Items=0", s.Folders())
        s.Shutdown()
        Assert.Equal("Offer 9 [«anna@example.com][2026-03-03 10.20.00].msg", Filed(dir))
    End Sub

    <Fact>
    Public Sub DroppingOnTheWindowFilesTheSelectionAndDeletesIt()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {"Order 3", "Order 4"}, "ActieBijSend=False")
        s.Drop(OL.OlDefaultFolders.olFolderInbox, Path.Combine(dir, "Filed"), False)
        Assert.Equal("Inbox=0,Drafts=0,Sent Items=0,Deleted Items=2", s.Folders())
        s.Shutdown()
        Assert.Equal("Order 3 [«anna@example.com][2026-03-03 10.20.00].msg|Order 4 [«anna@example.com][2026-03-03 10.20.00].msg", Filed(dir))
    End Sub

    <Fact>
    Public Sub DroppingOnASharePointSiteUploadsAndLeavesItsLink()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {"Order 5"}, "ActieBijSend=False")
        Directory.CreateDirectory(Path.Combine(dir, "sites", "sp.example", "sites", "team", "Docs"))
        Dim before As String = Environment.GetEnvironmentVariable("SHAREPOINT_SITES")
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", Path.Combine(dir, "sites"))
        s.Drop(OL.OlDefaultFolders.olFolderInbox, "https://sp.example/sites/team/Docs/Mail", True)
        s.Shutdown()
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", before)
        Dim name As String = "Order 5 [«anna@example.com][2026-03-03 10.20.00].msg"
        Assert.True(File.Exists(Path.Combine(dir, "sites", "sp.example", "sites", "team", "Docs", "Mail", name)))
        ' The link in the saved-files folder is named after the uploaded mail and leads to its folder.
        Dim link As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MailToFile", "SavedFiles", name & ".SPLink")
        Assert.Equal("https://sp.example/sites/team/Docs/Mail", If(File.Exists(link), File.ReadAllText(link), "no link"))
        File.Delete(link)
    End Sub

    ''' <summary>Cancel in the dialog cancels the send; a sent mail whose filing Outlook didn't see is recorded
    ''' in EMAIL_INFO and filed at the next start, which removes the record.</summary>
    <Fact>
    Public Sub SendIsCancelledOrItsLeftoverFiledAtTheNextStart()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {}, "ActieBijSend=True")
        Assert.Equal("Drafts/False", s.Send("Draft 1", ""))
        Assert.Equal("MailToFile_temp/True", s.Send("Quote 8", Path.Combine(dir, "Filed"), True))
        Assert.False(s.StartAgain())
        Assert.Equal("Inbox=0,Drafts=1,MailToFile_temp=0,Sent Items=1,Deleted Items=0", s.Folders())
        s.Shutdown()
        Assert.Matches("^Quote 8 \[»anna@example.com\]\[[-0-9 .]+\]\.msg$", Filed(dir))
    End Sub

    ''' <summary>With ActieBijSend off the send is passed by; with DirectSend the sent copy stays in Sent Items and is filed from there.</summary>
    <Fact>
    Public Sub SendIsPassedByWithoutActieBijSendAndFiledFromSentItemsWithDirectSend()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {}, "ActieBijSend=False")
        Assert.Equal("Sent Items/False", s.Send("Note 1", Path.Combine(dir, "Filed")))
        s.Shutdown()
        Assert.Equal("", Filed(dir))

        s = NewSession(dir, {}, "ActieBijSend=True", "DirectSend=True")
        Assert.Equal("Sent Items/False", s.Send("Quote 9", Path.Combine(dir, "Filed")))
        Assert.Equal("Inbox=0,Drafts=0,MailToFile_temp=0,Sent Items=1,Deleted Items=0", s.Folders())
        s.Shutdown()
        Assert.Matches("^Quote 9 \[»anna@example.com\]\[[-0-9 .]+\]\.msg$", Filed(dir))
    End Sub

    ''' <summary>A drop with "keep" ticked leaves the mails in Outlook; a drop from Deleted Items never deletes; a shortcut picked in the window's list aims it at its folder.</summary>
    <Fact>
    Public Sub DropKeepsTheMailsWhenAskedAndNeverDeletesFromDeletedItems()
        Dim dir As String = Nothing
        Dim s As Session = NewSession(dir, {"Order 5"}, "ActieBijSend=False")
        Directory.CreateDirectory(Path.Combine(dir, "Filed", "Second"))
        Directory.CreateDirectory(Path.Combine(dir, "Filed", "Third"))
        s.Drop(OL.OlDefaultFolders.olFolderInbox, Path.Combine(dir, "Filed"), True)
        Assert.Equal("Inbox=1,Drafts=0,Sent Items=0,Deleted Items=0", s.Folders())
        s.Drop(OL.OlDefaultFolders.olFolderInbox, Path.Combine(dir, "Filed", "Second"), False)
        s.Drop(OL.OlDefaultFolders.olFolderDeletedItems, Path.Combine(dir, "Filed", "Third"), False)
        Assert.Equal("Inbox=0,Drafts=0,Sent Items=0,Deleted Items=1", s.Folders())
        Assert.Equal(Path.Combine(dir, "Filed", "Third"), s.PickShortcut(Path.Combine(dir, "Filed", "Third")).TrimEnd("\"c, "/"c))
        s.Shutdown()
        For Each sub_ As String In {"", "Second", "Third"}
            Assert.Single(Directory.GetFiles(Path.Combine(dir, "Filed", sub_), "Order 5 *.msg"))
        Next
    End Sub
End Class
