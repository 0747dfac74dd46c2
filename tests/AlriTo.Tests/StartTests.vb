Imports System.IO
Imports System.Xml.Linq
Imports AlriTo
Imports Xunit
Imports OL = Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in's start through the example host's own path (examples/OutlookHost). Each test runs
''' Outlook and the add-in in an application domain of its own, since the add-in object and its
''' factory can be set only once per domain.
''' </summary>
<Collection("Registry")>
Public Class StartTests

    ''' <summary>The ids that RibbonM2F.R_Action handles.</summary>
    Private Shared ReadOnly s_ActionIds As String() = {"M2F_M2F_Exp", "M2F_Context", "M2F_ContextMult", "M2F_M2F_Insp", "M2F_Open", "M2F_Open2",
        "M2F_More", "M2F_Many", "M2F_Leg", "M2F_Sep1", "M2F_Info", "M2F_Register", "M2F_Sep2", "M2F_VCs", "M2F_RemoveEx", "M2F_Sep3",
        "M2F_Options", "M2F_Sep4", "M2F_Maint", "M2F_BckRst", "M2F_Drop", "M2F_AutoArchive"}

    ''' <summary>Runs in the test's own domain: Outlook with an Inbox from .eml files, the add-in loaded by the host.</summary>
    Public Class HostSession
        Inherits MarshalByRefObject

        Public LogFile As String

        Public Sub Start()
            Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-host-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(dir)
            File.WriteAllText(Path.Combine(dir, "offer.eml"), "From: Anna <anna@example.com>" & vbCrLf & "To: you@example.com" & vbCrLf &
                "Subject: Offer" & vbCrLf & "Date: Tue, 3 Mar 2026 10:20:00 +0100" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Prices" & vbCrLf)
            ' The log is named by the second it starts in: wait for a second that no other test's log has.
            Do While File.Exists(MailToFilePad.GetLogDir() & "MailToFile_" & Now.ToString("yyyyMMdd_HHmmss") & ".log")
                Threading.Thread.Sleep(100)
            Loop
            OutlookHost.Program.Start(dir)
            LogFile = PublicValues.Logger.FileName
            Directory.Delete(dir, True)
        End Sub

        ''' <summary>What startup and the ribbon's load left: the explorer wrappers, the active one, whether
        ''' pRibbon is the host's ribbon, and the ids named in both ribbon XMLs.</summary>
        Public Function StartupState() As String()
            Dim app As OL.Application = OutlookHost.Program.App
            Dim wrappers As List(Of ExplorerWrapper) = PublicValues.AddIn.GetOLActiveIExplorers(False)
            Dim state As New List(Of String) From {
                "wrappers=" & wrappers.Count & "/" & (wrappers.Count > 0 AndAlso wrappers(0).ThisExplorer Is app.ActiveExplorer()),
                "active=" & PublicValues.AddIn.GetActiveExplorer(),
                "ribbon=" & (PublicValues.pRibbon Is OutlookHost.Program.RibbonUI)}
            ' The main window's activation has the loaded ribbon refresh the controls that depend on settings.
            CType(app.ActiveExplorer(), OL.ExplorerWindow).RaiseActivate()
            state.Add("invalidated=" & String.Join(",", OutlookHost.Program.RibbonUI.Invalidated))
            For Each xml As XDocument In {OutlookHost.Program.ExplorerXml, OutlookHost.Program.InspectorXml}
                state.AddRange(xml.Descendants().Select(Function(e) CStr(e.Attribute("id"))).Where(Function(id) id IsNot Nothing))
            Next
            Return state.ToArray()
        End Function

        ''' <summary>Every button and menu of the explorer's ribbon asks the callbacks for its visibility and enabling.</summary>
        Public Function ExplorerButtonStates() As String()
            Dim context As Object = OutlookHost.Program.App.ActiveExplorer()
            Return OutlookHost.Program.RibbonControls(OutlookHost.Program.ExplorerXml).Select(
                Function(c) CStr(c.Attribute("id")) & "=" & CStr(OutlookHost.Program.Callback(c, "getVisible", context)) & "/" &
                            CStr(OutlookHost.Program.Callback(c, "getEnabled", context))).ToArray()
        End Function

        ''' <summary>Opens a new mail (NewInspector) and sends it (ItemSend): what the inspector wrapper
        ''' holds, and the folder that the mail landed in.</summary>
        Public Function OpenAndSend() As String()
            Dim app As OL.Application = OutlookHost.Program.App
            Dim mail As OL.MailItem = CType(app.CreateItem(OL.OlItemType.olMailItem), OL.MailItem)
            mail.Subject = "Question"
            mail.To = "anna@example.com"
            mail.Display()
            Dim wrappers As List(Of InspectorWrapper) = PublicValues.AddIn.GetOLActiveIInspectors(False)
            Dim state As String = "wrappers=" & wrappers.Count & "/" & (wrappers.Count > 0 AndAlso wrappers(0).InspectorObject Is app.ActiveInspector() AndAlso wrappers(0).CV_Item.OLMail Is mail)
            mail.Send()
            Return {state, CType(mail.Parent, OL.MAPIFolder).Name}
        End Function

        ''' <summary>OpenAndSend while auto-archive runs on its own; the box that asks to switch it off is closed.</summary>
        Public Function SendWhileAutoArchiveRuns() As String()
            PublicValues.AATimerOn = True
            Dim boxes As New Windows.Forms.Timer() With {.Interval = 200}
            AddHandler boxes.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form)().Where(Function(o) o.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(o) o.Close())
            boxes.Start()
            Dim result As String() = OpenAndSend()
            boxes.Stop()
            Return result
        End Function

        Public Function Shutdown() As Boolean
            OutlookHost.Program.Shutdown()
            Return PublicValues.Logger Is Nothing
        End Function
    End Class

    Private Shared Function NewSession() As HostSession
        Dim info As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory}
        Dim domain As AppDomain = AppDomain.CreateDomain("host-" & Guid.NewGuid().ToString("N"), Nothing, info)
        Dim session As HostSession = CType(domain.CreateInstanceAndUnwrap(GetType(HostSession).Assembly.FullName, GetType(HostSession).FullName), HostSession)
        session.Start()
        Return session
    End Function

    <Fact>
    Public Sub StartupRunsTheRibbonNamesItsControlsAndShutdownEndsTheLog()
        Dim session As HostSession = NewSession()
        Dim ids As String() = session.StartupState()
        Assert.Equal({"wrappers=1/True", "active=0", "ribbon=True", "invalidated=M2F_More,M2F_Open,M2F_Drop"}, ids.Take(4))
        For Each id As String In s_ActionIds
            Assert.Contains(id, ids)
        Next
        Dim states As String() = session.ExplorerButtonStates()
        Assert.Contains("M2F_M2F_Exp=True/True", states)
        ' Hidden by R_Visible: the not-archived mark is off, and auto-archive needs a licence.
        Assert.Contains("M2F_RemoveEx=False/True", states)
        Assert.Contains("M2F_AutoArchive=False/True", states)
        Assert.True(session.Shutdown())

        Dim log As String = File.ReadAllText(session.LogFile)
        Assert.Contains("MailToFile is geladen", log)
        Assert.Contains("Adding explorer no. 1", log)
        Assert.Contains("ThisExplorer.Close event triggered", log)
        Assert.Contains("START CloseOutlook", log)
        Assert.Contains("Closing logfile, this time inside ThisExplorer_Close", log)
        File.Delete(session.LogFile)
    End Sub

    <Fact>
    Public Sub NewInspectorAndItemSendReachTheirHandlersAndTheMailIsSent()
        Dim session As HostSession = NewSession()
        Assert.Equal({"wrappers=1/True", "Sent Items"}, session.OpenAndSend())
        Assert.True(session.Shutdown())

        Dim log As String = File.ReadAllText(session.LogFile)
        Assert.Contains("VALUE x0464 = '43'", log)
        Assert.Contains("START ExtraActiesInsp_Add", log)
        Assert.Matches("END\s+OnItemSend \(\w+\)", log)
        Assert.Contains("VALUE   Cancel = 'False'", log)
        File.Delete(session.LogFile)
    End Sub

    <Fact>
    Public Sub AMailSentWhileAutoArchiveRunsIsSentUnfiled()
        Dim session As HostSession = NewSession()
        Assert.Equal({"wrappers=1/True", "Sent Items"}, session.SendWhileAutoArchiveRuns())
        Assert.True(session.Shutdown())
        File.Delete(session.LogFile)
    End Sub
End Class
