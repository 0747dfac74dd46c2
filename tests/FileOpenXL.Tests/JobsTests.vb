Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports FileOpenXL
Imports FileOpenXL.Tests.TestMails
Imports Microsoft.Win32
Imports Xunit

''' <summary>The jobs of the main window, each through its menu or event handler.</summary>
<Collection("MainScreen")>
Public Class JobsTests
    Implements IDisposable

    ''' <summary>The window the program starts with (its default instance, which the modules reach).</summary>
    Private ReadOnly Screen As MainScreen = FileOpenXL.My.MyProject.Forms.MainScreen
    ''' <summary>
    ''' Each test instance gets a fresh folder under its own random parent in the temp folder, so
    ''' tests never see each other's mails; Plain, Target and Links below are siblings of it under
    ''' that same parent.
    ''' </summary>
    Private ReadOnly Folder As String = NewFolder("Mails")
    ' The other folders of a test are made before the tree is read, since it keeps what it read.
    Private ReadOnly Plain As String = Folder & "\..\Plain", Target As String = Folder & "\..\Target", Links As String = Folder & "\..\Links"

    ''' <summary>
    ''' Builds the starting state that every test in this class relies on: sibling folders, a shown
    ''' window, three stamped mails with their index, and the mail folder opened in the window.
    ''' Opening comes last, so the grid and tree already see the mails, the index and the sibling
    ''' folders.
    ''' </summary>
    Public Sub New()
        For Each Other As String In {Plain, Target, Links}
            Directory.CreateDirectory(Other.Replace("\", "/"))
        Next
        ' GetFullPath resolves the "\..\" part, and GetDir turns the result into the same form
        ' that NewFolder returns. Only then do comparisons such as Plain & "\Memo[N1].msg" against
        ' grid values match.
        Plain = Library.GetDir(Path.GetFullPath(Plain.Replace("\", "/")), False)
        Target = Library.GetDir(Path.GetFullPath(Target.Replace("\", "/")), False)
        Links = Library.GetDir(Path.GetFullPath(Links.Replace("\", "/")), False)
        BrowseTests.NoCommandLine()
        Screen.Show()
        ' Lets the window handle its pending messages from Show before the tests start driving it.
        Application.DoEvents()
        ' The tests depend on these three mails. Report 1 is incoming, has no attachments, and its
        ' body holds "Budget" and "March". Report 2 is outgoing, has one attachment and a database
        ' reference, and its body holds "budget" and "Holiday". Report 3 is incoming, has two
        ' attachments and a CC address, and its body holds neither word. The MailIDs fall on 1
        ' March, 10 April and 20 May 2024.
        Dim Mails As New List(Of KeyValuePair(Of String, Mail)) From {
            Pair("Report 1 [R1].msg", New Mail With {.Subject = "Report 1", .From = "anna@example.org", .To = "bob@example.org", .Body = "Budget figures for March", .MailID = "2024-03-01 10.00.00 R1"}),
            Pair("Report 2 [R2].msg", New Mail With {.Subject = "Report 2", .From = "bob@example.org", .To = "anna@example.org", .Body = "Holiday plans and budget", .MailID = "2024-04-10 10.00.00 R2", .InOut = "Out", .Attachments = "plan.pdf", .Ref = "D2"}),
            Pair("Report 3 [R3].msg", New Mail With {.Subject = "Report 3", .From = "carl@example.net", .To = "anna@example.org", .CC = "dora@example.org", .Body = "Meeting notes", .MailID = "2024-05-20 10.00.00 R3", .Attachments = "notes.docx;photo.jpg"})}
        For Each M In Mails
            WriteMsg(Folder, M.Key, M.Value)
        Next
        ' The index is written after the .msg files and names each file by its full path in
        ' Folder, with the same fields the files were stamped with.
        WriteIndex(Folder, Mails)
        Open(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the default instance means the next access through My.Forms makes a new
        ' window, so each test starts with a fresh screen.
        Screen.Dispose()
    End Sub

    Private Shared Function Pair(ByVal Name As String, ByVal M As Mail) As KeyValuePair(Of String, Mail)
        Return New KeyValuePair(Of String, Mail)(Name, M)
    End Function

    ''' <summary>
    ''' Goes to a folder through the window's own private steps, called by name: first the path text
    ''' is set, then SelectPath acts on it.
    ''' </summary>
    Private Sub Open(ByVal Path As String)
        BrowseTests.Run(Screen, "SetDirectoriesText", Path)
        BrowseTests.Run(Screen, "SelectPath")
    End Sub

    ''' <summary>
    ''' The titles of all grid rows, sorted so that assertions do not depend on the order in which
    ''' the grid lists them.
    ''' </summary>
    Private Function Titles() As String()
        Return Screen.dgvMsgData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("mi_Title").Value)).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>
    ''' Reads the index back from disk through the program's own reader, so the assertions see what
    ''' the program would load on its next visit to the folder.
    ''' </summary>
    Private Function IndexTitles() As String()
        Dim Index As DataSet = BrowseTests.Run(Screen, "ReadCompressedXml", Folder & "\mailtofileindex.xml.gz", False, True)
        Return Index.Tables("MailItem").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("mi_Title"))).OrderBy(Function(t) t).ToArray()
    End Function

    Private Sub SelectRow(ByVal Title As String)
        ' First throws if no row has that title, so a test fails here rather than acting on the
        ' wrong mail.
        Dim Row As DataGridViewRow = Screen.dgvMsgData.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("mi_Title").Value) = Title)
        ' Moving the current cell onto the row and then selecting only that row leaves exactly one
        ' selected row for the handler to act on.
        Screen.dgvMsgData.CurrentCell = Row.Cells("mi_MailID")
        Screen.dgvMsgData.ClearSelection()
        Row.Selected = True
        ' Focus and DoEvents let the grid raise its selection events before the handler runs.
        Screen.dgvMsgData.Focus()
        Application.DoEvents()
    End Sub

    Private Sub Handler(ByVal Name As String)
        ' Event handlers are called by name with no sender, just as a menu click would call them
        ' but without the menu.
        BrowseTests.Run(Screen, Name, Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>Searches through the Find dialog (Search, Find) with the settings that Setup makes.</summary>
    Private Function Search(ByVal Setup As Action(Of Find), ParamArray More() As Action(Of Form)) As Dialogs
        ' Runs when the Find dialog appears. It first resets every criterion to a known default:
        ' both sent and received mails, all fields, all attachments, condition 0, and Folder as
        ' the directory. Then Setup changes only what one test needs, and OK closes the dialog.
        Dim Answer As Action(Of Form) = Sub(f)
                                            Dim Dlg As Find = DirectCast(f, Find)
                                            ' The dialog keeps the criteria of the last search; each test search starts afresh.
                                            For Each Box As TextBox In {Dlg.txtFind, Dlg.txtFrom, Dlg.txtTo, Dlg.txtCC, Dlg.txtBCC, Dlg.txtAttachNames}
                                                Box.Text = ""
                                            Next
                                            For Each Box As CheckBox In {Dlg.chkAny, Dlg.chkBetween, Dlg.chkSubdirs, Dlg.chkExcel}
                                                Box.Checked = False
                                            Next
                                            Dlg.chkSent.Checked = True
                                            Dlg.chkRcvd.Checked = True
                                            Dlg.rbAllFields.Checked = True
                                            Dlg.rbAttAll.Checked = True
                                            Dlg.cboCondition.SelectedIndex = 0
                                            Dlg.txtDirectory.Text = Folder
                                            Setup(Dlg)
                                            Dlg.DialogResult = DialogResult.OK
                                        End Sub
        ' Answers are taken in order, so the Find dialog gets Answer and any later dialogs get the
        ' answers in More. Disposing before returning ends the answering, but the returned object
        ' can still be read, for example through Seen.
        Dim D As New Dialogs(Screen, {Answer}.Concat(More).ToArray())
        Handler("tsmiFind_Click")
        D.Dispose()
        Return D
    End Function

    <Fact>
    Public Sub FindListsTheMailsThatHoldTheText()
        ' "budget" is in the bodies of Reports 1 and 2, once with a capital B, so the match
        ' ignores case. Report 3 holds no such word.
        Search(Sub(f) f.txtFind.Text = "budget")
        Assert.Equal({"Report 1", "Report 2"}, Titles())
    End Sub

    ''' <summary>
    ''' Worked out from the three mails, condition 0 needs every word: "budget march" matches only
    ''' Report 1, since Report 2 has no "march". Condition 1 takes any word: "budget meeting" finds
    ''' all three, because Report 3 has "Meeting". Condition 2 needs the phrase in order: "budget
    ''' figures" matches Report 1, while "figures budget" matches nothing. "report" is in no body,
    ''' so the all-fields search also looks at the subject.
    ''' </summary>
    <Theory>
    <InlineData("budget march", 0, "Report 1")>
    <InlineData("budget meeting", 1, "Report 1,Report 2,Report 3")>
    <InlineData("budget figures", 2, "Report 1")>
    <InlineData("figures budget", 2, "")>
    <InlineData("report", 0, "Report 1,Report 2,Report 3")>
    Public Sub SearchConditions(ByVal Text As String, ByVal Condition As Integer, ByVal Expected As String)
        Search(Sub(f)
                   f.txtFind.Text = Text
                   f.cboCondition.SelectedIndex = Condition
               End Sub)
        Assert.Equal(Expected, String.Join(",", Titles()))
    End Sub

    <Fact>
    Public Sub SearchByAddressAttachmentsDirectionAndDates()
        ' "carl" appears only in the From of Report 3.
        Search(Sub(f) f.txtFrom.Text = "carl")
        Assert.Equal({"Report 3"}, Titles())
        ' "dora" is only Report 3's CC. With chkAny on, the text typed in From is matched against
        ' the other address fields as well.
        Search(Sub(f)
                   f.txtFrom.Text = "dora"
                   f.chkAny.Checked = True
               End Sub)
        Assert.Equal({"Report 3"}, Titles())
        ' Attachment filters: with attachments gives Reports 2 and 3, without gives Report 1, and
        ' the name "photo" narrows the result to Report 3.
        Search(Sub(f) f.rbAttWith.Checked = True)
        Assert.Equal({"Report 2", "Report 3"}, Titles())
        Search(Sub(f) f.rbAttWithout.Checked = True)
        Assert.Equal({"Report 1"}, Titles())
        Search(Sub(f)
                   f.rbAttWith.Checked = True
                   f.txtAttachNames.Text = "photo"
               End Sub)
        Assert.Equal({"Report 3"}, Titles())
        ' Leaving only sent mails keeps Report 2, the one mail marked Out.
        Search(Sub(f) f.chkRcvd.Checked = False)
        Assert.Equal({"Report 2"}, Titles())
        ' The dates are given with From after Till (31 May and 1 April), yet 10 April and 20 May
        ' are found and 1 March is not. The range is therefore taken either way round.
        Search(Sub(f)
                   f.chkBetween.Checked = True
                   f.dtpFrom.Value = New Date(2024, 5, 31)
                   f.dtpTill.Value = New Date(2024, 4, 1)
               End Sub)
        Assert.Equal({"Report 2", "Report 3"}, Titles())
    End Sub

    <Fact>
    Public Sub SearchTakesSubfoldersOnlyWhenAsked()
        ' The subfolder mail has "budget" only in its subject and no entry in Folder's index. It
        ' shows up only when chkSubdirs is checked.
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/Sub")
        WriteMsg(Folder & "\Sub", "Deep.msg", New Mail With {.Subject = "Deep budget", .From = "eve@example.org", .To = "anna@example.org", .MailID = "2024-06-01 10.00.00 D1"})
        Search(Sub(f) f.txtFind.Text = "budget")
        Assert.Equal({"Report 1", "Report 2"}, Titles())
        Search(Sub(f)
                   f.txtFind.Text = "budget"
                   f.chkSubdirs.Checked = True
               End Sub)
        Assert.Equal({"Deep budget", "Report 1", "Report 2"}, Titles())
    End Sub

    ''' <summary>Registers the Excel stand-in the way an installed Excel is found (its ProgId key).</summary>
    Private Shared Function WithExcel() As IDisposable
        ' The key is created under HKEY_CLASSES_ROOT, and the returned Cleanup deletes the whole
        ' key tree when disposed, so a Using block keeps the key only for its own span.
        Registry.ClassesRoot.CreateSubKey("Excel.Application").Close()
        Return New Cleanup(Sub() Registry.ClassesRoot.DeleteSubKeyTree("Excel.Application", False))
    End Function

    Private Shared Function NewestWorkbook() As XLWorkbook
        ' Takes the .xlsx written last in that temp folder. Last throws if the export wrote none
        ' there.
        Dim Files = New DirectoryInfo(Path.Combine(Path.GetTempPath(), "ExcelStandIn")).GetFiles("*.xlsx").OrderBy(Function(f) f.LastWriteTimeUtc)
        Return New XLWorkbook(Files.Last().FullName)
    End Function

    <Fact>
    Public Sub ExtraSearchWritesTheMailsFoundToExcel()
        Using Excel As IDisposable = WithExcel()
            Search(Sub(f)
                       f.txtFind.Text = "budget"
                       f.chkExcel.Checked = True
                   End Sub, Dialogs.Reply(DialogResult.Yes))
            Dim Sheet = NewestWorkbook().Worksheet(1)
            ' Row 1 is the header with MsgFile first, rows 2 and 3 hold the two budget mails in
            ' either order, and an empty row 4 proves no third mail was written.
            Assert.Equal("MsgFile", Sheet.Cell(1, 1).GetString())
            Assert.Equal({Folder & "\Report 1 [R1].msg", Folder & "\Report 2 [R2].msg"}, {Sheet.Cell(2, 1).GetString(), Sheet.Cell(3, 1).GetString()}.OrderBy(Function(s) s))
            Assert.True(Sheet.Cell(4, 1).IsEmpty())
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheSelectedRowsInTheColumnOrderShown()
        ' Only Report 2 is selected, so the export must have one data row. Its cells are matched
        ' to column names by taking the grid's visible columns in DisplayIndex order.
        SelectRow("Report 2")
        Using Excel As IDisposable = WithExcel(), D As New Dialogs(Screen, Dialogs.Reply(DialogResult.Yes))
            Handler("tsBtnExcel_Click")
        End Using
        Dim Sheet = NewestWorkbook().Worksheet(1)
        Dim Shown As List(Of String) = Screen.dgvMsgData.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name).ToList()
        Dim Row2 As Dictionary(Of String, String) = Shown.Select(Function(n, i) New KeyValuePair(Of String, String)(n, Sheet.Cell(2, i + 1).GetString())).ToDictionary(Function(p) p.Key, Function(p) p.Value)
        Assert.Equal("Report 2", Row2("mi_Title"))
        ' The stored MailID ends in " R2", but the exported cell holds only the date and time.
        Assert.Equal("2024-04-10 10.00.00", Row2("mi_MailID"))
        ' A sent mail shows its addressee in the From/To column.
        Assert.Equal("anna@example.org", Row2("mi_From"))
        ' An empty row 3 shows that only the selected row was written.
        Assert.True(Sheet.Cell(3, 1).IsEmpty())
    End Sub

    <Fact>
    Public Sub FilterKeepsTheRowsWithTheWordsAndAnEmptyAnswerShowsAll()
        ' "budget holiday" needs both words. Report 1 has only budget and Report 3 has neither, so
        ' only Report 2 stays. An empty answer then brings back all three rows.
        Using D As New Dialogs(Screen, Dialogs.Input("budget holiday"))
            Handler("FilterDataToolStripMenuItem_Click")
        End Using
        Assert.Equal({"Report 2"}, Titles())
        Using D As New Dialogs(Screen, Dialogs.Input(""))
            Handler("FilterDataToolStripMenuItem_Click")
        End Using
        Assert.Equal({"Report 1", "Report 2", "Report 3"}, Titles())
    End Sub

    <Fact>
    Public Sub HtmlViewShowsTheBodyReadThroughOutlook()
        ' The menu item toggles, so the first call turns the HTML view on. The index stores an
        ' empty mi_HTMLBody, so the "<p>" text in the cell can only have come from the .msg file,
        ' whose HTML body WriteMsg wrote.
        SelectRow("Report 3")
        Try
            Handler("DisplayHTMLToolStripMenuItem_Click")
            Assert.True(Screen.DisplayHTMLToolStripMenuItem.Checked)
            Assert.Contains("<p>Meeting notes</p>", CStr(Screen.dgvMsgData.CurrentRow.Cells("mi_HTMLBody").Value))
            Assert.True(Screen.brwHTMLBody.Visible)
            Assert.False(Screen.rtbBody.Visible)
        Finally
            ' The second call in Finally turns the view off again even after a failed assertion.
            ' The plain body then shows in rtbBody.
            Handler("DisplayHTMLToolStripMenuItem_Click")
        End Try
        Assert.False(Screen.DisplayHTMLToolStripMenuItem.Checked)
        Assert.True(Screen.rtbBody.Visible)
        Assert.Equal("Meeting notes", Screen.rtbBody.Text)
    End Sub

    <Fact>
    Public Sub FindTextMarksTheWordInTheBodyOrSaysItIsNotThere()
        SelectRow("Report 1")
        ' The search ignores case: "FIGURES" finds the body's "figures", and the selection keeps
        ' the body's own spelling.
        Using D As New Dialogs(Screen, Dialogs.Input("FIGURES"))
            Handler("tsmiFindText_Click")
        End Using
        Assert.Equal("figures", Screen.rtbBody.SelectedText)
        ' When the word is missing, a message box follows the input box. The OK answer closes it,
        ' and Seen records it.
        Dim Absent As New Dialogs(Screen, Dialogs.Input("absent"), Dialogs.Reply(DialogResult.OK))
        Handler("tsmiFindText_Click")
        Absent.Dispose()
        Assert.Equal("MessageBoxForm:absent", Absent.Seen.Last())
    End Sub

    <Fact>
    Public Sub OpeningAMissingMailOffersToDropItsRowAndIndexEntry()
        SelectRow("Report 2")
        ' The file is deleted behind the program's back, so opening the still-listed row finds
        ' nothing. Yes then agrees to drop the row from the grid and the entry from the index on
        ' disk.
        File.Delete(Folder.Replace("\", "/") & "/Report 2 [R2].msg")
        Using D As New Dialogs(Screen, Dialogs.Reply(DialogResult.Yes))
            Handler("tsmiOpen_Click")
        End Using
        Assert.Equal({"Report 1", "Report 3"}, Titles())
        Assert.Equal({"Report 1", "Report 3"}, IndexTitles())
    End Sub

    <Fact>
    Public Sub CopyMailsPutsTheSelectedFilesOnTheClipboard()
        SelectRow("Report 3")
        Using D As New Dialogs(Screen, Dialogs.Reply(DialogResult.OK))
            Handler("tsmiCopyMails_Click")
        End Using
        ' The file-drop list holds the path with forward slashes, while Copy Path below gives the
        ' backslash form.
        Assert.Equal({Folder.Replace("\", "/") & "/Report 3 [R3].msg"}, DirectCast(Clipboard.GetData(DataFormats.FileDrop), String()))
    End Sub

    <Fact>
    Public Sub CopyPathPutsTheSelectedFileNamesOnTheClipboard()
        SelectRow("Report 3")
        Handler("context2CopyPath_Click")
        Assert.Equal(Folder & "\Report 3 [R3].msg", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub CopyToAnotherFolderWritesTheFileAndItsXmlRecord()
        ' Load sets this from the SaveXml setting of MailToFile.
        Library.pSaveAsXml = True
        Try
            SelectRow("Report 1")
            Dim Bytes() As Byte = File.ReadAllBytes(Folder.Replace("\", "/") & "/Report 1 [R1].msg")
            Using D As New Dialogs(Screen, Dialogs.PickFolder(Target))
                Handler("tsmiCopy_Click")
            End Using
            ' A copy leaves the source unchanged, and the grid keeps all three rows.
            Assert.Equal(Bytes, File.ReadAllBytes(Folder.Replace("\", "/") & "/Report 1 [R1].msg"))
            Assert.Equal(Bytes, File.ReadAllBytes(Target.Replace("\", "/") & "/Report 1 [R1].msg"))
            Dim Record As XElement = XDocument.Load(Target.Replace("\", "/") & "/Report 1 [R1].m2fxml").Root
            Assert.Equal("Report 1", Record.Element("mi_Title").Value)
            ' The .m2fxml record next to the copy points at the copy in Target; it is compared
            ' after GetDir brings it to the program's path form.
            Assert.Equal(Target & "\Report 1 [R1].msg", Library.GetDir(Record.Element("mi_MsgFile").Value, False))
            Assert.Equal({"Report 1", "Report 2", "Report 3"}, Titles())
        Finally
            Library.pSaveAsXml = False
        End Try
    End Sub

    <Fact>
    Public Sub MoveTakesTheMailOutOfTheFolder()
        ' Plain has no index, so the grid lists only this one mail, and an empty grid after the
        ' move shows that its row went with the file.
        WriteMsg(Plain, "Note [N1].msg", New Mail With {.Subject = "Note", .From = "a@example.org", .To = "b@example.org"})
        Open(Plain)
        SelectRow("Note")
        Dim Bytes() As Byte = File.ReadAllBytes(Plain.Replace("\", "/") & "/Note [N1].msg")
        Using D As New Dialogs(Screen, Dialogs.PickFolder(Target))
            Handler("tsmiMove_Click")
        End Using
        Assert.False(File.Exists(Plain.Replace("\", "/") & "/Note [N1].msg"))
        Assert.Equal(Bytes, File.ReadAllBytes(Target.Replace("\", "/") & "/Note [N1].msg"))
        Assert.Empty(Titles())
    End Sub

    <Fact>
    Public Sub MovingFoundMailsKeepsAMailThatIsInTheChosenFolderAlready()
        ' Report 1 already sits in the chosen folder and Deep.msg is in its subfolder. Moving both
        ' into Folder moves Deep.msg up, while Report 1 keeps its bytes instead of being removed
        ' as a moved-away source.
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/Sub")
        WriteMsg(Folder & "\Sub", "Deep.msg", New Mail With {.Subject = "Deep budget", .From = "eve@example.org", .To = "anna@example.org", .MailID = "2024-06-01 10.00.00 D1"})
        Search(Sub(f)
                   f.txtFind.Text = "budget"
                   f.chkSubdirs.Checked = True
               End Sub)
        SelectRow("Report 1")
        ' SelectRow leaves Report 1 as the only selection, and this adds Deep budget to it, so two
        ' rows are moved together.
        Screen.dgvMsgData.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("mi_Title").Value) = "Deep budget").Selected = True
        Dim Bytes() As Byte = File.ReadAllBytes(Folder.Replace("\", "/") & "/Report 1 [R1].msg")
        Using D As New Dialogs(Screen, Dialogs.PickFolder(Folder))
            Handler("tsmiMove_Click")
        End Using
        Assert.Equal(Bytes, File.ReadAllBytes(Folder.Replace("\", "/") & "/Report 1 [R1].msg"))
        Assert.True(File.Exists(Folder.Replace("\", "/") & "/Deep.msg"))
    End Sub

    <Fact>
    Public Sub RenameWritesTheNewSubjectIntoTheMailAndARecordForTheIndex()
        Library.pSaveAsXml = True
        Try
            SelectRow("Report 1")
            ' The first answer fills the title dialog with the new subject; the second, OK, closes
            ' the dialog that follows.
            Using D As New Dialogs(Screen, Sub(f)
                                              DirectCast(f, TitleForm).txtSubject.Text = "Budget March"
                                              f.DialogResult = DialogResult.OK
                                          End Sub, Dialogs.Reply(DialogResult.OK))
                Handler("tsmiRename_Click")
            End Using
        Finally
            Library.pSaveAsXml = False
        End Try
        Dim Renamed As String = CStr(Screen.dgvMsgData.SelectedRows(0).Cells("mi_MsgFile").Value)
        ' The new name is the new subject followed straight by the bracketed end of the old name,
        ' with no space: "Report 1 [R1].msg" becomes "Budget March[R1].msg".
        Assert.Equal(Folder & "\Budget March[R1].msg", Renamed)
        Assert.Equal("Budget March", CStr(Screen.dgvMsgData.SelectedRows(0).Cells("mi_Title").Value))
        Assert.False(File.Exists(Folder.Replace("\", "/") & "/Report 1 [R1].msg"))
        Dim Props As New DSOFile.OleDocumentProperties
        Props.Open(Renamed, True)
        Assert.Equal("Budget March", Props.SummaryProperties.Title)
        Props.Close()
        ' The record that the filing service reads to bring the index in step: new name, old name, subject.
        Assert.Equal({Renamed, Folder & "\Report 1 [R1].msg", "Budget March"}, File.ReadAllLines(Folder.Replace("\", "/") & "/renamed.m2fxml"))
    End Sub

    <Fact>
    Public Sub ARenamedMailKeepsItsNewNameWhenItsFolderIsOpenedAgain()
        ' Plain has no index, so the renamed file must be found again by reading the folder itself
        ' after leaving it for Target and coming back.
        WriteMsg(Plain, "Note [N1].msg", New Mail With {.Subject = "Note", .From = "a@example.org", .To = "b@example.org"})
        Open(Plain)
        SelectRow("Note")
        Using D As New Dialogs(Screen, Sub(f)
                                          DirectCast(f, TitleForm).txtSubject.Text = "Memo"
                                          f.DialogResult = DialogResult.OK
                                      End Sub, Dialogs.Reply(DialogResult.OK))
            Handler("tsmiRename_Click")
        End Using
        Open(Target)
        Open(Plain)
        Assert.Equal({Plain & "\Memo[N1].msg"}, Screen.dgvMsgData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("mi_MsgFile").Value)))
    End Sub

    <Fact>
    Public Sub RenameOfAMailWithADatabaseReferenceKeepsTheEndOfItsName()
        ' Report 2 carries a database reference, and its file name has no " Ref " part.
        SelectRow("Report 2")
        Using D As New Dialogs(Screen, Sub(f)
                                          DirectCast(f, TitleForm).txtSubject.Text = "Holiday March"
                                          f.DialogResult = DialogResult.OK
                                      End Sub, Dialogs.Reply(DialogResult.OK))
            Handler("tsmiRename_Click")
        End Using
        ' Here too only the subject part is replaced: "Report 2 [R2].msg" becomes "Holiday
        ' March[R2].msg", even though this mail carries a reference.
        Assert.Equal(Folder & "\Holiday March[R2].msg", CStr(Screen.dgvMsgData.SelectedRows(0).Cells("mi_MsgFile").Value))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheFileTheRowAndTheIndexEntry()
        SelectRow("Report 2")
        Using D As New Dialogs(Screen, Dialogs.Reply(DialogResult.Yes))
            ' The Delete key on the grid goes through the grid's KeyDown handler, and Yes confirms
            ' the deletion.
            BrowseTests.Run(Screen, "dgvMsgData_KeyDown", Nothing, New KeyEventArgs(Keys.Delete))
        End Using
        Assert.False(File.Exists(Folder.Replace("\", "/") & "/Report 2 [R2].msg"))
        Assert.Equal({"Report 1", "Report 3"}, Titles())
        Assert.Equal({"Report 1", "Report 3"}, IndexTitles())
    End Sub

    <Fact>
    Public Sub InfoShowsTheSelectedMail()
        SelectRow("Report 3")
        Dim Subject As String = Nothing, Cc As String = Nothing
        ' The answer copies the form's fields into the test's locals and cancels, so the values
        ' can be checked after the dialog is gone.
        Using D As New Dialogs(Screen, Sub(f)
                                      Subject = DirectCast(f, InfoForm).txtSubject.Text
                                      Cc = DirectCast(f, InfoForm).txtCC.Text
                                      f.DialogResult = DialogResult.Cancel
                                  End Sub)
            Handler("context2Info_Click")
        End Using
        Assert.Equal("Report 3", Subject)
        Assert.Equal("dora@example.org", Cc)
    End Sub

    <Fact>
    Public Sub RefreshReadsTheFolderAgain()
        ' Second.msg is written after the folder was read, so only a fresh read can list it.
        WriteMsg(Plain, "First.msg", New Mail With {.Subject = "First", .From = "a@example.org", .To = "b@example.org"})
        Open(Plain)
        WriteMsg(Plain, "Second.msg", New Mail With {.Subject = "Second", .From = "a@example.org", .To = "b@example.org"})
        Handler("tsmiRefresh_Click")
        Assert.Equal({"First", "Second"}, Titles())
    End Sub

    <Fact>
    Public Sub ShortcutGoesToTheFolderItPointsAt()
        ' Saving the shortcut in Links and naming that folder in the registry is what
        ' LoadShortcuts reads to fill the combo box.
        Dim Link As New LnkFile(Links & "\Reports.lnk") With {.TargetPath = Folder}
        Link.Save("")
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\MailToFile\\SETTINGS")
            Key.SetValue("ShortcutFolder", Links)
        End Using
        Try
            INIRegistryLib.LoadShortcuts(Screen.tscbShortcuts)
            ' The list starts with an empty item, followed by the shortcut's file name without
            ' ".lnk".
            Assert.Equal({"", "Reports"}, Screen.tscbShortcuts.Items.Cast(Of String))
            ' Going to Target first makes the move to Mails visible once the shortcut is chosen.
            Open(Target)
            Screen.tscbShortcuts.SelectedIndex = 1
            Assert.Equal("Mails", Screen.tv.SelectedNode.Text)
        Finally
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\\MailToFile\\SETTINGS")
                Key.DeleteValue("ShortcutFolder", False)
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim Version As String = Nothing
        ' The answer reads the version label and then hides the splash form instead of setting a
        ' DialogResult.
        Using D As New Dialogs(Screen, Sub(f)
                                      Version = DirectCast(f, FOSplashScreen).lblVersion.Text
                                      f.Hide()
                                  End Sub)
            Handler("AboutFileOpenToolStripMenuItem_Click")
        End Using
        Assert.Equal("Version " & Library.GetVersion(), Version)
    End Sub

    <Fact>
    Public Sub SplitsAndColumnWidthsAreKeptFromOneStartToTheNext()
        ' Widths are kept for the seven columns shown when the DBRef column is on.
        Dim Settings As String = "Software\FileOpen\USER_SETTINGS"
        ' ?. gives Nothing when the settings key does not exist yet, and Finally only puts the
        ' value back if there was one.
        Dim ColDBRef As Object = Registry.CurrentUser.OpenSubKey(Settings)?.GetValue("ColDBRef")
        Registry.CurrentUser.CreateSubKey(Settings).DeleteValue("ColDBRef", False)
        ' Finally removes the layout values that the run wrote, so later tests start from the
        ' default layout.
        Try
            KeptAcrossStarts()
        Finally
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(Settings)
                For Each Name As String In {"StartupScreen", "FormWidth", "FormHeight", "ColWidth", "ColDisplay", "TreeWidth", "GridHeight"}
                    Key.DeleteValue(Name, False)
                Next
                If ColDBRef IsNot Nothing Then Key.SetValue("ColDBRef", ColDBRef)
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub WithTheDBRefColumnOffTheSixColumnsKeepTheirOrderAndWidths()
        Dim Settings As String = "Software\FileOpen\USER_SETTINGS"
        Dim ColDBRef As Object = Registry.CurrentUser.OpenSubKey(Settings)?.GetValue("ColDBRef")
        ' With ColDBRef set to "False", Finally deletes ColDBRef along with the layout values
        ' before restoring any value it had before.
        Registry.CurrentUser.CreateSubKey(Settings).SetValue("ColDBRef", "False")
        Try
            KeptAcrossStarts()
        Finally
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(Settings)
                For Each Name As String In {"StartupScreen", "FormWidth", "FormHeight", "ColWidth", "ColDisplay", "TreeWidth", "GridHeight", "ColDBRef"}
                    Key.DeleteValue(Name, False)
                Next
                If ColDBRef IsNot Nothing Then Key.SetValue("ColDBRef", ColDBRef)
            End Using
        End Try
    End Sub

    Private Sub KeptAcrossStarts()
        ' Closing the window that the constructor showed makes My.Forms hand out a new instance,
        ' which acts as a fresh start of the program.
        Screen.Close()
        Dim First As MainScreen = FileOpenXL.My.MyProject.Forms.MainScreen
        First.Show()
        Application.DoEvents()
        BrowseTests.Run(First, "SetDirectoriesText", Folder)
        BrowseTests.Run(First, "SelectPath")
        ' Splitter position, one column width and the display order are changed by hand, then
        ' stored by closing the window.
        First.SplitContainer1.SplitterDistance = 222
        First.dgvMsgData.Columns("mi_Title").Width = 333
        ' The user drags the Attachments column to the front.
        First.dgvMsgData.Columns("mi_Attachments").DisplayIndex = 0
        Dim Order As String = ShownOrder(First)
        First.Close()
        ' Two more starts check that the values survive a start that changes nothing. The splitter
        ' is checked right after Show, while the width and order are checked only after a folder
        ' has filled the grid.
        For Each Start As Integer In {1, 2}
            Using Again As MainScreen = FileOpenXL.My.MyProject.Forms.MainScreen
                Again.Show()
                Application.DoEvents()
                Assert.Equal(222, Again.SplitContainer1.SplitterDistance)
                BrowseTests.Run(Again, "SetDirectoriesText", Folder)
                BrowseTests.Run(Again, "SelectPath")
                Assert.Equal(333, Again.dgvMsgData.Columns("mi_Title").Width)
                Assert.Equal(Order, ShownOrder(Again))
                Again.Close()
            End Using
        Next
    End Sub

    Private Shared Function ShownOrder(ByVal Shown As MainScreen) As String
        Return String.Join(",", Shown.dgvMsgData.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name))
    End Function
End Class

''' <summary>
''' Runs the given work when disposed, so that a Using block can undo a change such as the registry
''' key made by WithExcel.
''' </summary>
Friend Class Cleanup
    Implements IDisposable
    Private ReadOnly Work As Action
    Friend Sub New(ByVal Work As Action)
        Me.Work = Work
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Work()
    End Sub
End Class
