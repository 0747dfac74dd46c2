Imports System.IO
Imports System.Windows.Forms
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' Options, shortcuts, info, registration, backup, maintenance, view column, marks, viewer start and
''' update check: each job from the example host's ribbon through the add-in's own path, then the
''' rules they rest on. The licence stays refused; the maintenance password accepts no entry.
''' </summary>
<Collection("Registry")>
Public Class OptionsAndToolsTests

    Private Const ProxyPort As Integer = 18714

    ''' <summary>Runs in a domain of its own (the add-in object is set once a domain): the host's Outlook and the add-in.</summary>
    Public Class Session
        Inherits MarshalByRefObject

        Private ReadOnly m_Before As New List(Of Tuple(Of INIRegistryLib.M2FRegType, String, String))
        Private ReadOnly m_Answers As New Queue(Of String)
        Public Answered As New List(Of String)

        Public Sub Start(ByVal Dir As String, ByVal Settings As String())
            ' The update check at start-up goes through the run's proxy setting: this machine only.
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & ProxyPort & "/")
            For Each setting As String In Settings
                Dim pair As String() = setting.Split({"="c}, 2)
                Dim kind As INIRegistryLib.M2FRegType = INIRegistryLib.M2FRegType.MailToFile_SETTINGS
                If pair(0).StartsWith("U:") Then kind = INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS : pair(0) = pair(0).Substring(2)
                m_Before.Add(Tuple.Create(kind, pair(0), INIRegistryLib.GetM2FRegValue(kind, pair(0), Nothing, Nothing)))
                INIRegistryLib.SetM2FRegValue(kind, pair(0), pair(1))
            Next
            OutlookHost.Program.Start(Dir)
            Dim timer As New Timer() With {.Interval = 100}
            AddHandler timer.Tick, AddressOf AnswerNext
            timer.Start()
        End Sub

        ''' <summary>
        ''' Answers the open dialog with the next script "Type:step;step": Type is part of the form's class
        ''' name (* any); a step "name=text" sets a control's text, "name#n" picks a list's entry n, "name" clicks
        ''' the control or the button so labelled, "=text" sets the first text box, "close" closes it. The form's
        ''' type and labels go to Answered.
        ''' </summary>
        Private Sub AnswerNext(ByVal sender As Object, ByVal e As EventArgs)
            If m_Answers.Count = 0 Then Exit Sub
            Dim script As String() = m_Answers.Peek().Split({":"c}, 2)
            Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Visible AndAlso TypeOf o IsNot OutlookHost.HostWindow AndAlso (script(0) = "*" OrElse o.GetType().Name.Contains(script(0))))
            If f Is Nothing Then Exit Sub
            m_Answers.Dequeue()
            Answered.Add(f.GetType().Name & "[" & String.Join("|", All(f).OfType(Of Label)().Select(Function(l) l.Text).Where(Function(t) t <> "")) & "]")
            For Each [step] As String In script(1).Split(";"c)
                Dim pair As String() = [step].Split({"="c, "#"c}, 2)
                If [step] = "close" Then f.Close() : Continue For
                Dim c As Control = If(pair(0) = "", All(f).OfType(Of TextBox)().First(),
                    All(f).FirstOrDefault(Function(o) o.Name = pair(0) OrElse (TypeOf o Is Button AndAlso o.Text.Replace("&", "") = pair(0))))
                ' A click opens the next dialog: it runs after this tick, so the timer goes on answering.
                If pair.Length = 1 Then
                    f.BeginInvoke(New MethodInvoker(Sub() CType(c, Object).PerformClick()))
                ElseIf [step](pair(0).Length) = "#"c Then
                    CType(c, ComboBox).SelectedIndex = CInt(pair(1))
                Else
                    c.Text = pair(1)
                End If
            Next
        End Sub

        Private Shared Function All(ByVal Parent As Control) As IEnumerable(Of Control)
            Return Parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(All(c)))
        End Function

        ''' <summary>Clicks a control of the explorer's ribbon; the dialogs that show are answered by the scripts.</summary>
        Public Sub Click(ByVal Id As String, ParamArray Answers As String())
            For Each a As String In Answers
                m_Answers.Enqueue(a)
            Next
            Dim control = OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).First(Function(c) c.Attribute("id").Value = Id)
            ' A hidden button can't be clicked.
            If Not CBool(If(OutlookHost.Program.Callback(control, "getVisible", OutlookHost.Program.App.ActiveExplorer()), True)) Then Throw New InvalidOperationException(Id & " is hidden")
            OutlookHost.Program.Callback(control, "onAction", OutlookHost.Program.App.ActiveExplorer())
            m_Answers.Clear()
        End Sub

        Public Function Setting(ByVal Name As String, Optional ByVal User As Boolean = False) As String
            Return INIRegistryLib.GetM2FRegINIValue(If(User, INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, INIRegistryLib.M2FRegType.MailToFile_SETTINGS), Name, "")
        End Function

        ''' <summary>Selects the Inbox's mails, as for a ribbon button; gives how many it holds.</summary>
        Public Function SelectInbox() As Integer
            Dim explorer As OL.Explorer = OutlookHost.Program.App.ActiveExplorer()
            For Each item As Object In explorer.CurrentFolder.Items
                CType(explorer, Object).AddToSelection(item)
            Next
            Return explorer.CurrentFolder.Items.Count
        End Function

        Public Function RootKlPr() As String
            Return LanReg.REG().RootKlPr
        End Function

        Public Function PasswordState() As String
            Return PublicValues.x0795 & "/" & LanReg.REG().DebugMode
        End Function

        Public Function ColumnShown() As Boolean
            Return ViewColumns.ColumnVisible(OutlookHost.Program.App.ActiveExplorer())
        End Function

        ''' <summary>Gives each Inbox mail the "Arch. OK" mark of the list, selects them all, and returns the marks after Remove-mark.</summary>
        Public Function RemoveMarks(ByVal ParamArray Marks As String()) As String
            Dim explorer As OL.Explorer = OutlookHost.Program.App.ActiveExplorer()
            Dim items As List(Of Object) = explorer.CurrentFolder.Items.Cast(Of Object)().ToList()
            For i As Integer = 0 To Marks.Length - 1
                items(i).UserProperties.Add(UserPropsModule.UserProp_ArchOK(), OL.OlUserPropertyType.olText).Value = Marks(i)
                CType(explorer, Object).AddToSelection(items(i))
            Next
            Click("M2F_RemoveEx", "*:OK", "*:OK")
            Return String.Join(",", items.Take(Marks.Length).Select(Function(m) CStr(m.UserProperties.Item(UserPropsModule.UserProp_ArchOK()).Value)))
        End Function

        ''' <summary>The update check as the maintenance entry runs it, and whether start-up's is off; the log's text.</summary>
        Public Function UpdateCheck() As String
            Update.GetUpdateInfo(PublicValues.CurrentAppVersion(), "")
            Return Update.UpdateChecked().ToString() & " " & Logged()
        End Function

        Public Function Logged() As String
            Dim name As String = PublicValues.Logger.FileName
            Using reader As New StreamReader(New FileStream(name, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                Return reader.ReadToEnd()
            End Using
        End Function

        Public Sub Shutdown()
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
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "Offer.eml"), "From: Anna <anna@example.com>" & vbCrLf & "To: you@example.com" & vbCrLf &
            "Subject: Offer" & vbCrLf & "Date: Tue, 3 Mar 2026 10:20:00 +0000" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Prices" & vbCrLf)
        File.WriteAllText(Path.Combine(dir, "Order.eml"), File.ReadAllText(Path.Combine(dir, "Offer.eml")).Replace("Offer", "Order"))
        Return dir
    End Function

    Private Shared Function NewSession(ByVal Dir As String, ParamArray Settings As String()) As Session
        Dim domain As AppDomain = AppDomain.CreateDomain("j14-" & Guid.NewGuid().ToString("N"), Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory})
        Dim s As Session = CType(domain.CreateInstanceAndUnwrap(GetType(Session).Assembly.FullName, GetType(Session).FullName), Session)
        s.Start(Dir, Settings)
        Return s
    End Function

    ''' <summary>The repository's folder (the test runs from tests/AlriTo.Tests/bin*/Debug).</summary>
    Private Shared Function RepoPath(ByVal Part As String) As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", Part))
    End Function

    <Fact>
    Public Sub OptionsOkSavesTheSettingsThatAreReadBack()
        Dim dir As String = TempDir()
        Dim s As Session = NewSession(dir, "DefaultDirectory1=")
        s.Click("M2F_Options", "clsOptions:txtSavePath1=" & dir & ";btnOK")
        Dim saved As String = s.Setting("DefaultDirectory1")
        Dim read As String = s.RootKlPr()
        s.Shutdown()
        Assert.Equal(dir, saved)
        Assert.Equal(dir, read)
    End Sub

    ''' <summary>Options saved, Outlook started again on them, Options cancelled, then OK after a change undone: all stays saved.</summary>
    <Fact>
    Public Sub OptionsSavedStayThroughARestartACancelAndAnOkWithTheChangeUndone()
        Dim dir As String = TempDir()
        Dim keys As String() = {"DefaultDirectory1", "DefaultDirectory2", "InitialSelection", "UsePrefix", "PrefixDate", "HernoemAttachments"}
        Dim s As Session = NewSession(dir, keys.Select(Function(k) k & "=").ToArray())
        s.Click("M2F_Options", "clsOptions:txtSavePath1=" & dir & ";txtSavePath2=" & dir & ";cboInitialSelection#3;cboDateFirst#2;txtDatePrefix=yyyy;cboRenameAttachments#1;btnOK")
        Dim saved As String() = keys.Select(Function(k) k & "=" & s.Setting(k)).ToArray()
        s.Shutdown()
        s = NewSession(dir, saved)
        s.Click("M2F_Options", "clsOptions:btnCancel")
        s.Click("M2F_Options", "clsOptions:txtDatePrefix=yyyyMM;txtDatePrefix=yyyy;btnOK")
        Dim kept As String() = keys.Select(Function(k) k & "=" & s.Setting(k)).ToArray()
        s.Shutdown()
        Assert.DoesNotContain(saved, Function(v) v.EndsWith("="))
        Assert.Equal(saved, kept)
    End Sub

    ''' <summary>The second "keep in Outlook" entry saves its own Emailbehoud (2, keep), and the next filing keeps the mails.</summary>
    <Fact>
    Public Sub EachKeepInOutlookEntrySavesItsOwnValueWhichFilingFollows()
        Dim dir As String = TempDir()
        Dim s As Session = NewSession(dir, "Emailbehoud=4")
        Try
            s.Click("M2F_Options", "clsOptions:cboSaveInOL#1;btnOK")
            Assert.Equal("2", s.Setting("Emailbehoud"))
            s.SelectInbox()
            s.Click("M2F_M2F_Exp", "clsInteractor:cboSaveIn=" & dir & ";btnSave")
            Assert.Equal(2, s.SelectInbox())
        Finally
            s.Shutdown()
        End Try
        Assert.Equal(2, Directory.GetFiles(dir, "*.msg").Length)
    End Sub

    <Fact>
    Public Sub InfoScreenShowsTheLicenseeLines()
        Dim s As Session = NewSession(TempDir())
        s.Click("M2F_Info", "clsInfoScreen:close")
        Dim shown As String = s.Answered.Single()
        s.Shutdown()
        ' The texts were left out: the licensee lines are what the code adds to them, no licence read.
        Assert.StartsWith("clsInfoScreen[", shown)
        Assert.Contains(" >> ", shown)
    End Sub

    <Fact>
    Public Sub RegistrationStopsAtTheVersionGateAndTheLicenceRefusesBehindIt()
        Dim s As Session = NewSession(TempDir(), "RegINaamW=")
        s.Click("M2F_Register", "*:OK")
        Dim gate As String = String.Join(",", s.Answered)
        s.Answered.Clear()
        Dim name As String = s.Setting("RegINaamW")
        s.Shutdown()
        ' Version 1 on Outlook 16 gets the message only; nothing was entered or unlocked.
        Assert.StartsWith("MessageBoxForm", gate)
        Assert.Equal("", name)
    End Sub

    <Fact>
    Public Sub BackupExportsTheSettingsAndRestoreImportsThem()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim backup As String = Path.Combine(home, "m2fbackup.reg")
        Dim kept As Byte() = If(File.Exists(backup), File.ReadAllBytes(backup), Nothing)
        Dim path0 As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", RepoPath("stubs/RegTool") & ":" & path0)
        Try
            If File.Exists(backup) Then File.Delete(backup)
            Dim s As Session = NewSession(TempDir(), "BackupProbe=before")
            ' Mono writes a changed key to its file about 3 s later; reg.exe reads the file.
            Threading.Thread.Sleep(3500)
            s.Click("M2F_BckRst", "clsBackup:btnMakeBackup", "*:Yes", "*:OK", "clsBackup:btnExit")
            Dim made As String = If(File.Exists(backup), File.ReadAllText(backup, Text.Encoding.Unicode), "")
            File.WriteAllText(backup, made.Replace("""BackupProbe""=""before""", """BackupProbe""=""restored"""), Text.Encoding.Unicode)
            s.Click("M2F_BckRst", "clsBackup:btnRestoreBackup", "*:Yes", "*:OK", "clsBackup:btnExit")
            ' The import wrote the registry's files; the reg stand-in reads them back in a process of its own.
            Dim check As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".reg")
            Process.Start(New ProcessStartInfo(RepoPath("stubs/RegTool/reg"), "export HKCU\\Software\\MailToFile " & check) With {.UseShellExecute = False}).WaitForExit()
            Dim restored As String = File.ReadAllText(check, Text.Encoding.Unicode)
            File.Delete(check)
            s.Shutdown()
            Assert.Contains("[HKEY_CURRENT_USER\Software\MailToFile\", made)
            Assert.Contains("""BackupProbe""=""before""", made)
            Assert.Contains("""BackupProbe""=""restored""", restored)
        Finally
            Environment.SetEnvironmentVariable("PATH", path0)
            If kept IsNot Nothing Then File.WriteAllBytes(backup, kept) Else File.Delete(backup)
        End Try
    End Sub

    <Fact>
    Public Sub MaintenancePasswordRefusesEveryEntryAndLeavesDebugModeAlone()
        Dim s As Session = NewSession(TempDir())
        ' A wrong entry is refused and asked again; an empty one leaves.
        s.Click("M2F_Maint", "*:=guess;OK", "*:OK", "*:=;OK")
        Dim state As String = s.PasswordState()
        Dim log As String = s.Logged()
        s.Shutdown()
        Assert.Equal("FalsePw: guess/False", state)
        Assert.Contains("START GetUpdateInfo", log)
    End Sub

    <Fact>
    Public Sub ViewColumnIsAddedThenRemovedFromTheFolderView()
        Dim s As Session = NewSession(TempDir())
        s.Click("M2F_VCs", "*:Yes")
        Dim shown As String = s.ColumnShown().ToString()
        s.Click("M2F_VCs", "*:Yes")
        shown &= "/" & s.ColumnShown()
        s.Click("M2F_VCs", "*:No")
        shown &= "/" & s.ColumnShown()
        s.Shutdown()
        ' Added, removed, and not added again when the question is answered No.
        Assert.Equal("True/False/False", shown)
    End Sub

    <Fact>
    Public Sub RemoveMarkClearsOnlyTheNotArchivedMark()
        Dim s As Session = NewSession(TempDir(), "MarkNotArchivedEmail=true")
        ' "!" is the not-archived mark (No at the save-on-read prompt); other values stay.
        Dim marks As String = s.RemoveMarks("!", "x")
        s.Shutdown()
        Assert.Equal(",x", marks)
    End Sub

    <Fact>
    Public Sub ViewerStartsAsTheUserSettingNamesIt()
        Dim dir As String = TempDir()
        Dim viewer As String = Path.Combine(dir, "viewer.sh")
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & dir & "/started""" & vbLf)
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        Dim s As Session = NewSession(dir, "U:FileOpenXL=" & viewer)
        s.Click("M2F_Open")
        s.Shutdown()
        Dim started As String = Path.Combine(dir, "started")
        For i As Integer = 1 To 50
            If File.Exists(started) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("0", File.ReadAllText(started).Trim())
    End Sub

    <Fact>
    Public Sub UpdateCheckReadsTheVersionFromTheServerAndNoUpdatesStopsIt()
        ' The certificate for the update hosts: made and trusted in the run's HOME by .ci/run.
        Dim pfx As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "update.pfx")
        Dim server As Process = Process.Start(New ProcessStartInfo("mono", """" & RepoPath("stubs/UpdateServer/bin/Debug/UpdateServer.exe") & """ " & ProxyPort & " """ & RepoPath("stubs/UpdateServer/www") & """ """ & pfx & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            Threading.Thread.Sleep(1500)
            Dim s As Session = NewSession(TempDir(), "U:NoUpdates=true")
            Dim checked As String = s.UpdateCheck()
            s.Shutdown()
            ' NoUpdates stops the check at start-up; the maintenance entry's check reads https and the http mirror.
            Assert.StartsWith("True ", checked)
            Assert.Contains("RetInfo from http://www.mirror.example/ = '1.0.0", checked)
            Assert.Contains("RetInfo from https://www.updates.example/ = '1.0.0", checked)
            Assert.Contains("Version = '1.0.0'", checked)
        Finally
            server.Kill()
        End Try
        ' Four reads, all the maintenance entry's: none at start-up.
        Assert.Equal(4, Split(server.StandardOutput.ReadToEnd(), " GET ").Length - 1)
    End Sub
End Class
