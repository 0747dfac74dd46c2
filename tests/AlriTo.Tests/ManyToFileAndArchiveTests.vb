Imports System.IO
Imports System.Windows.Forms
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' Many-to-file, the SharePoint target, legacy, auto-archive and the database records: each job
''' from the example host through the add-in's own path, then the rules they rest on. The licence
''' stays refused: its gate shows the reminder, and the tests start behind it.
''' </summary>
<Collection("Registry")>
Public Class ManyToFileAndArchiveTests

    ''' <summary>Runs in a domain of its own (the add-in object is set once a domain): the host's Outlook and the add-in.</summary>
    Public Class Session
        Inherits MarshalByRefObject

        ''' <summary>
        ''' Holds each setting's kind, name and value from before Start overwrote it, with Nothing
        ''' when it had none, so that Shutdown can put back or delete each one in turn.
        ''' </summary>
        Private ReadOnly m_Before As New List(Of Tuple(Of INIRegistryLib.M2FRegType, String, String))

        ''' <summary>
        ''' Each entry is "Name=Value" and is split at the first "=" only, so "AA_Rules=" gives the
        ''' name AA_Rules with an empty value and a value may itself hold "=". All entries are
        ''' written before the host is started with Dir, the folder where the tests put their .eml
        ''' files, so they are in place when it starts.
        ''' </summary>
        Public Sub Start(ByVal Dir As String, ByVal Settings As String())
            For Each setting As String In Settings
                Dim pair As String() = setting.Split({"="c}, 2)
                Dim kind As INIRegistryLib.M2FRegType = INIRegistryLib.M2FRegType.MailToFile_SETTINGS
                ' A "U:" prefix picks the user-settings kind and is cut off, so "U:Name=1" writes
                ' Name=1 there; any other entry goes to the general settings.
                If pair(0).StartsWith("U:") Then kind = INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS : pair(0) = pair(0).Substring(2)
                ' Reads the old value before the write; otherwise Shutdown could not restore it.
                m_Before.Add(Tuple.Create(kind, pair(0), INIRegistryLib.GetM2FRegValue(kind, pair(0), Nothing, Nothing)))
                INIRegistryLib.SetM2FRegValue(kind, pair(0), pair(1))
            Next
            OutlookHost.Program.Start(Dir)
        End Sub

        ''' <summary>Answers the next form of type T that shows, from the message loop.</summary>
        Private Shared Sub Answer(Of T As Form)(ByVal Action As Action(Of T), Optional ByVal Name As String = Nothing)
            ' A WinForms timer ticks on this thread's message loop, including the loop of a modal
            ' dialog, so it can act on a dialog while the call that showed it is still blocked.
            Dim timer As New Timer() With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       ' With Name Nothing, any form of type T matches. Otherwise
                                       ' only a form with exactly that Name matches, so "" matches
                                       ' only forms that have no name.
                                       Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(o) Name Is Nothing OrElse o.Name = Name)
                                       ' Waits until the form is shown, so the action works on the
                                       ' visible dialog and not on one that is only listed.
                                       If f Is Nothing OrElse Not f.Visible Then Exit Sub
                                       ' Stopped before the action because the action may open
                                       ' another modal dialog whose loop keeps this timer ticking.
                                       ' Stopping first means the action runs once.
                                       timer.Stop()
                                       Try
                                           ' An exception here would escape into the message loop
                                           ' of whatever dialog is open, so it is written to
                                           ' standard error instead and the test fails on its
                                           ' assertions.
                                           Action(f)
                                       Catch ex As Exception
                                           Console.Error.WriteLine("ANSWER " & ex.ToString())
                                       End Try
                                   End Sub
            timer.Start()
        End Sub

        ''' <summary>
        ''' Searches nested containers too and takes the first control with that name. It throws
        ''' when none matches. The result is an Object so that callers can use PerformClick or Text
        ''' late-bound on any control type.
        ''' </summary>
        Private Shared Function Ctl(ByVal Form As Form, ByVal Name As String) As Object
            Return Form.Controls.Find(Name, True)(0)
        End Function

        ''' <summary>Makes Inbox subfolders holding copies of the Inbox mails: "Name:subject,subject".</summary>
        Public Sub MakeFolders(ByVal ParamArray Specs As String())
            ' Each spec is "Path:subjects". "Clients\Acme:Order" walks Inbox, then Clients, then
            ' Acme, reusing a subfolder of that name or adding it. A spec without ":" throws at
            ' parts(1).
            Dim inbox As OL.MAPIFolder = OutlookHost.Program.App.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox)
            For Each spec As String In Specs
                Dim parts As String() = spec.Split(":"c)
                Dim folder As OL.MAPIFolder = inbox
                For Each name As String In parts(0).Split("\"c)
                    Dim found As OL.MAPIFolder = Nothing
                    ' Scans every subfolder, so when names repeat the last match is used.
                    For Each f As OL.MAPIFolder In folder.Folders
                        If f.Name = name Then found = f
                    Next
                    ' Adds the folder only when no subfolder of that name was found, so specs that
                    ' share a path such as "Clients" and "Clients\Acme" fill the same folders.
                    folder = If(found, folder.Folders.Add(name))
                Next
                ' Empty entries are dropped, so "Clients:" only makes the folder and copies
                ' nothing.
                For Each subject As String In parts(1).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                    For Each item As Object In inbox.Items
                        ' Every Inbox item with the subject is copied and the copy is moved out,
                        ' so the Inbox keeps its originals and several specs can draw on the same
                        ' mails.
                        If item.Subject = subject Then item.Copy().Move(folder)
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Shared by ManyToFile and Legacy: the ribbon click through the licence reminder happens
        ''' only on the first such call of a session, and later calls go straight to the dialog.
        ''' </summary>
        Private m_Clicked As Boolean

        ''' <summary>Clicks a control of the explorer's ribbon; the licence's reminder that it shows is closed.</summary>
        Public Sub Click(ByVal Id As String)
            ' The closer is queued before the callback because the callback shows the reminder
            ' modally and returns only after it closes. It closes the first visible form of any
            ' type.
            Answer(Of Form)(Sub(f) f.Close())
            ' Finds the ribbon control in the explorer's ribbon XML by its id attribute (First
            ' throws when no control has that id), then calls its onAction callback with the
            ' active explorer.
            OutlookHost.Program.Callback(OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).First(Function(c) c.Attribute("id").Value = Id), "onAction", OutlookHost.Program.App.ActiveExplorer())
        End Sub

        ''' <summary>
        ''' Captions are added in the order the boxes show, each ending in ";", and are kept across
        ''' every ManyToFile call of the session. One box captioned MailToFile reads "MailToFile;".
        ''' </summary>
        Private m_Messages As String = ""

        ''' <summary>The captions of the message boxes that showed during many-to-file, each closed.</summary>
        Public ReadOnly Property Messages As String
            Get
                Return m_Messages
            End Get
        End Property

        ''' <summary>Many-to-file from the ribbon (the licence gate), then behind the gate as the click goes
        ''' on (only on an offline session): the dialog answered with the folder picked in Outlook's
        ''' picker, the target and the options; message boxes are closed.</summary>
        Public Function ManyToFile(ByVal Folder As String, ByVal Target As String, ByVal Subfolders As Boolean, ByVal Period As String, ByVal Range As String) As String
            ' The first call goes through the ribbon; later calls in the same session only answer
            ' the dialog that the run shows.
            If Not m_Clicked Then Click("M2F_Many") : m_Clicked = True
            ' Captured by the handler below and filled when the dialog is answered; an empty
            ' result means the dialog never showed.
            Dim answered As String = ""
            ' The dialog type is picked by target: a target starting with "https" waits for the
            ' form named clsManyToFileSP, any other waits for clsManyToFile. The parameter is an
            ' Object so the same late-bound property sets work on either dialog.
            Answer(Of Form)(Sub(f As Object)
                                         ' The picker handler is queued before the browse button
                                         ' is clicked, because that click shows the picker modally
                                         ' and does not return until it closes.
                                         Answer(Of Form)(Sub(p)
                                                             Dim list As ListBox = CType(p.Controls("Folders"), ListBox)
                                                             ' Takes the first entry that ends in "\" and the
                                                             ' folder name, so "Clients" matches a path ending in
                                                             ' "\Inbox\Clients" and not one ending in
                                                             ' "\Clients\Acme". It throws inside the handler when
                                                             ' nothing matches.
                                                             list.SelectedItem = list.Items.Cast(Of String)().First(Function(s) s.EndsWith("\" & Folder))
                                                             p.AcceptButton.PerformClick()
                                                         End Sub, "PickFolder")
                                         Ctl(f, "btnOutlookFolder").PerformClick()
                                         f.WindowsFolderPath = Target
                                         f.IncludeSubfolders = Subfolders
                                         ' The flag is set as the text "True" or "False": an empty
                                         ' Period clears it.
                                         f.PeriodChecked = (Period <> "").ToString()
                                         ' Period and Range are each two values joined by "-". A
                                         ' range "B-Y" gives the start "B" and the end "Y".
                                         If Period <> "" Then f.PeriodDateFrom = Period.Split("-"c)(0) : f.PeriodDateTill = Period.Split("-"c)(1)
                                         If Range <> "" Then f.RangeChecked = True : f.RangeStart = Range.Split("-"c)(0) : f.RangeEnd = Range.Split("-"c)(1)
                                         ' Read after the picker closed, so it holds the picked
                                         ' folder's full path. The first test expects it to end in
                                         ' "\Inbox\Clients".
                                         answered = Ctl(f, "txtOutlookFolder").Text
                                         Ctl(f, "btnOK").PerformClick()
                                     End Sub, If(Target.StartsWith("https"), "clsManyToFileSP", "clsManyToFile"))
            ' Runs beside the work: every 200 ms each visible message box has its caption recorded
            ' and is closed, so the run goes on to its end.
            Dim boxes As New Timer() With {.Interval = 200}
            AddHandler boxes.Tick, Sub()
                                       ' The list is copied first because closing a form changes
                                       ' Application.OpenForms while it is being walked.
                                       For Each m As Form In Application.OpenForms.OfType(Of Form)().Where(Function(o) o.Visible AndAlso o.GetType().Name = "MessageBoxForm").ToList()
                                           m_Messages &= m.Text & ";"
                                           m.Close()
                                       Next
                                   End Sub
            boxes.Start()
            ' Only when IsOffline holds does RunManyToFileNET run inside this call, and only then
            ' is the box closer live while it runs.
            If IsOffline() Then RunManyToFileNET()
            boxes.Stop()
            Return answered
        End Function

        ''' <summary>Saves the Inbox mails as .msg files under plain names (filed long ago).</summary>
        Public Sub SaveInbox(ByVal Dir As String)
            ' Files are numbered from 1 in the order the Inbox lists its items, giving mail1.msg,
            ' mail2.msg and so on.
            Dim n As Integer = 0
            For Each item As Object In OutlookHost.Program.App.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Items
                n += 1
                item.SaveAs(Path.Combine(Dir, "mail" & n & ".msg"))
            Next
        End Sub

        ''' <summary>Legacy from the ribbon (the licence gate), then behind the gate: the dialog answered with the folder.</summary>
        Public Sub Legacy(ByVal Folder As String, ByVal Subdirs As Boolean)
            ' Shares m_Clicked with ManyToFile, so after either has clicked once, the other does
            ' not click again.
            If Not m_Clicked Then Click("M2F_Leg") : m_Clicked = True
            ' clsLecagy is answered by its own controls and closed with OK; RunLegacyNET then runs
            ' on every call.
            Answer(Of clsLecagy)(Sub(f)
                                     f.txtDirectory.Text = Folder
                                     f.Subdirs = Subdirs
                                     f.btnOK.PerformClick()
                                 End Sub)
            RunLegacyNET()
        End Sub

        ''' <summary>The store's root path, as rules name it.</summary>
        Public Function StoreRoot() As String
            ' Rules name folders from this root path; the tests build rule paths as this value
            ' followed by "\Inbox\Clients".
            Return OutlookHost.Program.App.Session.DefaultStore.GetRootFolder().FolderPath
        End Function

        ''' <summary>Auto-archive from the ribbon: the rules window, its first rule run at once, then closed.</summary>
        Public Function AutoArchive() As String
            ' Stays -1 when the rules window never shows, so the result shows that case apart from
            ' an empty grid.
            Dim rows As Integer = -1
            Answer(Of clsAutoArchive)(Sub(f)
                                          ' The grid is counted before the run, so the number is
                                          ' the number of rules loaded from AA_Rules.
                                          rows = f.dgvRules.Rows.Count
                                          f.dgvRules.Rows(0).Selected = True
                                          f.btnArchiveSelected.PerformClick()
                                          ' Saves and closes only when the window is still open
                                          ' after the run.
                                          If f.Visible Then f.btnSaveClose.PerformClick()
                                      End Sub)
            Click("M2F_AutoArchive")
            ' Collects "Folder/Subject" for each item left in each direct Inbox subfolder after
            ' the run, showing what the rules moved away.
            Dim left As New List(Of String)
            For Each f As OL.MAPIFolder In OutlookHost.Program.App.Session.GetDefaultFolder(OL.OlDefaultFolders.olFolderInbox).Folders
                For Each item As Object In f.Items
                    left.Add(f.Name & "/" & item.Subject)
                Next
            Next
            ' The result is the row count, characters 2 to 4 of AA_Executed and the leftovers,
            ' such as "1 100 Clients/Offer". The test that sets AA_Executed writes two day digits
            ' followed by one flag per rule, so these three characters are the flags of the first
            ' three rules. Substring throws when the value is shorter than five characters.
            Return rows & " " & INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", "").Substring(2, 3) & " " & String.Join(",", left)
        End Function

        ''' <summary>Auto-archive's timer, started from the rules window (after a rule added in the rule dialog, when
        ''' a folder is given: picked in the picker, the rule document browsed to, always, at midnight if asked): its ticks run for a while, then it stops.</summary>
        Public Function ArchiveTimer(Optional ByVal Folder As String = Nothing, Optional ByVal Doc As String = Nothing, Optional ByVal Midnight As Boolean = False) As String
            ' A message box (a fault) is closed, so the run goes on to its result.
            Dim boxes As New Timer() With {.Interval = 300}
            ' Closes message boxes whether or not they are visible yet.
            AddHandler boxes.Tick, Sub() Application.OpenForms.OfType(Of Form)().Where(Function(o) o.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(o) o.Close())
            boxes.Start()
            ' The rules window stays open while its timer runs, so Start is clicked inside the
            ' handler and the pump below keeps the ticks going.
            Answer(Of clsAutoArchive)(Sub(f)
                                          ' Without a folder no rule is added, and the rules
                                          ' already in AA_Rules are run.
                                          If Folder IsNot Nothing Then
                                              ' Every nested handler is queued before the click
                                              ' that shows its modal dialog: the picker before
                                              ' btnOutlookFolder, the open dialog before
                                              ' btnSelectRuleDoc, and the rule dialog before
                                              ' btnRulesAdd.
                                              Answer(Of clsArchiveRule)(Sub(r)
                                                                            Answer(Of Form)(Sub(p)
                                                                                                Dim list As ListBox = CType(p.Controls("Folders"), ListBox)
                                                                                                list.SelectedItem = list.Items.Cast(Of String)().First(Function(x) x.EndsWith("\" & Folder))
                                                                                                p.AcceptButton.PerformClick()
                                                                                            End Sub, "PickFolder")
                                                                            r.btnOutlookFolder.PerformClick()
                                                                            ' Mono's open dialog is the one form without a name: the document's path typed, Open.
                                                                            Answer(Of Form)(Sub(d)
                                                                                                ' Only controls of the exact type ComboBox count,
                                                                                                ' not subclasses; the last of them takes the
                                                                                                ' document's path.
                                                                                                d.Controls.OfType(Of ComboBox)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = Doc
                                                                                                d.AcceptButton.PerformClick()
                                                                                            End Sub, "")
                                                                            r.btnSelectRuleDoc.PerformClick()
                                                                            ' Today is the date at 00:00, so the rule's time is
                                                                            ' set to midnight.
                                                                            If Midnight Then r.dtpTime.Value = Today
                                                                            r.cboScheduleDays.Text = "Always"
                                                                            r.btnSave.PerformClick()
                                                                            ' Cancels only when saving left the rule dialog
                                                                            ' open.
                                                                            If r.Visible Then r.btnCancel.PerformClick()
                                                                        End Sub)
                                              f.btnRulesAdd.PerformClick()
                                          End If
                                          f.btnArchiveStart.PerformClick()
                                      End Sub)
            Click("M2F_AutoArchive")
            ' Pumps the message loop for three seconds, every 20 ms, so the add-in's timer and the
            ' test's own timers tick on this thread while the method waits.
            Dim until As Date = Now.AddSeconds(3)
            Do While Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            PublicValues.AddIn.GetOLActiveIExplorers(False)(0).TimerStarted = False
            boxes.Stop()
            ' Padding to four characters keeps Substring from throwing when AA_Executed is empty
            ' or short. The two characters after the day digits are the first two rules' flags,
            ' such as "10".
            Return INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", "").PadRight(4).Substring(2, 2)
        End Function

        ''' <summary>The rules window from the ribbon: the rule of the given row removed, the question answered Yes, then saved and closed.</summary>
        Public Function RemoveRule(ByVal Row As Integer) As String
            Dim yes As New Timer() With {.Interval = 200}
            ' On each visible message box, clicks the button whose text is "Yes" once the "&"
            ' mnemonic markers are removed, so the removal question is answered.
            AddHandler yes.Tick, Sub() Application.OpenForms.OfType(Of Form)().Where(Function(o) o.Visible AndAlso o.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(o) o.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
            yes.Start()
            Answer(Of clsAutoArchive)(Sub(f)
                                          ' Clearing the selection first makes sure only the row
                                          ' asked for is selected; otherwise a default selection
                                          ' could be removed along with it.
                                          f.dgvRules.ClearSelection()
                                          f.dgvRules.Rows(Row).Selected = True
                                          f.btnRulesRemove.PerformClick()
                                          f.btnSaveClose.PerformClick()
                                      End Sub)
            ' No reminder shows before this window, so the click goes without Click's closer.
            OutlookHost.Program.Callback(OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).First(Function(c) c.Attribute("id").Value = "M2F_AutoArchive"), "onAction", OutlookHost.Program.App.ActiveExplorer())
            yes.Stop()
            ' Read after the window saved and closed, so the result is the stored rule list.
            Return Setting("AA_Rules")
        End Function

        Public Function Setting(ByVal Name As String) As String
            ' Reads from the general settings; a missing value gives "".
            Return INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, Name, "")
        End Function

        Public Sub Shutdown()
            ' The host is shut down before the settings are put back. A value that was absent
            ' before is deleted; any other value is written back. Values the tests write directly,
            ' such as AA_Rules, are not in this list, so those tests delete them themselves.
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

    Private Shared Function TempDir() As String
        ' A GUID in "N" form (32 hex digits, no hyphens) gives each test a directory of its own
        ' under the temp path.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Private Shared Sub Eml(ByVal Dir As String, ByVal Subject As String, ByVal Day As String)
        ' A minimal message with the subject as both file name and header. The time is always
        ' 10:20:00 UTC, which is why every expected file name ends in the same "10.20.00" time.
        File.WriteAllText(Path.Combine(Dir, Subject & ".eml"), "From: Anna <anna@example.com>" & vbCrLf & "To: you@example.com" & vbCrLf &
            "Subject: " & Subject & vbCrLf & "Date: " & Day & " 10:20:00 +0000" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Body of " & Subject & vbCrLf)
    End Sub

    Private Shared Function NewSession(ByVal Dir As String, ParamArray Settings As String()) As Session
        ' A fresh domain per session, with this domain's base directory so it finds the same
        ' assemblies. Because Session derives from MarshalByRefObject, the object returned is a
        ' proxy, and every call on it runs in that domain.
        Dim domain As AppDomain = AppDomain.CreateDomain("j13-" & Guid.NewGuid().ToString("N"), Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory})
        Dim s As Session = CType(domain.CreateInstanceAndUnwrap(GetType(Session).Assembly.FullName, GetType(Session).FullName), Session)
        s.Start(Dir, Settings)
        Return s
    End Function

    Private Shared Function Files(ByVal Dir As String) As String
        ' Paths are made relative (assuming Dir has no trailing separator), use "/" and are sorted
        ' ordinally. Uppercase comes before lowercase, so "Subdirs.m2fxml" sorts before
        ' "legacy.m2fxml" and "Acme/..." before "Offer ...".
        Return String.Join("|", Directory.GetFiles(Dir, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(Dir.Length + 1).Replace("\", "/")).OrderBy(Function(f) f, StringComparer.Ordinal))
    End Function

    <Fact>
    Public Sub ManyToFileSavesAFolderTree()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026") : Eml(dir, "Order", "Wed, 4 Mar 2026")
        Dim target As String = Path.Combine(dir, "out")
        Directory.CreateDirectory(target)
        Dim s As Session = NewSession(dir)
        ' Offer is copied into Clients and Order into Clients\Acme, so the picked folder has one
        ' mail of its own and one in a subfolder.
        s.MakeFolders("Clients:Offer", "Clients\Acme:Order")
        Dim picked As String = s.ManyToFile("Clients", target, True, "", "")
        s.Shutdown()
        Assert.EndsWith("\Inbox\Clients", picked)
        ' With subfolders on, the output repeats the folder tree. Each name carries the subject,
        ' the sender's address in brackets and the sent time.
        Assert.Equal("Acme/Order [«anna@example.com][2026-03-04 10.20.00].msg|Offer [«anna@example.com][2026-03-03 10.20.00].msg", Files(target))
    End Sub

    <Fact>
    Public Sub ManyToFileKeepsToPeriodRangeAndSubfolderChoice()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026") : Eml(dir, "Order", "Wed, 4 Mar 2026")
        ' ManyToFileRange=True is set at start; the test relies on it for the range choice of the
        ' second run.
        Dim s As Session = NewSession(dir, "ManyToFileRange=True")
        s.MakeFolders("Clients:Offer,Order", "Clients\Acme:Offer,Order", "Clients\Beta:Offer,Order", "Clients\Zeta:Order")
        For Each t As String In {"a", "b", "c"}
            Directory.CreateDirectory(Path.Combine(dir, t))
        Next
        ' Each run writes to its own directory. The period keeps only the Order mails, at every
        ' level of the tree.
        s.ManyToFile("Clients", Path.Combine(dir, "a"), True, "20260304-20260331", "")
        ' The range "B-Y" lets through only the Beta subfolder, with both of its mails, and leaves
        ' out Clients' own mails, Acme and Zeta.
        s.ManyToFile("Clients", Path.Combine(dir, "b"), True, "", "B-Y")
        ' With subfolders off, only the mails filed directly in Clients are saved, with no
        ' subdirectories.
        s.ManyToFile("Clients", Path.Combine(dir, "c"), False, "", "")
        s.Shutdown()
        Assert.Equal("Acme/Order [«anna@example.com][2026-03-04 10.20.00].msg|Beta/Order [«anna@example.com][2026-03-04 10.20.00].msg|" &
                     "Order [«anna@example.com][2026-03-04 10.20.00].msg|Zeta/Order [«anna@example.com][2026-03-04 10.20.00].msg", Files(Path.Combine(dir, "a")))
        Assert.Equal("Beta/Offer [«anna@example.com][2026-03-03 10.20.00].msg|Beta/Order [«anna@example.com][2026-03-04 10.20.00].msg", Files(Path.Combine(dir, "b")))
        Assert.Equal("Offer [«anna@example.com][2026-03-03 10.20.00].msg|Order [«anna@example.com][2026-03-04 10.20.00].msg", Files(Path.Combine(dir, "c")))
    End Sub

    <Fact>
    Public Sub ManyToFileUploadsToASharePointSite()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026")
        Dim sites As String = Path.Combine(dir, "sites")
        Directory.CreateDirectory(Path.Combine(sites, "sp.example", "sites", "team", "Docs"))
        Dim before As String = Environment.GetEnvironmentVariable("SHAREPOINT_SITES")
        ' The environment is process-wide, so the new domain sees SHAREPOINT_SITES. The upload is
        ' expected under this directory at the link's host, then its path.
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", sites)
        Dim s As Session = NewSession(dir, "M2FSP=True")
        s.MakeFolders("Clients:Offer")
        s.ManyToFile("Clients", "https://sp.example/sites/team/Docs/Mail", False, "", "")
        s.Shutdown()
        ' Restored after Shutdown so later tests see the earlier value, or none.
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", before)
        Assert.Equal("sp.example/sites/team/Docs/Mail/Offer [«anna@example.com][2026-03-03 10.20.00].msg", Files(sites))
    End Sub

    <Fact>
    Public Sub ManyToFileToASiteThatFailedOnceUploadsThereOnceTheSiteIsUp()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026")
        Dim sites As String = Path.Combine(dir, "sites")
        Directory.CreateDirectory(Path.Combine(sites, "sp.example", "sites", "team", "Docs"))
        Dim before As String = Environment.GetEnvironmentVariable("SHAREPOINT_SITES")
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", sites)
        Dim s As Session = NewSession(dir, "M2FSP=True")
        s.MakeFolders("Clients:Offer")
        s.ManyToFile("Clients", "https://sp.example/sites/team/Docs/Mail", False, "", "")
        ' The sales library does not exist yet, so this upload fails and nothing is written for
        ' it.
        s.ManyToFile("Clients", "https://sp.example/sites/sales/Docs/Mail", False, "", "")
        Directory.CreateDirectory(Path.Combine(sites, "sp.example", "sites", "sales", "Docs"))
        ' The same target once its library exists: the file appears there, and the earlier team
        ' upload is still in place.
        s.ManyToFile("Clients", "https://sp.example/sites/sales/Docs/Mail", False, "", "")
        s.Shutdown()
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", before)
        Assert.Equal("sp.example/sites/sales/Docs/Mail/Offer [«anna@example.com][2026-03-03 10.20.00].msg|sp.example/sites/team/Docs/Mail/Offer [«anna@example.com][2026-03-03 10.20.00].msg", Files(sites))
    End Sub

    <Fact>
    Public Sub ManyToFileToAMissingLibraryFailsToUpload()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026")
        Dim sites As String = Path.Combine(dir, "sites")
        ' Only the site's folder exists, with no library under it.
        Directory.CreateDirectory(Path.Combine(sites, "sp.example", "sites", "team"))
        Dim before As String = Environment.GetEnvironmentVariable("SHAREPOINT_SITES")
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", sites)
        Dim s As Session = NewSession(dir, "M2FSP=True")
        s.MakeFolders("Clients:Offer")
        s.ManyToFile("Clients", "https://sp.example/sites/team/NoSuchLib/Mail", False, "", "")
        Dim shown As String = s.Messages
        s.Shutdown()
        Environment.SetEnvironmentVariable("SHAREPOINT_SITES", before)
        ' The add-in's upload-failed message; the server made no library.
        Assert.Equal("MailToFile;", shown)
        ' Only "team" is found, so the failed upload created no directory under the site.
        Assert.Equal({"team"}, Directory.GetDirectories(Path.Combine(sites, "sp.example", "sites"), "*", SearchOption.AllDirectories).Select(Function(d) Path.GetFileName(d)))
    End Sub

    <Fact>
    Public Sub LegacyRenamesAndIndexesFiledMails()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026") : Eml(dir, "Order", "Wed, 4 Mar 2026")
        Dim filed As String = Path.Combine(dir, "filed")
        Directory.CreateDirectory(Path.Combine(filed, "old"))
        ' SaveXml=True is set at start; the m2fxml files asserted below are written with it on.
        Dim s As Session = NewSession(dir, "SaveXml=True")
        ' Plain-named .msg files go into the directory and into its "old" subdirectory, for Legacy
        ' with subdirectories on.
        s.SaveInbox(filed)
        s.SaveInbox(Path.Combine(filed, "old"))
        s.Legacy(filed, True)
        Dim first As String = Files(filed)
        ' A second run must leave the listing unchanged: renamed files are not renamed again and
        ' no further index files appear.
        s.Legacy(filed, True)
        s.Shutdown()
        Dim names As String = "mail1 [«anna@example.com][2026-03-04 10.20.00].msg|mail2 [«anna@example.com][2026-03-03 10.20.00].msg"
        ' Each directory gets legacy.m2fxml and Subdirs.m2fxml. Files keep their "mailN" stem with
        ' the sender and time appended.
        Assert.Equal("Subdirs.m2fxml|legacy.m2fxml|" & names & "|old/Subdirs.m2fxml|old/legacy.m2fxml|" & names.Replace("mail", "old/mail"), first)
        Assert.Equal(first, Files(filed))
        Assert.Contains("<mi_Subject>Offer</mi_Subject>", File.ReadAllText(Path.Combine(filed, "legacy.m2fxml")))
        Assert.Contains("<mi_InOut>In</mi_InOut>", File.ReadAllText(Path.Combine(filed, "old", "legacy.m2fxml")))
        Assert.Contains("<Subdir>old</Subdir>", File.ReadAllText(Path.Combine(filed, "Subdirs.m2fxml")))
    End Sub
    ''' <summary>A rule document: one table, a header row, then rows of eight cells.</summary>
    Private Shared Sub RuleDocument(ByVal FileName As String, ParamArray Rows As String()())
        ' One table and nothing else in the body. Each cell holds one paragraph with one run, and
        ' a row holds as many cells as its array.
        Using doc = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(FileName, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            Dim table As New DocumentFormat.OpenXml.Wordprocessing.Table()
            For Each cells As String() In {New String() {"Nr", "Name", "Subject", "To", "From", "Attachment", "Save in", "Keep"}}.Concat(Rows)
                Dim row As New DocumentFormat.OpenXml.Wordprocessing.TableRow()
                For Each text As String In cells
                    row.Append(New DocumentFormat.OpenXml.Wordprocessing.TableCell(New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text(text)))))
                Next
                table.Append(row)
            Next
            doc.AddMainDocumentPart().Document = New DocumentFormat.OpenXml.Wordprocessing.Document(New DocumentFormat.OpenXml.Wordprocessing.Body(table))
        End Using
    End Sub

    <Fact>
    Public Sub AutoArchiveRunsARuleOfItsDocument()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026") : Eml(dir, "Order", "Wed, 4 Mar 2026")
        Dim offers As String = Path.Combine(dir, "offers")
        Dim all As String = Path.Combine(dir, "all")
        Directory.CreateDirectory(offers) : Directory.CreateDirectory(all)
        ' Row 2 has only a number and a name. Rows 1 and 3 send Offer to offers and Order to all.
        RuleDocument(Path.Combine(dir, "rules.docx"), {"1", "Offers", "offer", "", "anna", "", offers, "no"}, {"2", "Skipped", "", "", "", "", "", ""}, {"3", "Orders", "order", "", "", "", all, "yes"})
        Dim s As Session = NewSession(dir, "AA_Executed=")
        s.MakeFolders("Clients:Offer,Order")
        ' Written after the session started, to the same settings store the add-in reads. The
        ' fields, split on "*", are folder, subfolders flag, document folder, document name, and
        ' schedule@time.
        INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", s.StoreRoot() & "\Inbox\Clients*False*" & dir & "*rules.docx*Always@00:00")
        Dim result As String = s.AutoArchive()
        s.Shutdown()
        INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules")
        ' One rule row; the first rule's flag is set and the next two are not; Clients still holds
        ' the Offer copy.
        Assert.Equal("1 100 Clients/Offer", result)
        Assert.Equal("Offer [«anna@example.com][2026-03-03 10.20.00].msg", Files(offers))
        Assert.Equal("Order [«anna@example.com][2026-03-04 10.20.00].msg", Files(all))
    End Sub
    <Fact>
    Public Sub AutoArchiveTimerRunsTheDueRules()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026") : Eml(dir, "Order", "Wed, 4 Mar 2026")
        Dim all As String = Path.Combine(dir, "all")
        Directory.CreateDirectory(all)
        RuleDocument(Path.Combine(dir, "rules.docx"), {"1", "All", "", "", "", "", all, "no"})
        ' AA_Interval=0.01 is set together with AutoArchive=True so that the timer ticks within
        ' ArchiveTimer's three-second wait.
        Dim s As Session = NewSession(dir, "AutoArchive=True", "AA_Interval=0.01", "AA_Executed=")
        s.MakeFolders("Clients:Offer,Order")
        ' Two rules joined by "|": one on Clients that runs Always, and one on the Inbox scheduled
        ' Daily at 00:00.
        INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", s.StoreRoot() & "\Inbox\Clients*False*" & dir & "*rules.docx*Always@00:00|" & s.StoreRoot() & "\Inbox*False*" & dir & "*rules.docx*Daily@00:00")
        Dim flags As String = s.ArchiveTimer()
        s.Shutdown()
        INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules")
        ' The first rule ran once (its flag stops later ticks); the second is never due (00:00).
        Assert.Equal("10", flags)
        Assert.Equal("Offer [«anna@example.com][2026-03-03 10.20.00].msg|Order [«anna@example.com][2026-03-04 10.20.00].msg", Files(all))
    End Sub

    <Fact>
    Public Sub AutoArchiveRuleMadeInTheRuleDialogRunsOnTheTimer()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026") : Eml(dir, "Order", "Wed, 4 Mar 2026")
        Dim all As String = Path.Combine(dir, "all")
        Directory.CreateDirectory(all)
        RuleDocument(Path.Combine(dir, "rules.docx"), {"1", "All", "", "", "", "", all, "no"})
        ' AA_Rules starts empty, so the rule made in the dialog is the only one.
        Dim s As Session = NewSession(dir, "AutoArchive=True", "AA_Interval=0.01", "AA_Executed=", "AA_Rules=")
        s.MakeFolders("Clients:Offer,Order")
        Dim flags As String = s.ArchiveTimer("Clients", Path.Combine(dir, "rules.docx"))
        Dim rules As String = s.Setting("AA_Rules")
        Dim root As String = s.StoreRoot()
        s.Shutdown()
        ' The saved rule uses "\" in the document folder and ends with "Always@" with no time
        ' after it.
        Assert.Equal(root & "\Inbox\Clients*False*" & dir.Replace("/", "\") & "*rules.docx*Always@", rules)
        Assert.Equal("10", flags)
        Assert.Equal("Offer [«anna@example.com][2026-03-03 10.20.00].msg|Order [«anna@example.com][2026-03-04 10.20.00].msg", Files(all))
    End Sub

    <Fact>
    Public Sub AutoArchiveRuleForAlwaysIsSavedAtMidnightTime()
        Dim dir As String = TempDir()
        RuleDocument(Path.Combine(dir, "rules.docx"), {"1", "All", "", "", "", "", dir, "no"})
        Dim s As Session = NewSession(dir, "AA_Executed=", "AA_Rules=")
        ' "Clients:" makes the folder with no mails in it; only the saved rule is checked.
        s.MakeFolders("Clients:")
        s.ArchiveTimer("Clients", Path.Combine(dir, "rules.docx"), True)
        Dim rules As String = s.Setting("AA_Rules")
        Dim root As String = s.StoreRoot()
        s.Shutdown()
        Assert.Equal(root & "\Inbox\Clients*False*" & dir.Replace("/", "\") & "*rules.docx*Always@", rules)
    End Sub

    <Fact>
    Public Sub AutoArchiveRemovesOnlyTheRemovedOneOfTwoLikeRules()
        Dim dir As String = TempDir()
        Dim s As Session = NewSession(dir, "AA_Executed=")
        ' Two identical rules, so the test shows that removal goes by row and not by matching
        ' text.
        Dim rule As String = s.StoreRoot() & "\Inbox*False*" & dir & "*rules.docx*Daily@00:00"
        INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules", rule & "|" & rule)
        ' Row 1 is the second rule; one copy of the rule must stay.
        Dim rules As String = s.RemoveRule(1)
        s.Shutdown()
        INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Rules")
        Assert.Equal(rule, rules)
    End Sub

    ''' <summary>The rows of the reference database's table, one "field=value;..." line each.</summary>
    Private Shared Function Records(ByVal DbFile As String) As String
        Dim rows As New List(Of String)
        Using c As New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & DbFile)
            c.Open()
            ' Reads seven columns of every row; each row becomes "column=value" pairs joined by
            ' ";".
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand("SELECT Volgnummer, PostInUit, Geadresseerde, emailadres, Betreft, Archief, SoortDocument FROM TblDocGeg", c)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        rows.Add(String.Join(";", Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetName(i) & "=" & r.GetValue(i).ToString())))
                    End While
                End Using
            End Using
        End Using
        ' Clears the connection pool so that no pooled connection keeps the database file open
        ' after the read.
        Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
        Return String.Join(vbLf, rows)
    End Function

    <Fact>
    Public Sub FilingWithTheDatabaseStoresTheReference()
        Dim dir As String = TempDir()
        Eml(dir, "Offer", "Tue, 3 Mar 2026")
        Dim db As String = Path.Combine(dir, "reference.db")
        Using c As New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & db)
            c.Open()
            ' Builds the schema from ReferenceDatabase.sql, which is in the test's base directory.
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReferenceDatabase.sql")), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' Releases pooled connections so the add-in can open the file in the session's domain.
        Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools()
        Dim target As String = Path.Combine(dir, "out")
        Directory.CreateDirectory(target)
        ' The database is switched on at start, pointed at this file, and TimeOut=1 is set for the
        ' run.
        Dim s As Session = NewSession(dir, "GebruikDataBase=True", "DataBaseLocatie=" & db, "TimeOut=1")
        s.MakeFolders("Clients:Offer")
        s.ManyToFile("Clients", target, False, "", "")
        s.Shutdown()
        ' The reference: the year and the record's number. The request for the outside service (.m2fdbr) stays: none answered.
        Dim name As String = "Offer Ref .26.1 [«anna@example.com][2026-03-03 10.20.00].msg"
        ' The name is escaped because it holds brackets and dots. The request file's name has a
        ' word part and 17 digits.
        Assert.Matches("^" & Text.RegularExpressions.Regex.Escape(name) & "\|m2fdb_\w+_\d{17}\.m2fdbr$", Files(target))
        ' One record: number 1, direction "i", the sender in both address fields, the subject, the
        ' full path of the filed file and the document kind.
        Assert.Equal("Volgnummer=1;PostInUit=i;Geadresseerde=anna@example.com;emailadres=anna@example.com;Betreft=Offer;Archief=" & target & "\" & name & ";SoortDocument=Email", Records(db))
    End Sub
    <Fact>
    Public Sub ArchiveRulesAreParsedAndScheduled()
        ' Three entries joined by "|": one complete rule, one with no "*" fields, and one whose
        ' schedule has no "@time" part. Only the first is parsed into a rule.
        Dim rules As List(Of AutoArchive.RuleType) = AutoArchive.ParseRules("\\store\Inbox\Clients*True*C:\Rules*archive.docx*Monday@08:30|no fields|\\store\Inbox*False*C:\Rules*a.docx*Daily")
        Assert.Equal(1, rules.Count)
        Assert.Equal("\\store\Inbox\Clients|True|C:\Rules|archive.docx|Monday|08:30", String.Join("|", rules(0).OutlookFolder, rules(0).SubFolders, rules(0).DocumentFolder, rules(0).DocumentName, rules(0).ScheduleDay, rules(0).ScheduleTime))
        ' The store name is the part between a leading "\\" and the next "\"; a path without "\\"
        ' gives "".
        Assert.Equal("store", AutoArchive.GetStoreName(rules(0).OutlookFolder))
        Assert.Equal("", AutoArchive.GetStoreName("Inbox"))

        Dim before As String = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", Nothing, Nothing)
        Try
            ' Builds a one-rule list with the given schedule and takes its rule.
            Dim rule = Function(schedule As String) AutoArchive.ParseRules("\\s\Inbox*False*d*n.docx*" & schedule)(0)
            Dim today As String = Now.DayOfWeek.ToString()
            Dim tomorrow As String = Now.AddDays(1).DayOfWeek.ToString()
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", "")
            ' With an empty record, Always and today's weekday are due, while tomorrow's weekday,
            ' Daily at 00:00 and an unknown day are not.
            Assert.Equal("True True False False False", String.Join(" ", AutoArchive.RuleIsDue(rule("Always@00:00"), 0), AutoArchive.RuleIsDue(rule(today & "@00:01"), 0),
                AutoArchive.RuleIsDue(rule(tomorrow & "@00:01"), 0), AutoArchive.RuleIsDue(rule("Daily@00:00"), 0), AutoArchive.RuleIsDue(rule("Someday@00:01"), 0)))
            ' A rule that ran today waits for tomorrow; the record starts again on another day.
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", Now.Day.ToString("00") & "01".PadRight(100, "0"c))
            ' A record "DD01000…" for today (the day digits, then 100 flag characters) marks rule
            ' 1 as run, so rule 0 is due and rule 1 is not.
            Assert.Equal("True False", AutoArchive.RuleIsDue(rule("Always@00:00"), 0) & " " & AutoArchive.RuleIsDue(rule("Always@00:00"), 1))
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", Now.AddDays(1).Day.ToString("00") & "1".PadRight(100, "1"c))
            ' A record dated tomorrow's day counts as another day, so rule 0 is due even though
            ' every flag is "1".
            Assert.True(AutoArchive.RuleIsDue(rule("Always@00:00"), 0))
            ' Checking that stale record resets it to today's day digits and 100 zeros.
            Assert.Equal(Now.Day.ToString("00") & "".PadRight(100, "0"c), INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", ""))
        Finally
            ' Puts AA_Executed back as it was, or deletes it, even when an assertion failed.
            If before Is Nothing Then INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed") Else INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AA_Executed", before)
        End Try
    End Sub

    <Fact>
    Public Sub SharePointLinksAreTakenApart()
        Dim site As String = "", list As String = "", folders As String = ""
        ' The trailing "/" is dropped from the link. The site runs up to the name after "/sites/",
        ' followed by the library and then the folders.
        Assert.Equal("https://sp.example/sites/team/Docs/Mail/2026", SharepointManager.DisassembleSPLink("https://sp.example/sites/team/Docs/Mail/2026/", site, list, folders))
        Assert.Equal("https://sp.example/sites/team|Docs|Mail|2026", String.Join("|", site, list, folders))
        ' A link without "/sites/" has the host alone as its site.
        SharepointManager.DisassembleSPLink("https://sp.example/Docs/Mail", site, list, folders)
        Assert.Equal("https://sp.example|Docs|Mail", String.Join("|", site, list, folders))
        ' A path that is not a web link gives "".
        Assert.Equal("", SharepointManager.DisassembleSPLink("C:\Mail\Docs", site, list, folders))
        Assert.Equal("https://sp.example/sites/team", SharepointManager.GetSiteURL("https://sp.example/sites/team/Docs/Mail"))
    End Sub
End Class
