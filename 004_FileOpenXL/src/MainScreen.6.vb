' Loads message-file metadata into the shared _DataTable, keyed on mi_MsgFile, and drives the
' search dialog. InitDataTable builds the table's columns from the grid column definitions, and
' ReadMsgs then merges rows into it folder by folder. For each folder, ReadMsgs takes rows from a
' compressed index file if there is one, otherwise from a dataset cached in _DSList, and otherwise
' by scanning the folder's .msg files. It then recurses into subfolders, which come from a
' compressed folder index or from the file system. ReadCompressedXml and Decompress keep _DSList
' current by comparing file write times with cached moments, and FindMsgs runs a search over the
' loaded data.
#Region " Imports "

Imports FileOpenXL.Library
Imports System.IO
Imports System.Data
Imports System.Xml
Imports System.Linq
Imports System.Text

#End Region

Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form


#Region " Variables "

    ''' <summary>
    ''' Built by InitDataTable with one column per dgvColInfo column and mi_MsgFile as primary key;
    ''' ReadMsgs merges every folder's rows into it, and FindMsgs reads its first row to infer a
    ''' date format.
    ''' </summary>
    Private _DataTable As System.Data.DataTable
    ''' <summary>
    ''' Set once, by the first confirmed FindMsgs call, and then reused for every later search.
    ''' </summary>
    Private _DateTimeFormat As String
    ''' <summary>
    ''' Collects each non-empty message text that MsgLib.ReadSingleFile hands back while ReadMsgs
    ''' scans a folder.
    ''' </summary>
    Private _RoamingFiles As New List(Of String)


#End Region


#Region " Tooltiptext TreeView "

    ''' <summary>
    ''' Compares the start of each child node's text, ignoring case, with every visible drive name;
    ''' the first match gets that drive's UNC path as its tooltip. A node text shorter than a drive
    ''' name makes Substring throw, which logs the error and leaves the remaining nodes without
    ''' tooltips.
    ''' </summary>
    Private Sub AddTooltips()

        Try

            For Each T As TreeNode In tv.Nodes(0).Nodes
                For N As Integer = 0 To _VisibleDrives.Count - 1
                    If T.Text.Substring(0, _VisibleDrives(N).DrvName.Length).ToLower = _VisibleDrives(N).DrvName.ToLower Then
                        T.ToolTipText = _VisibleDrives(N).DrvUNCPath
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception
            Logger.Error_("AddTooltips", ex.Message)
        End Try

    End Sub

#End Region


#Region " Excluded Drives "

    ''' <summary>
    ''' Matches only the first character of Drive, anywhere in Exceptions and ignoring case; for
    ''' example, "D:\" with Exceptions "cd" returns True.
    ''' </summary>
    Private Function DriveExcepted(Drive As String, Exceptions As String) As Boolean

        If Exceptions = "" Then Return False
        If Exceptions.ToLower.Contains(Drive.ToLower.Substring(0, 1)) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Treats Excluded as a bit mask in which A is bit 0, B is bit 1, and so on, and uses only the
    ''' first character of Drive through Asc.
    ''' </summary>
    Private Function DriveExcluded(Drive As String, Excluded As Integer) As Boolean

        Try
            If Excluded = 0 Then Return False
            Dim _tmpExcluded As Integer = 0
            ' Builds 2^(position-1) by doubling. For "C" the loop runs three times (1, 2, 4), so
            ' with Excluded = 5 (A and C) the test gives 4 And 5 = 4 and returns True. A character
            ' before "A" skips the loop, leaves 0 and returns False.
            For i = 1 To (Asc(Drive) - Asc("A") + 1)
                If _tmpExcluded = 0 Then
                    _tmpExcluded = 1
                Else
                    _tmpExcluded = _tmpExcluded * 2
                End If
            Next
            Return (_tmpExcluded And Excluded) <> 0
        Catch ex As Exception
            Logger.Error_("DriveExcluded", ex.Message)
            Return False
        End Try

    End Function

#End Region


#Region " Directory/Path "

    ''' <summary>
    ''' With SubdirNameOnly it returns only the node's own text, plus "\" if asked; otherwise it
    ''' passes the node's full tree path through Library.GetDir, which applies the same backslash
    ''' flag.
    ''' </summary>
    Private Function Node2Path(tNode As TreeNode, Optional SubdirNameOnly As Boolean = False,
            Optional AddBackslash As Boolean = False) As String

        If SubdirNameOnly Then
            Node2Path = tNode.Text
            If AddBackslash Then
                Node2Path += "\"
            End If
        Else
            Node2Path = Library.GetDir(tNode.FullPath, AddBackslash)
        End If

    End Function

#End Region


#Region " Build Datatable "

    ''' <summary>
    ''' Infers the table schema instead of declaring it: it writes a small XML document holding one
    ''' MailItem with an empty element for each grid column name, then reads it back into a DataSet.
    ''' It returns False if any step throws, for example when no column is named mi_MsgFile.
    ''' </summary>
    Friend Function InitDataTable() As Boolean

        Dim xw As XmlTextWriter = Nothing
        Dim ms As MemoryStream = Nothing
        Dim dsTemp As DataSet = New DataSet("Temp")
        Dim pk(1) As DataColumn

        If _DataTable Is Nothing Then _DataTable = New System.Data.DataTable("MailToFileInfo")

        Try
            ms = New MemoryStream
            xw = New XmlTextWriter(ms, System.Text.Encoding.UTF8)

            With xw
                .Formatting = Formatting.Indented
                .Indentation = 2
                .WriteStartDocument(True)
                .WriteStartElement("DirectoryInfo")
                .WriteStartElement("MailItem")

                For j As Integer = 0 To dgvColInfo.Columns.Count - 1
                    .WriteStartElement(dgvColInfo.Columns(j).Name)
                    .WriteEndElement()
                Next

                .WriteEndElement()
                .WriteEndElement()
                .WriteEndDocument()
                .Flush()
            End With
            ' Rewinds the stream after writing; otherwise ReadXml would start at the end and read
            ' nothing.
            ms.Position = 0
            dsTemp.ReadXml(ms)
            ' On success the table is always replaced by the inferred one, even when it already
            ' existed.
            _DataTable = dsTemp.Tables(0)

            pk(0) = _DataTable.Columns("mi_MsgFile")
            ' Clears whatever constraints ReadXml inferred so that the primary key set next is the
            ' only one left.
            Do While _DataTable.Constraints.Count > 0

                _DataTable.Constraints.RemoveAt(0)

            Loop
            _DataTable.PrimaryKey = pk
            Return True

        Catch ex As Exception
            Logger.Error_("InitDataTable", ex.Message)
            Return False
        Finally
            ' Runs on both success and failure, so the stream and writer never stay open.
            If ms IsNot Nothing Then
                ms.Close()
                ms = Nothing
            End If
            If xw IsNot Nothing Then
                xw.Close()
                xw = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Each letter appended to co records how far execution got, and the Finally block logs the
    ''' string. A valid folder with an index file and one subfolder that is not skipped gives
    ''' "abcdeghijklm". The result is True unless an interrupt, a failed check or an exception stops
    ''' it; the results of the recursive calls are ignored.
    ''' </summary>
    Private Function ReadMsgs(DirectoryName As String, Subdirs As Boolean) As Boolean

        Dim DirName As String = GetDir(DirectoryName, False)
        Dim ds As DataSet = New DataSet
        Dim dt As DataTable = Nothing
        Dim SubDirs2 As List(Of String) = New List(Of String)
        Dim co As String = "a"
        Dim m2fds As M2FDataset = Nothing
        ' Captured once so that the scan loop can detect that the user selected another node while
        ' files were being read.
        Dim treepath As String = Node2Path(tv.SelectedNode, SubdirNameOnly:=False)

        Try
            Application.DoEvents()
            If _Interrupt Then Return False
            co &= "b"

            If DirectoryName = "" Then Return False
            co &= "c"
            If Not FileIO.FileSystem.DirectoryExists(DirName) Then Return False
            co &= "d"

            Logger.Value("ReadMsgs: Initial Node2Path(tv.SelectedNode)", treepath)
            ' The folder must lie under the currently selected node's path, tested as a
            ' case-sensitive string prefix, so a recursive call reaching outside that branch stops
            ' here.
            If Not DirName.StartsWith(Node2Path(tv.SelectedNode, SubdirNameOnly:=False)) Then 'kan van bovenliggende root zijn.
                Return False
            End If

            co &= "e"
        Catch ex As Exception
            ' An exception during these checks only adds "F" to co; reading still continues in the
            ' next block.
            co &= "F"
        End Try

        Try
            Dim DoRead As Boolean = False
            'Zoek database DirectoryName. Alléén de eerste, dus zonder het niveau extra.
            If FileIO.FileSystem.FileExists(DirName & "\mailtofileindex.xml.gz") Then
                ' An index file in the folder supplies all rows at once, so DoRead stays False and
                ' no scan or re-caching happens.
                co &= "g"
                ds = ReadCompressedXml(DirName & "\mailtofileindex.xml.gz")
                If ds IsNot Nothing Then
                    co &= "h"
                    If ds.Tables.Count > 0 Then dt = ds.Tables(0)
                End If
                If dt IsNot Nothing Then
                    co &= "i"
                    dt = CheckXmlDirectory(DirName, dt)
                    dt = CheckConstraint(dt)
                    _DataTable.Merge(dt, True)
                    _DataTable = TryMerge(dt)
                End If

            Else
                DoRead = True
            End If

            'Zoek de DirectoryName zelf. Het DirectoryName + 1 niveau extra.
            If DoRead Then
                ' Next choice is a dataset cached under the folder name without a trailing
                ' backslash; a cached dataset with tables clears DoRead, so the folder is not
                ' scanned.
                ds = _DSList.GetDS(GetDir(DirectoryName, False))
                If (ds IsNot Nothing) AndAlso (ds.Tables.Count > 0) Then
                    dt = ds.Tables(0)
                    DoRead = False
                End If
                If DoRead Then
                    dt = MakeNewDataTable(DirName)

                    Dim myMsgFile As MsgFile
                    Dim tmpMessage As String = ""
                    Dim treepath2 As String = ""


                    If Directory.Exists(DirName) Then
                        'Fileinfo voor alle files
                        For Each sFile As String In IO.Directory.EnumerateFiles(DirName, "*.*", SearchOption.TopDirectoryOnly)
                            'Alleen voor MSG-files
                            If sFile.ToLower.EndsWith(".msg") Then
                                Application.DoEvents()
                                ' Aborts the whole read when the selected node's path differs from
                                ' the one captured at the start.
                                treepath2 = Node2Path(tv.SelectedNode, SubdirNameOnly:=False)
                                If treepath2 <> treepath Then
                                    Logger.Log("ReadMsgs interrupted. Directory changed to " & treepath2)
                                    Return False
                                End If
                                myMsgFile = MsgLib.ReadSingleFile(sFile, tmpMessage, False)
                                ' Doubles each ampersand so the status label shows a literal &
                                ' instead of treating it as a mnemonic marker.
                                tsStatusLabel.Text = My.Resources.ReadingFromDisk & " " & sFile.Replace("&", "&&") & "..."
                                If tmpMessage <> "" Then _RoamingFiles.Add(tmpMessage)
                                tmpMessage = ""
                                ' The interrupt is checked after a file is read but before AddMsg,
                                ' so the file read last is not added.
                                If _Interrupt Then Exit For
                                dt = AddMsg(dt, myMsgFile)
                            End If
                        Next
                    End If
                End If

                ' Cached and freshly scanned tables both go through duplicate removal before being
                ' merged into _DataTable.
                dt = CheckConstraint(dt)
                _DataTable = TryMerge(dt)


                'cascade add to _DataSet.
                If (Not _Interrupt) And (DoRead) Then
                    m2fds = New M2FDataset(DirName)
                    m2fds.DataSetName = GetDir(DirName, False)
                    m2fds.Tables.Add(dt)
                    _DSList.AddDS(m2fds)
                End If
            End If

            ' Folders served from an index or the cache get their subfolders from GetSubdirs,
            ' which may use a folder index; scanned folders list them straight from disk.
            If Subdirs Then
                If Not DoRead Then
                    SubDirs2 = GetSubdirs(DirName)
                Else
                    For Each spart As String In Directory.GetDirectories(DirName)
                        SubDirs2.Add(spart)
                    Next
                End If
            End If

            co &= "j"

            If (Subdirs) AndAlso (Not SubDirs2 Is Nothing) Then
                co &= "k"
                For Each S As String In SubDirs2

                    co &= "l"
                    If Not InSkipList(S) Then
                        co &= "m"
                        ' Each subfolder is read with the same Subdirs flag, so the whole tree
                        ' below is covered. Only an interrupt stops the remaining siblings.
                        ReadMsgs(S, Subdirs)
                        Application.DoEvents()
                        If _Interrupt Then Return False
                    End If
                Next
            End If

            Return True

        Catch ex As ConstraintException
            Logger.Error_("ReadMsgs - Constraint Error in map '" & DirName & "'", ex.Message)
            Return False

        Catch ex As Exception
            Logger.Error_("ReadMsgs", ex.Message)
            Return False

        Finally
            ' Runs on every exit, including the early Returns, so the co trace is logged even for
            ' rejected folders.
            dt = Nothing
            ds = Nothing

            Logger.Log("ReadMsgs (" & co & ")")

        End Try

    End Function

    ''' <summary>
    ''' Merges with preserveChanges set to True. Whether the merge succeeds or fails, it returns the
    ''' same _DataTable reference, so callers can always assign the result back.
    ''' </summary>
    Private Function TryMerge(DTMerge As DataTable) As DataTable

        Try
            With _DataTable
                .Merge(DTMerge, True)
                Return _DataTable
            End With
        Catch ex As Exception
            Logger.Error_("TryMerge", ex.Message)
            Return _DataTable
        End Try

    End Function

    ''' <summary>
    ''' Walks the rows from last to first, so the highest-index copy of each mi_MsgFile value is
    ''' kept and the earlier copies are deleted. For rows [X, Y, X], row 0 is deleted. The backward
    ''' order keeps the indexes still to be visited valid even when Delete removes a row outright.
    ''' </summary>
    Private Function CheckConstraint(DTIn As DataTable) As DataTable

        Try
            Dim tml As New List(Of String)
            Dim msgfile As String
            Dim msgfirst As String = ""
            Dim Dbl As Boolean = False
            For i As Integer = DTIn.Rows.Count - 1 To 0 Step -1
                msgfile = DTIn.Rows(i)("mi_MsgFile").ToString
                ' List.Contains compares case-sensitively, so paths that differ only in case both
                ' survive this step.
                If tml.Contains(msgfile) Then
                    Dbl = True
                    DTIn.Rows(i).Delete()
                    ' Because the loop runs backwards, the logged value is the duplicate nearest
                    ' the top of the table.
                    msgfirst = msgfile
                Else
                    tml.Add(msgfile)
                End If
            Next
            If Dbl Then
                'verschillende mappen, zelfde mailid, gleichzeitig lid + persoon
                Logger.Error_("CheckConstraint", "(First) double Msg in index=" & msgfirst)
            End If

            Return DTIn
        Catch ex As Exception
            Logger.Error_("CheckConstraint", ex.Message)
            Return DTIn
        End Try

    End Function


    ''' <summary>
    ''' Always returns a new table and never _TableIn itself. It gives a full copy when the input is
    ''' empty, when the path is empty or on any error, and otherwise a copy holding only the rows
    ''' that InSubdir accepts.
    ''' </summary>
    Friend Function ReadFromDataTable(_TableIn As DataTable, SubdirPath As String,
            Optional ReadSubdirs As Boolean = False) As DataTable

#Region " Initial asserts "

        Try
            If _TableIn.Rows.Count = 0 Then Return _TableIn.Copy

            If SubdirPath = "" Then Return _TableIn.Copy

#End Region

            Dim resultSet = From singleRow In _TableIn
                            Where InSubdir(singleRow.Item("mi_MsgFile").ToString, SubdirPath, ReadSubdirs)

            Dim resultData = From singleRow In resultSet
                             Select singleRow

            ' Copying the whole table and then clearing its rows keeps the schema, so ImportRow
            ' can add the matching rows with their values and states.
            Dim DTResult As DataTable = _TableIn.Copy
            DTResult.Rows.Clear()

            For Each singleRow In resultData
                DTResult.ImportRow(singleRow)
            Next

            Return DTResult.Copy

        Catch ex As Exception
            Logger.Error_("ReadFromDataTable", ex.Message)
            Return _TableIn.Copy
        End Try

    End Function

    ''' <summary>
    ''' Decides whether a file path lies in SubdirPath, and in deeper folders too when ReadSubdirs
    ''' is set. With SubdirLower "c:\mail\", the cell "c:\mail\a.msg" returns True. The cell
    ''' "c:\mail\x\b.msg" returns True only when ReadSubdirs is set, because its remainder "x\b.msg"
    ''' contains a backslash.
    ''' </summary>
    Private Function InSubdir(CellValue As String, SubdirPath As String, Optional ReadSubdirs As Boolean = False) As Boolean

        Try
            Dim Cell As String = CellValue.ToLower

            Dim SubdirLower As String = GetDir(SubdirPath, True).ToLower

            ' A cell no longer than the folder prefix cannot name a file inside it, so it never
            ' matches.
            If Cell.Length <= SubdirLower.Length Then Return False

            ' When the cell's folder equals SubdirPath apart from case, the folder part is
            ' rewritten in GetDir's form so that the prefix test below lines up. A cell without
            ' any backslash makes Substring throw, and the Catch returns False.
            If String.Equals(Cell.Substring(0, Cell.LastIndexOf("\")), GetDir(SubdirPath, False), StringComparison.OrdinalIgnoreCase) Then
                Cell = GetDir(SubdirPath, False) & Cell.Substring(Cell.LastIndexOf("\"))
            End If

            If Cell.Substring(0, SubdirLower.Length).ToLower <> SubdirLower Then Return False

            Return ReadSubdirs Or Not (Cell.Substring(SubdirLower.Length).Contains("\"))

        Catch ex As Exception
            Return False
        End Try

    End Function

#Region " Get/Write Subdirectories "

    ''' <summary>
    ''' Returns an empty list for "Computer\". It returns Nothing only when the index file reads but
    ''' holds no tables, which is why ReadMsgs checks for Nothing.
    ''' </summary>
    Private Function GetSubdirs(Dirname As String) As List(Of String)
        'In the folder .., Subdirectories are separated by `|`
        Dim _subdirt As DataTable = Nothing    'subdirectories
        Dim SrcDir As String = ""
        Dim _SubdirTable As DataSet = Nothing

        Try
            Application.DoEvents()
            If Dirname = "Computer\" Then Return New List(Of String)
            SrcDir = GetDir(Dirname, True)

            'Stap 1: Lees de index.
            If FileIO.FileSystem.FileExists(SrcDir & "mailtofiledir.xml.gz") Then
                ' ----- subdirs
                _SubdirTable = ReadCompressedXml(SrcDir & "mailtofiledir.xml.gz", ReadFromList:=False, SkipStatusText:=True)
                If _SubdirTable Is Nothing Then
                    Logger.Log("TempDs Is Nothing")
                    Return GetSubdirList(SrcDir, False)
                End If
                If _SubdirTable.Tables.Count = 0 Then Return Nothing
                _subdirt = _SubdirTable.Tables(0)
                Logger.Value("SubdirTable", _subdirt.ToString)
                Dim SubdirTable As String = ""
                If _subdirt IsNot Nothing Then
                    Logger.Log("SubdirTable IsNot Nothing") : Logger.Value("SubdirTable.Rows.Count", _subdirt.Rows.Count.ToString)
                    For i As Integer = 0 To _subdirt.Rows.Count - 1
                        ' Each row's first cell is a subfolder name, which is made absolute and
                        ' followed by "|". If an interrupt arrives, the names gathered so far are
                        ' still used.
                        SubdirTable &= SrcDir & _subdirt.Rows(i)(0).ToString & "|"

                        'sometimes subdirectories could be removed, so: check only when deleting dlg is shown!
                        If _Interrupt Then Exit For
                        ' CheckSubdirs is reset in Finally, so this existence check applies to one
                        ' call only. A missing subfolder discards the list, deletes the stale
                        ' index and falls back to listing from disk.
                        If CheckSubdirs Then    'Test on subdirectory instead of just permitting reading is sufficient.
                            If Not FileIO.FileSystem.DirectoryExists(SrcDir & _subdirt.Rows(i)(0).ToString) Then
                                SubdirTable = ""
                                TryDelete(SrcDir & "mailtofiledir.xml.gz")
                                Exit For
                            End If
                        End If
                    Next
                Else
                    Logger.Log("SubdirTable Is Nothing; using GetDirectories...")
                End If
                '------- end subdirs

                If SubdirTable = "" Then Return GetSubdirList(SrcDir, False)

                ' Drops the trailing "|". Rows "a" and "b" under "D:\M\" give "D:\M\a|D:\M\b".
                ' With a single row no "|" is left, so SplitAnyway forces the split; otherwise the
                ' lone path would be treated as a parent folder to list.
                SubdirTable = SubdirTable.Substring(0, SubdirTable.Length - 1)
                Logger.Value("SubdirNames", SubdirTable)
                Return GetSubdirList(SubdirTable, _subdirt.Rows.Count = 1)
            End If

            Return GetSubdirList(SrcDir, False)

        Catch ex As Exception
            Logger.Error_("GetSubdirs", ex.Message)
            Return Nothing
        Finally
            _subdirt = Nothing
            _SubdirTable = Nothing
            CheckSubdirs = False

        End Try

    End Function

    ''' <summary>
    ''' A string containing "|", or any string when SplitAnyway is set, is treated as a list of
    ''' paths. Any other string is a folder whose real subfolders are listed, each normalised
    ''' through GetDir without a trailing backslash. On failure it returns an empty list, not
    ''' Nothing.
    ''' </summary>
    Private Function GetSubdirList(DirInfo As String, Optional SplitAnyway As Boolean = False) As List(Of String)
        Try
            Dim PartList As New List(Of String)
            Dim parts() As String = Nothing

            If DirInfo.Contains("|") Or SplitAnyway Then
                parts = DirInfo.Split("|".ToCharArray)
            Else
                parts = Directory.GetDirectories(DirInfo).Select(Function(d) GetDir(d, False)).ToArray
            End If

            For Each spart As String In parts
                PartList.Add(spart)
            Next

            Return PartList

        Catch ex As Exception
            Logger.Error_("GetSubdirs", ex.Message)
            Return New List(Of String)
        End Try

    End Function

    ''' <summary>
    ''' A failed delete is only logged, so callers continue as if it had worked.
    ''' </summary>
    Private Sub TryDelete(FullName As String)

        Try
            Logger.Log("Deleting " & FullName)
            IO.File.Delete(FullName)
            Application.DoEvents()
        Catch ex As Exception
            Logger.Error_("TryDelete (" & FullName & ")", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Produces the same "|" format that GetSubdirList splits: {"a","b"} becomes "a|b", and an
    ''' empty array gives "".
    ''' </summary>
    Private Function WriteSubdirs(Subdirs As String()) As String


        Try
            WriteSubdirs = ""
            For Each spart As String In Subdirs
                WriteSubdirs &= spart & "|"
            Next
            If WriteSubdirs = "" Then Return ""
            WriteSubdirs = WriteSubdirs.Substring(0, WriteSubdirs.Length - 1)
        Catch ex As Exception
            Logger.Error_("WiteSubdirs", ex.Message)
            WriteSubdirs = Subdirs.ToString
        End Try

    End Function

#End Region

    ''' <summary>
    ''' With ReadFromList it uses the _DSList copy unless there is none or the file's last write
    ''' time is later than the cached Moment; in those cases it decompresses the file and stores the
    ''' result in the cache. Without ReadFromList it always decompresses and caches nothing. Any
    ''' failure returns Nothing.
    ''' </summary>
    Private Function ReadCompressedXml(XmlFile As String, Optional ReadFromList As Boolean = True,
            Optional SkipStatusText As Boolean = False) As DataSet

        Dim m2fds As M2FDataset = Nothing
        Dim fi As FileInfo = New FileInfo(XmlFile)
        ' A Static local keeps its value between calls, so the error dialog appears only once per
        ' form instance; later failures are only logged.
        Static Xmlerror As Boolean = False

        Try
            Application.DoEvents()
            If ReadFromList Then
                If Not SkipStatusText Then _
                    tsStatusLabel.Text = My.Resources.ReadingFolder & " " & fi.DirectoryName
                Application.DoEvents()
                m2fds = _DSList.GetDS(GetDir(fi.DirectoryName, False))

                'timing on last write moment - if the DS file has been written after last read m2fds
                If (m2fds Is Nothing) OrElse (FileDateTime(XmlFile) > m2fds.Moment) Then
                    If Not SkipStatusText Then _
                        tsStatusLabel.Text = My.Resources.ReadingFromDisk & " " & fi.DirectoryName
                    Application.DoEvents()
                    Logger.Log("Read mail from disk (" & fi.DirectoryName & ")")
                    m2fds = Decompress(fi)
                    _DSList.AddDS(m2fds)
                Else
                    Logger.Log("Read mail from list (" & fi.DirectoryName & ")")
                End If
            Else
                If Not SkipStatusText Then _
                        tsStatusLabel.Text = My.Resources.ReadingFromDisk & " " & fi.DirectoryName
                Application.DoEvents()
                m2fds = Decompress(fi)
            End If
            Return m2fds

        Catch ex As Exception
            If Not Xmlerror Then
                MessageBox.Show(My.Resources.CannotRead & ":" & vbCrLf & XmlFile & vbCrLf & vbCrLf &
                    My.Resources.AdequatePermissions & vbCrLf & My.Resources.HelpDesk, My.Application.Info.ProductName,
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Xmlerror = True
            End If
            Logger.Error_("ReadCompressedXml", ex.Message & ". Bestand: " & XmlFile)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Gunzips the file and infers the schema while reading the XML, then names the dataset after
    ''' its folder without a trailing backslash, which is the key form _DSList lookups use. The
    ''' Using blocks close both streams even when ReadXml throws. Errors are logged and rethrown, so
    ''' ReadCompressedXml handles them.
    ''' </summary>
    Private Function Decompress(fi As FileInfo) As M2FDataset

        Try
            Dim _DataSet As M2FDataset = New M2FDataset

            Using IStream As FileStream = fi.OpenRead
                Using DecompressionStream As Compression.GZipStream =
                      New Compression.GZipStream(IStream, Compression.CompressionMode.Decompress)

                    _DataSet.ReadXml(DecompressionStream, XmlReadMode.InferSchema)

                End Using
            End Using

            _DataSet.DataSetName = GetDir(fi.DirectoryName, False)
            Return _DataSet

        Catch ex As Exception
            Logger.Error_("Decompress", ex.Message)
            Throw
        End Try

    End Function

#End Region


#Region " Search "

    ''' <summary>
    ''' Opens the Find dialog, starting from the node's folder or from "C:\" when that folder is
    ''' empty or missing. On OK it applies any folder change, clears cached data if a reread was
    ''' asked for, sets the criteria, and then either exports or shows the results. It returns True
    ''' only when a search ran.
    ''' </summary>
    Private Function FindMsgs(StartNode As TreeNode) As Boolean

        Try
            Dim myDir As String = GetNodePath(StartNode)

            If myDir = "" Then myDir = "C:\"
            If Not LocalNetwork.foDirectoryExists(myDir) Then myDir = "C:\"

            Logger.MethodTrace("FindMsgs (" & myDir & ")", True)
            _Interrupt = False : Logger.Value("_Interrupt (Find)", "False")

            ' Keeps one Find form alive across calls so its other settings persist, while
            ' NewSession and the fields set below reset each session.
            If _FindForm Is Nothing Then _FindForm = New Find()

            _FindForm.NewSession = True
            _FindForm.chkReread.Checked = False
            _FindForm.txtDirectory.Text = myDir
            With _FindForm.txtFind
                .SelectionStart = 0
                .SelectionLength = .TextLength
            End With
            ' The export option is shown only when the user setting "Extra" reads "true", ignoring
            ' case.
            _FindForm.chkExcel.Visible = (INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "Extra", "", False).ToLower = "true")

            Dim dlgResult As DialogResult = _FindForm.ShowDialog(Me)
            PushForm(Me)
            If dlgResult = DialogResult.OK Then

                Me.Cursor = Cursors.WaitCursor
                dgvMsgData.Cursor = Cursors.WaitCursor

                _DataFilter = Nothing

                If _Search Is Nothing Then _Search = New Search

                If _FindForm.txtDirectory.Text <> myDir Then
                    Logger.Log("Zoekfolder gewijzigd van '" & myDir & "' in '" & _FindForm.txtDirectory.Text & "'.")
                    myDir = _FindForm.txtDirectory.Text
                    ExpandNode(myDir)
                    tscbDirectories.Text = myDir
                End If

                If _FindForm.chkReread.Checked Then

                    ' Removing the cached datasets forces the next read of this folder, and of its
                    ' subfolders when that option is checked, to go back to disk.
                    _DSList.RemoveDS(myDir)

                    If _FindForm.chkSubdirs.Checked Then
                        RemoveAllFromList(myDir)
                    End If

                End If

                ' Infers the date format from the first row's mi_MailID when rows exist, and falls
                ' back to "yyyy-MM-dd" when no format could be inferred.
                If _DateTimeFormat = "" Then
                    If _DataTable.Rows.Count > 0 Then
                        _DateTimeFormat = InferDTFormat(_DataTable.Rows(0)("mi_MailID").ToString)
                    End If
                    If _DateTimeFormat = "" Then _DateTimeFormat = "yyyy-MM-dd"

                End If

                If _Search.SetCriteria(_FindForm, _DateTimeFormat) Then
                    LogCriteria()
                Else
                    Return False
                End If

                'ook van belang bij pagineren
                Try : dgvMsgData.DataSource.Rows.Clear()
                Catch ex As Exception
                End Try

                ' The export path asks for confirmation and then searches and exports without
                ' filling the grid; the other path shows the results in the grid and selects the
                ' first row.
                If _FindForm.chkExcel.Checked Then
                    If MsgBox("Gegevens naar Excel exporteren?", vbYesNo, "Extra") = vbYes Then
                        DoSearch()
                        Export2Excel()
                    End If
                Else
                    DisplayScreenHeader(My.Resources.Searching)
                    DoSearch()
                    QueryToDatagrid()
                    If dgvMsgData.Rows.Count > 0 Then dgvMsgData.Rows(0).Selected = True
                    dgvMsgData.Focus()
                End If

                Return True
            Else
                ' On cancel, brings this form back to the foreground before returning False.
                SetActiveWnd(CInt(Me.Handle))
                Me.Focus()
                Return False
            End If

        Catch ex As Exception
            Logger.Error_("FindMsgs", ex.Message)
            DisplayScreenHeader(My.Resources.ErrorOccurred & " " & My.Resources.HelpDesk)
            Return False
        Finally
            ' Restores both cursors on every exit path, including a failed SetCriteria.
            Cursor = Cursors.Default
            dgvMsgData.Cursor = Cursors.Default
            Logger.MethodTrace("FindMsgs", False)
        End Try

    End Function

#End Region


End Class
