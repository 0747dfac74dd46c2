Imports System.IO
Imports System.Windows.Forms
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' Favourite-folder shortcuts from the filing dialog, and the save-on-read prompt: each job from the
''' example host through the add-in's own path. The licence stays refused.
''' </summary>
<Collection("Registry")>
Public Class FavouritesAndReadPromptTests

    ''' <summary>Runs in a domain of its own (the add-in object is set once a domain): the host's Outlook and the add-in.</summary>
    Public Class Session
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Holds each setting's kind, name and former value, with Nothing for an absent setting.
        ''' Shutdown puts these back in the same order.
        ''' </summary>
        Private ReadOnly m_Before As New List(Of Tuple(Of INIRegistryLib.M2FRegType, String, String))
        ''' <summary>
        ''' A first-in, first-out queue of pairs: a fragment of a form class name and the action to
        ''' run on that form. Steps therefore have to be queued in the order their dialogs open.
        ''' </summary>
        Private ReadOnly m_Steps As New Queue(Of Tuple(Of String, Action(Of Form)))
        ''' <summary>
        ''' Holds the class names of the forms that a step ran on, in order. MarkRead returns them.
        ''' </summary>
        Public Shown As New List(Of String)

        Public Sub Start(ByVal Dir As String, ByVal Settings As String())
            ' Environment variables belong to the process, so this value also holds for the
            ' runner's other domains for as long as the process lives.
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:18714/")
            ' The three extra names are always recorded so their old values come back at shutdown.
            ' Their values are empty, so they are only remembered, never set. Anything the add-in
            ' writes to them during the session is undone.
            For Each setting As String In Settings.Concat({"ConfigKeyChanged=", "DefaultDirectory1=", "U:MRUFolderList="})
                ' The split is limited to two parts, so a value that holds "=" stays whole:
                ' "A=b=c" gives "A" and "b=c".
                Dim pair As String() = setting.Split({"="c}, 2)
                Dim kind As INIRegistryLib.M2FRegType = INIRegistryLib.M2FRegType.MailToFile_SETTINGS
                ' A "U:" prefix picks the user settings and is cut off: "U:MRUFolderList=" becomes
                ' MailToFile_USER_SETTINGS with the name "MRUFolderList".
                If pair(0).StartsWith("U:") Then kind = INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS : pair(0) = pair(0).Substring(2)
                m_Before.Add(Tuple.Create(kind, pair(0), INIRegistryLib.GetM2FRegValue(kind, pair(0), Nothing, Nothing)))
                If pair(1) <> "" Then INIRegistryLib.SetM2FRegValue(kind, pair(0), pair(1))
            Next
            OutlookHost.Program.Start(Dir)
            ' This is a Windows Forms timer, so it ticks on this thread every 100 ms. It also
            ' ticks while a modal dialog pumps messages, and that is how Answer reaches the
            ' dialogs.
            Dim timer As New Timer() With {.Interval = 100}
            AddHandler timer.Tick, AddressOf Answer
            timer.Start()
        End Sub

        ''' <summary>Runs the next step on the open dialog whose class name holds the step's name.</summary>
        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            If m_Steps.Count = 0 Then Exit Sub
            ' The demo reminder that filing shows without a licence is closed.
            For Each nag As Form In Application.OpenForms.OfType(Of clsInfoScreen)().Where(Function(o) o.Visible).ToList()
                nag.Close()
            Next
            ' The last visible form in OpenForms is taken as the one most recently opened.
            Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Visible)
            ' If the top form is not the one the head step names, the step stays queued and the
            ' next tick tries again.
            If f Is Nothing OrElse Not f.GetType().Name.Contains(m_Steps.Peek().Item1) Then Exit Sub
            Shown.Add(f.GetType().Name)
            ' The step is dequeued before its action runs. If the action enters a nested modal
            ' loop, later ticks already see the next step.
            m_Steps.Dequeue().Item2.Invoke(f)
        End Sub

        Private Sub [Step](ByVal Name As String, ByVal Act As Action(Of Form))
            m_Steps.Enqueue(Tuple.Create(Name, Act))
        End Sub

        ''' <summary>Clicks a control after this tick (a click that opens a dialog returns when it closes).</summary>
        Private Shared Sub Click(ByVal f As Form, ByVal Name As String)
            ' The control is first looked up by name through all nested controls. Failing that, a
            ' button is matched by its text with the "&" mnemonic marks removed, so "&Yes" matches
            ' "Yes". The control found must be a button for the cast below.
            Dim c As Control = f.Controls.Find(Name, True).FirstOrDefault()
            If c Is Nothing Then c = All(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = Name)
            f.BeginInvoke(New MethodInvoker(Sub() CType(c, Button).PerformClick()))
        End Sub

        Private Shared Function All(ByVal Parent As Control) As IEnumerable(Of Control)
            ' Flattens the tree depth-first: each control, followed by all of its descendants.
            Return Parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(All(c)))
        End Function

        Private Shared Sub Press(ByVal Id As String)
            ' Finds the ribbon control by its id in the explorer's ribbon XML and runs its
            ' onAction callback with the active explorer, as a ribbon click would. First throws if
            ' no control has that id.
            OutlookHost.Program.Callback(OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).First(Function(c) c.Attribute("id").Value = Id), "onAction", OutlookHost.Program.App.ActiveExplorer())
        End Sub

        Private Shared Function InboxMail(ByVal Subject As String) As Object
            ' Returns the first Inbox item with this subject and throws if there is none.
            Return OutlookHost.Program.App.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Items.Cast(Of Object)().First(Function(i) CStr(i.Subject) = Subject)
        End Function

        ''' <summary>
        ''' Options' OK on the first save-screen entry (the full filing dialog, kept for the demo period), then the filing dialog
        ''' on the mail: its shortcut button adds a shortcut to the target by name in frmShortcuts, the
        ''' favourites list it and picking it fills the folder, then it is deleted again. Returns what was seen.
        ''' A shortcut folder given as Made is away while the filing dialog opens and back before the shortcut button; the favourite is not picked.
        ''' </summary>
        Public Function Shortcut(ByVal Subject As String, ByVal Target As String, ByVal Name As String, Optional ByVal Made As String = Nothing) As String
            Dim seen As New List(Of String)
            ' Builds the path of the shortcut file from the shortcut folder, a "/" and Name plus
            ' ".lnk". Later steps check whether this file exists after the add and after the
            ' delete.
            Dim lnk As String = M2FLib.GoodPath(M2FMetaCollect.GetShortcutFolder(), True, "/") & Name & ".lnk"
            ' The dialog is captured in the first filing-dialog step so that later steps reach its
            ' controls. Each later "clsInteractor" step meets the same dialog again once
            ' frmShortcuts closes.
            Dim dialog As clsInteractor = Nothing
            ' OK is enabled by a change.
            [Step]("clsOptions", Sub(f)
                                     f.Controls.Find("txtSavePath1", True)(0).Text = Target
                                     CType(f.Controls.Find("cboSaveScreen", True)(0), ComboBox).SelectedIndex = 0
                                     Click(f, "btnOK")
                                 End Sub)
            ' Press blocks inside the modal Options dialog, and the queued step answers it there.
            ' After OK, Press returns.
            Press("M2F_Options")
            If Made IsNot Nothing Then Directory.Delete(Made)
            [Step]("clsInteractor", Sub(f)
                                        dialog = CType(f, clsInteractor)
                                        ' Records whether the shortcut button is shown. The tests
                                        ' expect "button True".
                                        seen.Add("button " & dialog.btnShortcut.Visible)
                                        dialog.cboSaveIn.Text = Target
                                        If Made IsNot Nothing Then Directory.CreateDirectory(Made)
                                        Click(f, "btnShortcut")
                                    End Sub)
            [Step]("frmShortcuts", Sub(f)
                                       f.Controls.Find("txtName", True)(0).Text = Name
                                       CType(f.Controls.Find("btnAdd", True)(0), Button).PerformClick()
                                       ' Records whether the .lnk file exists right after btnAdd,
                                       ' giving "added True".
                                       seen.Add("added " & File.Exists(lnk))
                                       ' Closing lets the posted shortcut click finish, which
                                       ' hands control back to the filing dialog for the next
                                       ' step.
                                       f.Close()
                                   End Sub)
            [Step]("clsInteractor", Sub(f)
                                        ' The favourites list is read again after frmShortcuts has
                                        ' closed.
                                        seen.Add("favourite " & dialog.cboFavsFolder.Items.Contains(Name))
                                        If Made Is Nothing Then
                                            dialog.cboFavsFolder.SelectedItem = Name
                                            ' The radio button's text carries a leading space
                                            ' before the folder. The expected text is therefore
                                            ' "picked", two spaces, then the target.
                                            seen.Add("picked " & dialog.rdbFavorites.Text)
                                        End If
                                        Click(dialog, "btnShortcut")
                                    End Sub)
            [Step]("frmShortcuts", Sub(f)
                                       ' Selecting the shortcut by name and pressing delete raises
                                       ' a confirmation. The following "MessageBox" step answers
                                       ' it.
                                       CType(f.Controls.Find("cboShortcuts", True)(0), ComboBox).SelectedItem = Name
                                       Click(f, "btnDelete")
                                   End Sub)
            [Step]("MessageBox", Sub(f) Click(f, "Yes"))
            [Step]("frmShortcuts", Sub(f)
                                       ' Gives "deleted True" once the .lnk file is gone.
                                       seen.Add("deleted " & Not File.Exists(lnk))
                                       f.Close()
                                   End Sub)
            [Step]("clsInteractor", Sub(f)
                                        seen.Add("favourite " & dialog.cboFavsFolder.Items.Contains(Name))
                                        ' Cancel closes the filing dialog without filing anything,
                                        ' and Press at the end of this method returns.
                                        Click(dialog, "btnCancel")
                                    End Sub)
            Dim expl As OL.ExplorerWindow = CType(OutlookHost.Program.App.ActiveExplorer, OL.ExplorerWindow)
            expl.AddToSelection(InboxMail(Subject))
            Press("M2F_M2F_Exp")
            ' Steps that were never reached are dropped, so they cannot fire on a later dialog.
            m_Steps.Clear()
            Return String.Join(", ", seen)
        End Function

        ''' <summary>Marks the unread Inbox mail read; the question is answered Yes and the filing dialog saves to the target.</summary>
        Public Function MarkRead(ByVal Subject As String, ByVal Target As String) As String
            Dim mail As Object = InboxMail(Subject)
            ' The tests expect the mail to be unread beforehand, which appears as "True" at the
            ' start of the result.
            Dim was As Boolean = CBool(mail.UnRead)
            [Step]("MessageBox", Sub(f) Click(f, "Yes"))
            [Step]("clsInteractor", Sub(f)
                                        CType(f, clsInteractor).cboSaveIn.Text = Target
                                        Click(f, "btnSave")
                                    End Sub)
            ' This is the change that the add-in answers with its question. The settings
            ' MarkNotArchivedEmail and SaveUnread, given at session start, switch that behaviour
            ' on.
            mail.UnRead = False
            ' Waits at most 30 rounds of 100 ms, about three seconds. DoEvents lets the timer tick
            ' and the dialogs run, and the loop leaves as soon as both steps have run.
            For i As Integer = 1 To 30
                If m_Steps.Count = 0 Then Exit For
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next
            m_Steps.Clear()
            ' An example result is "True MessageBoxForm,clsInteractor": the former unread state,
            ' then the forms in the order they were answered.
            Return was & " " & String.Join(",", Shown)
        End Function

        Public Sub Shutdown()
            ' The host is shut down first, so any setting the add-in writes while closing is
            ' overwritten by the restore below.
            OutlookHost.Program.Shutdown()
            For Each b In m_Before
                If b.Item3 Is Nothing Then
                    INIRegistryLib.DeleteM2FRegValue(b.Item1, b.Item2)
                Else
                    INIRegistryLib.SetM2FRegValue(b.Item1, b.Item2, b.Item3)
                End If
            Next
        End Sub
    End Class

    Private Shared Function NewSession(ByVal Dir As String, ParamArray Settings As String()) As Session
        ' The host loads this .eml into its Inbox. "Offer" is the subject the tests look up.
        File.WriteAllText(Path.Combine(Dir, "Offer.eml"), "From: Anna <anna@example.com>" & vbCrLf & "To: you@example.com" & vbCrLf &
            "Subject: Offer" & vbCrLf & "Date: Tue, 3 Mar 2026 10:20:00 +0000" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Prices" & vbCrLf)
        ' The domain gets the same base directory, so the test assembly and the add-in load there.
        ' The GUID keeps each domain name unique.
        Dim domain As AppDomain = AppDomain.CreateDomain("j15-" & Guid.NewGuid().ToString("N"), Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory})
        ' Session is a MarshalByRefObject, so this returns a proxy. Every call on it, including
        ' Start, runs in the new domain.
        Dim s As Session = CType(domain.CreateInstanceAndUnwrap(GetType(Session).Assembly.FullName, GetType(Session).FullName), Session)
        s.Start(Dir, Settings)
        Return s
    End Function

    Private Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        ' The "Filed" subfolder is made up front, because the tests file into it.
        Directory.CreateDirectory(Path.Combine(dir, "Filed"))
        Return dir
    End Function

    <Fact>
    Public Sub ShortcutAddedInTheShortcutDialogIsAFavouriteUntilDeleted()
        Dim dir As String = TempDir()
        Dim target As String = Path.Combine(dir, "Filed")
        Dim s As Session = NewSession(dir)
        ' The shortcut folder is left at its default, so the favourite is picked and "picked"
        ' appears in the result.
        Dim seen As String = s.Shortcut("Offer", target, "J15 fav")
        s.Shutdown()
        Assert.Equal("button True, added True, favourite True, picked  " & target & ", deleted True, favourite False", seen)
    End Sub

    <Fact>
    Public Sub ShortcutDeletedWhileNoFavouriteIsPickedLeavesTheFavourites()
        Dim dir As String = TempDir()
        Dim folder As String = Path.Combine(dir, "Shortcuts")
        Directory.CreateDirectory(folder)
        ' The shortcut folder is set to a folder of this test. It is passed on as Made, so it is
        ' gone while the filing dialog opens and no favourite is picked.
        Dim s As Session = NewSession(dir, "ShortcutFolder=" & folder)
        Dim seen As String = s.Shortcut("Offer", Path.Combine(dir, "Filed"), "J15 fav", folder)
        s.Shutdown()
        Assert.Equal("button True, added True, favourite True, deleted True, favourite False", seen)
    End Sub

    <Fact>
    Public Sub MarkingAnUnreadInboxMailReadAsksAndYesFilesIt()
        Dim dir As String = TempDir()
        ' Both settings are needed for the question to appear when an unread Inbox mail is marked
        ' read.
        Dim s As Session = NewSession(dir, "MarkNotArchivedEmail=true", "SaveUnread=true")
        Dim seen As String = s.MarkRead("Offer", Path.Combine(dir, "Filed"))
        s.Shutdown()
        Assert.Equal("True MessageBoxForm,clsInteractor", seen)
        ' Exactly one file is expected, named from the subject, then the sender and the sent time
        ' in brackets.
        Assert.Equal({"Offer [«anna@example.com][2026-03-03 10.20.00].msg"}, Directory.GetFiles(Path.Combine(dir, "Filed")).Select(Function(f) Path.GetFileName(f)))
    End Sub
End Class
