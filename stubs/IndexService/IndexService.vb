' Stand-in for the outside indexing service ("the MailToFile Service Software" that the request
' files' comments name), which can't be had here. The add-in and the viewer never write a folder's
' index files; they leave request files in the folder, and this service turns them into the two
' index files that both read:
'   <mail>.m2fxml     one MailItem (mi_* fields) per filed mail -> a row of mailtofileindex.xml.gz
'   legacy.m2fxml     MailItems of a whole folder (legacy re-index) -> replaces the folder's rows
'   renamed.m2fxml    three lines: new path, old path, new subject -> the row follows the rename
'   Subdirs.m2fxml    Subdirs/Subdir -> mailtofiledir.xml.gz (the folder's subfolder list)
'   Dirdate.m2fxml    Folder/DateTime -> the folder's write time
'   <base>.m2fdbr     MailItemDB lookup of a mail ID -> <base>.m2fdba with its mi_DBRef and mi_MsgFile
' Rows whose .msg is gone are dropped; a stale subfolder list is written again from the disk.
' Processed request files are removed (a request left in place "should have been processed").
' Start: IndexService.exe <folder> [--watch]   (--watch keeps answering, as FindMail waits for it)
Imports System.IO.Compression
Imports System.Xml

Module IndexService

    Private Const IndexFile As String = "mailtofileindex.xml.gz"
    Private Const DirFile As String = "mailtofiledir.xml.gz"

    Function Main(ByVal args As String()) As Integer
        Dim root As String = args.FirstOrDefault(Function(a) Not a.StartsWith("--"))
        If root Is Nothing OrElse Not Directory.Exists(root) Then
            Console.Error.WriteLine("usage: IndexService <folder> [--watch]")
            Return 2
        End If
        Dim watch As Boolean = args.Contains("--watch")
        Do
            For Each folder As String In {root}.Concat(Directory.EnumerateDirectories(root, "*", SearchOption.AllDirectories)).ToList()
                Try
                    ProcessFolder(folder, Not watch)
                Catch ex As Exception
                    Console.Error.WriteLine(folder & ": " & ex.Message)
                End Try
            Next
            If Not watch Then Return 0
            Threading.Thread.Sleep(200)
        Loop
    End Function

    ''' <summary>The file name of a path as either system writes it.</summary>
    Private Function FileNameOf(ByVal FullName As String) As String
        Return FullName.Substring(FullName.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Function

    Private Function MsgName(ByVal Item As XElement) As String
        Return FileNameOf(CStr(Item.Element("mi_MsgFile")))
    End Function

    Private Sub ProcessFolder(ByVal Folder As String, ByVal Report As Boolean)
        Dim files As List(Of String) = Directory.GetFiles(Folder).Select(Function(f) Path.GetFileName(f)).ToList()
        Dim done As New List(Of String)
        Dim special As String() = {"legacy.m2fxml", "renamed.m2fxml", "subdirs.m2fxml", "dirdate.m2fxml"}
        Dim entries As List(Of String) = files.Where(Function(f) f.ToLower().EndsWith(".m2fxml") AndAlso Not special.Contains(f.ToLower())).ToList()
        Dim indexPath As String = Path.Combine(Folder, IndexFile)
        Dim legacy As String = files.FirstOrDefault(Function(f) f.ToLower() = "legacy.m2fxml")
        Dim renamed As String = files.FirstOrDefault(Function(f) f.ToLower() = "renamed.m2fxml")
        Dim lookups As List(Of String) = files.Where(Function(f) f.ToLower().EndsWith(".m2fdbr")).ToList()

        If File.Exists(indexPath) OrElse legacy IsNot Nothing OrElse renamed IsNot Nothing OrElse entries.Count > 0 Then
            Dim rows As List(Of XElement) = If(File.Exists(indexPath), ReadGz(indexPath).Root.Elements("MailItem").ToList(), New List(Of XElement))
            Dim changed As Boolean = Not File.Exists(indexPath)
            If legacy IsNot Nothing Then
                rows = XDocument.Load(Path.Combine(Folder, legacy)).Root.Elements("MailItem").ToList()
                done.Add(legacy) : changed = True
            End If
            For Each entry As String In entries
                Dim item As XElement = XDocument.Load(Path.Combine(Folder, entry)).Root
                Dim name As String = MsgName(item)
                ' The entry waits until its mail stands in the folder.
                If Not File.Exists(Path.Combine(Folder, name)) Then
                    If Report Then Console.Error.WriteLine(Path.Combine(Folder, entry) & ": no " & name & " yet, left in place")
                    Continue For
                End If
                rows.RemoveAll(Function(r) String.Equals(MsgName(r), name, StringComparison.OrdinalIgnoreCase))
                rows.Add(New XElement(item))
                done.Add(entry) : changed = True
            Next
            If renamed IsNot Nothing Then
                Dim lines As String() = File.ReadAllLines(Path.Combine(Folder, renamed))
                If lines.Length >= 3 Then
                    For Each r As XElement In rows.Where(Function(x) String.Equals(MsgName(x), FileNameOf(lines(1)), StringComparison.OrdinalIgnoreCase))
                        r.SetElementValue("mi_MsgFile", lines(0))
                        r.SetElementValue("mi_Title", lines(2))
                    Next
                End If
                done.Add(renamed) : changed = True
            End If
            If rows.RemoveAll(Function(r) Not File.Exists(Path.Combine(Folder, MsgName(r)))) > 0 Then changed = True
            If changed Then WriteGz(indexPath, New XElement("MailItems", rows))
            For Each lookup As String In lookups
                Answer(Folder, lookup, rows)
                done.Add(lookup)
            Next
        ElseIf lookups.Count > 0 Then
            For Each lookup As String In lookups
                Answer(Folder, lookup, New List(Of XElement))
                done.Add(lookup)
            Next
        End If

        WriteSubdirs(Folder, files, done)

        Dim dirdate As String = files.FirstOrDefault(Function(f) f.ToLower() = "dirdate.m2fxml")
        For Each f As String In done
            File.Delete(Path.Combine(Folder, f))
        Next
        If dirdate IsNot Nothing Then
            ' Written with the culture's date format, so read back with it; set after every
            ' other write in the folder.
            Dim stamp As Date = Date.Parse(CStr(XDocument.Load(Path.Combine(Folder, dirdate)).Root.Element("DateTime")))
            File.Delete(Path.Combine(Folder, dirdate))
            Directory.SetLastWriteTime(Folder, stamp)
        End If
        If done.Count > 0 Then Console.WriteLine(Folder & ": processed " & String.Join(", ", done))
    End Sub

    ''' <summary>
    ''' The subfolder list: Subdirs.m2fxml as written, else the disk's subfolders when an existing
    ''' list no longer matches them.
    ''' </summary>
    Private Sub WriteSubdirs(ByVal Folder As String, ByVal Files As List(Of String), ByVal Done As List(Of String))
        Dim request As String = Files.FirstOrDefault(Function(f) f.ToLower() = "subdirs.m2fxml")
        Dim dirPath As String = Path.Combine(Folder, DirFile)
        Dim names As List(Of String)
        If request IsNot Nothing Then
            ' A name is the folder's own name, without a separator that a caller left before it.
            names = XDocument.Load(Path.Combine(Folder, request)).Root.Elements("Subdir").Select(Function(s) s.Value.Trim("\"c, "/"c)).Where(Function(s) s <> "").ToList()
            Done.Add(request)
        ElseIf File.Exists(dirPath) Then
            names = Directory.GetDirectories(Folder).Select(Function(d) Path.GetFileName(d)).ToList()
            Dim listed As List(Of String) = ReadGz(dirPath).Root.Elements().Select(Function(s) s.Value).ToList()
            If listed.Count = names.Count AndAlso names.All(Function(n) listed.Contains(n)) Then Return
        Else
            Return
        End If
        WriteGz(dirPath, New XElement("Subdirs", names.Select(Function(n) New XElement("Subdir", n))))
    End Sub

    ''' <summary>
    ''' Answers a lookup: the request (MailItemDB) comes back as answer with mi_DBRef and the mail's
    ''' file name in mi_MsgFile from the folder's index row of the same mail ID, empty when none.
    ''' </summary>
    Private Sub Answer(ByVal Folder As String, ByVal Request As String, ByVal Rows As List(Of XElement))
        Dim doc As XDocument = XDocument.Load(Path.Combine(Folder, Request))
        Dim mailID As String = CStr(doc.Root.Element("mi_MailID"))
        Dim row As XElement = Rows.FirstOrDefault(Function(r) String.Equals(CStr(r.Element("mi_MailID")), mailID, StringComparison.OrdinalIgnoreCase))
        doc.Root.SetElementValue("mi_DBRef", If(row Is Nothing, "", CStr(row.Element("mi_DBRef"))))
        doc.Root.SetElementValue("mi_MsgFile", If(row Is Nothing, "", MsgName(row)))
        ' Written under a temporary name first, so the waiting caller reads a whole answer.
        Dim answerPath As String = Path.Combine(Folder, Path.GetFileNameWithoutExtension(Request) & ".m2fdba")
        doc.Save(answerPath & ".tmp")
        File.Move(answerPath & ".tmp", answerPath)
    End Sub

    Private Function ReadGz(ByVal FullName As String) As XDocument
        Using fs As FileStream = File.OpenRead(FullName), gz As New GZipStream(fs, CompressionMode.Decompress)
            Return XDocument.Load(gz)
        End Using
    End Function

    Private Sub WriteGz(ByVal FullName As String, ByVal Root As XElement)
        Dim temp As String = FullName & ".tmp"
        Using fs As FileStream = File.Create(temp), gz As New GZipStream(fs, CompressionMode.Compress),
              w As XmlWriter = XmlWriter.Create(gz, New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)})
            Call New XDocument(Root).Save(w)
        End Using
        If File.Exists(FullName) Then File.Delete(FullName)
        File.Move(temp, FullName)
        Console.WriteLine(FullName & " written")
    End Sub

End Module
