Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports FileOpenXL
Imports FileOpenXL.Tests.TestMails
Imports Microsoft.Win32
Imports Xunit

''' <summary>The main window starts, browses folders, lists and reads mails.</summary>
<Collection("MainScreen")>
Public Class BrowseTests
    Implements IDisposable

    ''' <summary>The window the program starts with (its default instance, which the modules reach).</summary>
    Private ReadOnly Screen As MainScreen = FileOpenXL.My.MyProject.Forms.MainScreen

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets the window shown afresh. The
    ''' command line is emptied before Show so that the runner's arguments are not read as a left
    ''' position. DoEvents then lets the window handle its pending messages before the test touches
    ''' its controls.
    ''' </summary>
    Public Sub New()
        NoCommandLine()
        Screen.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disposing the default instance ends this test's window, so the next test gets a fresh
    ''' MainScreen from the default-instance property instead of one left in the state this test
    ''' created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Screen.Dispose()
    End Sub

    ''' <summary>
    ''' The window takes a first program argument as its left position; the test runner's own
    ''' arguments are not meant for it, so the program starts as without arguments.
    ''' </summary>
    Friend Shared Sub NoCommandLine()
        ' Sets the non-public InternalCommandLine property of the application object to an empty
        ' read-only collection, so the program then sees no command-line arguments. It is Friend
        ' Shared so that other test classes can call it before they show the window.
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(FileOpenXL.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(New List(Of String)))
    End Sub

    ''' <summary>Calls a member of the main window that the program reaches through its events.</summary>
    Friend Shared Function Run(ByVal Target As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        ' The NonPublic flag lets tests call private event handlers and protected On… methods
        ' directly. Args must match the member's parameters in count and type, or InvokeMember
        ' throws instead of calling it.
        Return Target.GetType().InvokeMember(Name, BindingFlags.InvokeMethod Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance, Nothing, Target, Args)
    End Function

    ''' <summary>
    ''' Returns the cells of Column for every row, in the grid's current display order, so callers
    ''' can assert on sorting as well as on content.
    ''' </summary>
    Private Function GridColumn(ByVal Column As String) As List(Of String)
        Return Screen.dgvMsgData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(Column).Value)).ToList()
    End Function

    ''' <summary>
    ''' Writes three mails, where report 2 is marked "Out" and the others "In". With i = 1, for
    ''' example, MailID becomes "2024-03-01 10.00.00 R1". The index is written once, after all
    ''' mails, from the file names paired with their mails.
    ''' </summary>
    Private Shared Function IndexedFolder() As String
        Dim Folder As String = NewFolder("Indexed")
        Dim Mails As New List(Of KeyValuePair(Of String, Mail))
        For i As Integer = 1 To 3
            Dim M As New Mail With {.Subject = "Report " & i, .From = "anna@example.org", .To = "bob@example.org", .Body = "Body of report " & i,
                                    .MailID = "2024-03-0" & i & " 10.00.00 R" & i, .InOut = If(i = 2, "Out", "In")}
            WriteMsg(Folder, "Report " & i & ".msg", M)
            Mails.Add(New KeyValuePair(Of String, Mail)("Report " & i & ".msg", M))
        Next
        WriteIndex(Folder, Mails)
        Return Folder
    End Function

    <Fact>
    Public Sub StartShowsTheComputerWithItsDrives()
        Assert.True(Screen.Visible)
        Assert.Equal("Computer", Screen.tv.Nodes(0).Text)
        ' The root directory "/" is expected among the drive nodes, as on a Unix file system.
        Assert.Contains("/", Screen.tv.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub TypedPathAndEnterListsTheFolderFromItsIndex()
        Dim Folder As String = IndexedFolder()
        ' The path is typed with forward slashes, and only the Return key's KeyUp makes the box
        ' navigate. The titles are sorted before comparing because this test does not fix the
        ' grid's order.
        Screen.tscbDirectories.Text = Folder.Replace("\", "/")
        Run(Screen, "tscbDirectories_KeyUp", Nothing, New KeyEventArgs(Keys.Return))
        Assert.Equal("Indexed", Screen.tv.SelectedNode.Text)
        Assert.Equal({"Report 1", "Report 2", "Report 3"}, GridColumn("mi_Title").OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub FolderWithoutIndexIsReadFromTheMailProperties()
        Dim Folder As String = NewFolder("Plain")
        WriteMsg(Folder, "Invoice.msg", New Mail With {.Subject = "Invoice 17", .From = "shop@example.com", .To = "anna@example.org", .Body = "Your invoice", .Attachments = "invoice.pdf"})
        ' With no index in the folder, the rows must come from the properties of the .msg file
        ' itself. The text is set first and SelectPath then lists it.
        Run(Screen, "SetDirectoriesText", Folder)
        Run(Screen, "SelectPath")
        Assert.Equal({"Invoice 17"}, GridColumn("mi_Title"))
        Assert.Equal({"invoice.pdf"}, GridColumn("mi_Attachments"))
        Assert.Equal({Folder & "\Invoice.msg"}, GridColumn("mi_MsgFile"))
    End Sub

    <Fact>
    Public Sub TreeListsTheSubfoldersOfAFolder()
        Dim Folder As String = NewFolder("Parent")
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/Child A")
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/Child B")
        Run(Screen, "SetDirectoriesText", Folder)
        Dim Node As TreeNode = Screen.tv.SelectedNode
        ' Expanding the node fills in its children. Their order is not checked, so the names are
        ' sorted before comparing.
        Node.Expand()
        Assert.Equal({"Child A", "Child B"}, Node.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub SelectingARowShowsItsBodyAndHeaderClickSorts()
        Run(Screen, "SetDirectoriesText", IndexedFolder())
        Run(Screen, "SelectPath")
        Dim Row As DataGridViewRow = Screen.dgvMsgData.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("mi_Title").Value) = "Report 2")
        ' DisplaySingleRow takes the row's index and fills the body box from that row.
        Run(Screen, "DisplaySingleRow", Row.Index)
        Assert.Equal("Body of report 2", Screen.rtbBody.Text)
        Dim Title As DataGridViewColumn = Screen.dgvMsgData.Columns("mi_Title")
        Dim Click As New DataGridViewCellMouseEventArgs(Title.Index, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        ' The grid is clicked as the user clicks it, so what it does by itself takes part.
        Dim Selected As String = CStr(Screen.dgvMsgData.Rows(0).Cells("mi_Title").Value)
        ' A row is selected before sorting so the test can check that the same mail stays selected
        ' after the rows move.
        Screen.dgvMsgData.Rows(0).Selected = True
        Run(Screen.dgvMsgData, "OnColumnHeaderMouseClick", Click)
        Assert.Equal({"Report 1", "Report 2", "Report 3"}, GridColumn("mi_Title"))
        Assert.Equal({Selected}, Screen.dgvMsgData.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("mi_Title").Value)))
        Assert.Equal({Title}, Screen.dgvMsgData.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.HeaderCell.SortGlyphDirection <> SortOrder.None))
        ' A second click on the same header reverses the order, so ascending becomes descending.
        ' The first click also left the sort glyph on the title column only.
        Run(Screen.dgvMsgData, "OnColumnHeaderMouseClick", Click)
        Assert.Equal({"Report 3", "Report 2", "Report 1"}, GridColumn("mi_Title"))
    End Sub

    <Fact>
    Public Sub KeysWithShiftOrCtrlInTheTreeLeaveTheProgramRunning()
        Screen.tv.Focus()
        ' Each combination is sent as a down/up pair. The window still being visible shows that
        ' neither key closed the program.
        For Each Key As Keys In {Keys.Shift Or Keys.F5, Keys.Control Or Keys.T}
            Run(Screen.tv, "OnKeyDown", New KeyEventArgs(Key))
            Run(Screen.tv, "OnKeyUp", New KeyEventArgs(Key))
        Next
        Assert.True(Screen.Visible)
    End Sub

    <Fact>
    Public Sub RecentFoldersFillTheFolderBox()
        Dim Folder As String = NewFolder("Recent")
        ' The key is written under the same name the program gives it (Mono keeps each spelling apart).
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\MailToFile\\USER_SETTINGS")
            ' The list is separated by "|" and holds a local folder, a network share, a URL and a
            ' blank entry. Only the local folder is expected to reach the box.
            Key.SetValue("MRUFolderList", Folder & "|\\server\share|https://example.org/x| ")
        End Using
        Try
            Dim Box As New ToolStripComboBox
            INIRegistryLib.LoadMRU(Box)
            Assert.Equal({Folder}, Box.Items.Cast(Of String))
        Finally
            ' This runs in Finally so the value is removed even when the assert fails. With False,
            ' DeleteValue does not throw if the value is already gone.
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\MailToFile\\USER_SETTINGS")
                Key.DeleteValue("MRUFolderList", False)
            End Using
        End Try
    End Sub
End Class
