Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports FileOpenXL
Imports FileOpenXL.Tests.TestMails
Imports Xunit

''' <summary>The rules that browsing rests on: the indexes, the MailID dates, In/Out, subfolders.</summary>
<Collection("MainScreen")>
Public Class RulesTests
    Implements IDisposable

    ''' <summary>The window the program starts with (its default instance, which the modules reach).</summary>
    Private ReadOnly Screen As MainScreen = FileOpenXL.My.MyProject.Forms.MainScreen

    ''' <summary>
    ''' Only the window is set up here; each test makes its own folders and files.
    ''' </summary>
    Public Sub New()
        BrowseTests.NoCommandLine()
        Screen.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Screen.Dispose()
    End Sub

    <Fact>
    Public Sub AnIndexWrittenForAnotherFolderIsPointedAtThisOne()
        ' The index is written in Before, so its mi_MsgFile names Before\Moved.msg. It is then
        ' moved into Folder, where that path does not exist.
        Dim Folder As String = NewFolder("Moved")
        Dim M As New Mail With {.Subject = "Moved mail", .From = "a@example.org", .To = "b@example.org"}
        WriteMsg(Folder, "Moved.msg", M)
        ' The index still names the folder the mails were filed in before it was moved.
        Dim Before As String = NewFolder("Before")
        WriteIndex(Before, {New KeyValuePair(Of String, Mail)("Moved.msg", M)})
        File.Move(Before.Replace("\", "/") & "/mailtofileindex.xml.gz", Folder.Replace("\", "/") & "/mailtofileindex.xml.gz")
        BrowseTests.Run(Screen, "SetDirectoriesText", Folder)
        BrowseTests.Run(Screen, "SelectPath")
        ' After the folder is read, both the grid and the index file on disk name the mail in
        ' Folder, so the index was rewritten to point at its new place.
        Assert.Equal(Folder & "\Moved.msg", CStr(Screen.dgvMsgData.Rows(0).Cells("mi_MsgFile").Value))
        Dim Index As DataSet = BrowseTests.Run(Screen, "ReadCompressedXml", Folder & "\mailtofileindex.xml.gz", False, True)
        Assert.Equal(Folder & "\Moved.msg", CStr(Index.Tables("MailItem").Rows(0)("mi_MsgFile")))
    End Sub

    ''' <summary>
    ''' The result is yyyyMMddHHmmss. A date in day-month-year or year-month-day order with "-", "/"
    ''' or "." separators is accepted, the time may use "." or "-", and trailing text is ignored. A
    ''' three-digit year, or a date with no time, gives "".
    ''' </summary>
    <Theory>
    <InlineData("30-01-2003 23.47.02", "20030130234702")>
    <InlineData("30/01/2003 23-47-02 extra", "20030130234702")>
    <InlineData("2003-01-30 23.47.02 ABC", "20030130234702")>
    <InlineData("2003.01.30 23.47.02", "20030130234702")>
    <InlineData("200-01-30 23.47.02 xx", "")>
    <InlineData("2003-01-30", "")>
    Public Sub MailIdDateForms(ByVal MailID As String, ByVal Expected As String)
        Assert.Equal(Expected, Library.MailID2DateTime(MailID))
    End Sub

    <Fact>
    Public Sub TheDateFormatOfTheSearchIsTakenFromTheMailID()
        ' "2024-03-05 10.00.00" gives the year-first format; a MailID too short to hold a full
        ' date gives "".
        Assert.Equal("yyyy-MM-dd", BrowseTests.Run(Screen, "InferDTFormat", "2024-03-05 10.00.00"))
        Assert.Equal("", BrowseTests.Run(Screen, "InferDTFormat", "2024-03"))
    End Sub

    <Fact>
    Public Sub OnlyOutgoingMailsHaveFromAndToExchanged()
        ' Only the "Out" row changes: "me"/"receiver" becomes "receiver"/"me". The "In" row and
        ' the row with an empty InOut keep their From and To.
        Dim T As New DataTable
        For Each C As String In {"mi_InOut", "mi_From", "mi_To"}
            T.Columns.Add(C, GetType(String))
        Next
        T.Rows.Add("In", "sender", "me")
        T.Rows.Add("Out", "me", "receiver")
        T.Rows.Add("", "x", "y")
        Dim Result As DataTable = BrowseTests.Run(Screen, "SwitchFromTo", T)
        Assert.Equal({"sender", "receiver", "x"}, Result.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("mi_From"))))
        Assert.Equal({"me", "me", "y"}, Result.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("mi_To"))))
    End Sub

    ''' <summary>
    ''' Writes the folder index that GetSubdirs reads: a gzip-compressed Subdirs element holding one
    ''' Subdir per name.
    ''' </summary>
    Private Shared Sub WriteFolderIndex(ByVal Folder As String, ByVal ParamArray Names() As String)
        Dim Doc As New XElement("Subdirs", Names.Select(Function(n) New XElement("Subdir", n)))
        Using F As FileStream = File.Create(Folder.Replace("\", "/") & "/mailtofiledir.xml.gz"), Z As New GZipStream(F, CompressionMode.Compress)
            Doc.Save(Z)
        End Using
    End Sub

    <Fact>
    Public Sub SubfoldersComeFromTheFolderIndexElseFromDisk()
        Dim Folder As String = NewFolder("Tree")
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/2019")
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/2020")
        ' With no folder index, both folders on disk are listed; they are sorted because disk
        ' order is not fixed.
        Assert.Equal({Folder & "\2019", Folder & "\2020"}, CType(BrowseTests.Run(Screen, "GetSubdirs", Folder), List(Of String)).OrderBy(Function(s) s))
        ' The index wins over the disk, so a folder left out of it is not listed.
        WriteFolderIndex(Folder, "2019")
        Assert.Equal({Folder & "\2019"}, BrowseTests.Run(Screen, "GetSubdirs", Folder))
    End Sub

    <Fact>
    Public Sub AnIndexNamingAMissingFolderIsDroppedOnRefresh()
        Dim Folder As String = NewFolder("Stale")
        Directory.CreateDirectory(Folder.Replace("\", "/") & "/Kept")
        WriteFolderIndex(Folder, "Kept", "Gone")
        ' CheckSubdirs is a private field, set by reflection. With it on, each named folder is
        ' checked against the disk.
        GetType(MainScreen).GetField("CheckSubdirs", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Screen, True)
        Assert.Equal({Folder & "\Kept"}, BrowseTests.Run(Screen, "GetSubdirs", Folder))
        ' "Gone" does not exist, so it is left out of the result and the folder index file is
        ' deleted.
        Assert.False(File.Exists(Folder.Replace("\", "/") & "/mailtofiledir.xml.gz"))
    End Sub
End Class
