' Builds and maintains the message list that the form shows: it makes the message table, binds it
' to dgvMsgData with the saved column layout and sort, and keeps the scroll position and row
' selection across rebinding. Directory handling checks that a message path lies under the tree
' node chosen in tv, moves the tree and the directory combo together, and rewrites file paths when
' a folder's rows point somewhere else. Each folder's compressed XML index can be read, have
' entries removed and be written back. Shared flags such as _SkipEvent, _Interrupt, _ViaDirCombo
' and _ViaTreeview tell other handlers what started a change or whether to stop a long loop.
Imports System.IO
Imports Library
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Xml

Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scroll row saved by GetDataGridViewIndexes and put back by SetDataGridViewIndexes.
    ''' </summary>
    Private _FirstDisplayedScrollingRowIndex As Integer
    ''' <summary>
    ''' Grid row index of the last selected row, saved and restored together with the scroll row.
    ''' </summary>
    Private _CurrentRowIndex As Integer

    ''' <summary>
    ''' mi_MsgFile values of the selected rows; rows are matched by key, not index, so the selection
    ''' survives reloading or re-sorting.
    ''' </summary>
    Private _SelectedRowKeys As New List(Of String)

    ''' <summary>
    ''' While True, SetDgvDataSource copies visibility, header text and width from dgvColInfo; it is
    ''' set to False after the first bind.
    ''' </summary>
    Private _FirstTime2 As Boolean = True

    ''' <summary>
    ''' The table passed in is changed in place: each "Out" row has mi_From and mi_To swapped, and a
    ''' copy is returned. An error partway through leaves the earlier rows swapped and still returns
    ''' a copy.
    ''' </summary>
    Private Function SwitchFromTo(ByVal MyTable As DataTable) As DataTable
        Try
            Dim sSwitch As String
            For i As Integer = 0 To MyTable.Rows.Count - 1
                If MyTable.Rows(i).Item("mi_InOut").ToString = "Out" Then
                    sSwitch = MyTable.Rows(i).Item("mi_From").ToString
                    MyTable.Rows(i).Item("mi_From") = MyTable.Rows(i).Item("mi_To")
                    MyTable.Rows(i).Item("mi_To") = sSwitch
                End If
            Next
            Return MyTable.Copy
        Catch e As Exception
            Logger.Error_("SwitchFromTo", e.Message)
            Return MyTable.Copy
        End Try
    End Function

    ''' <summary>
    ''' Accepts the message only when its folder exists and starts with the path of the selected
    ''' tree node, ignoring case; e.g. node C:\Mail and folder C:\Mail\Project pass, while folder
    ''' C:\Other fails.
    ''' </summary>
    Private Function CheckDirectory(ByVal MsgFullName As String) As Boolean
        Try
            Logger.MethodTrace("CheckDirectory", True)
            Dim MsgInfo As New FileInfo(MsgFullName)
            Dim DirInfo As String = GetDir(MsgInfo.DirectoryName, True)
            If Not LocalNetwork.foDirectoryExists(DirInfo) Then
                System.Windows.Forms.MessageBox.Show(My.Resources.Resources.DirNotFound & vbCrLf & DirInfo, My.Application.Info.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Return False
            End If
            Dim CheckDir As String
            CheckDir = GetNodePath(tv.SelectedNode)
            Logger.Value("DirectoryName", DirInfo)
            Logger.Value("CheckDir", CheckDir)
            ' The length test comes first so Substring never asks for more characters than DirInfo
            ' has.
            If CheckDir.Length > DirInfo.Length OrElse DirInfo.Substring(0, CheckDir.Length).ToLower <> CheckDir.ToLower Then
                MsgBox(My.Resources.Manually, MsgBoxStyle.Exclamation, My.Application.Info.ProductName)
                Return False
            End If
            Return True
        Catch e As Exception
            Logger.Error_("CheckDirectory", e.Message)
            MsgBox("Error on checking directory:" & vbCrLf & e.Message)
            Return False
        Finally
            Logger.MethodTrace("CheckDirectory", False)
        End Try
    End Function

    ''' <summary>
    ''' Puts a resolved path into the directory combo and tries to open it in the tree. On success
    ''' the path becomes _PreviousDirectoriesText and True is returned. On failure the combo goes
    ''' back to the last good path, or to the default directory if that path no longer exists, and
    ''' False is returned.
    ''' </summary>
    Private Function SetDirectoriesText(ByVal PathName As String) As Boolean
        Dim ErrorOccurred As Boolean
        Try
            ErrorOccurred = False
            Dim Drives As List(Of String) = LocalNetwork.DriveList(PathName, "", "", "", "")
            LocalNetwork.CheckDrives(Drives)
            PathName = LocalNetwork.CheckPath(ResolvePath(PathName), ErrorOccurred)
            tscbDirectories.Text = PathName
            ' Marks the combo as the source of the tree change; Finally clears the flag even on
            ' error.
            _ViaDirCombo = True
            _ViaTreeview = False
            If ExpandNode(tscbDirectories.Text) Then
                _PreviousDirectoriesText = tscbDirectories.Text
                ' The path did open, but an ErrorOccurred value of True after CheckPath still
                ' brings up the refresh hint.
                If ErrorOccurred Then System.Windows.Forms.MessageBox.Show(My.Resources.TryRefresh, My.Application.Info.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Return True
            End If
            If Not IO.Directory.Exists(_PreviousDirectoriesText) Then
                If Not IO.Directory.Exists(_DefaultDir) Then _DefaultDir = GetDefaultDirectory(True)
                _PreviousDirectoriesText = _DefaultDir
            End If
            tscbDirectories.Text = _PreviousDirectoriesText
            Return False
        Catch e As Exception
            Logger.Error_("SetDirectoriesText", e.Message)
            Return False
        Finally
            _ViaDirCombo = False
        End Try
    End Function

    ''' <summary>
    ''' With no selected row, SelectedRows(-1) throws, the catch logs it, and the values saved
    ''' earlier stay as they were.
    ''' </summary>
    Private Sub GetDataGridViewIndexes()
        Try
            With dgvMsgData
                _FirstDisplayedScrollingRowIndex = .FirstDisplayedScrollingRowIndex
                _CurrentRowIndex = .SelectedRows(.SelectedRows.Count - 1).Cells("mi_MailID").RowIndex
            End With
        Catch e As Exception
            Logger.Error_("GetDataGridViewIndexes", e.Message)
        End Try
    End Sub

    Private Sub SetDataGridViewIndexes()
        Try
            Dim iCurrentRow As Integer = _CurrentRowIndex
            With dgvMsgData
                If .RowCount = 0 Then Exit Sub
                .FirstDisplayedScrollingRowIndex = MinVal(_FirstDisplayedScrollingRowIndex, .RowCount - 1)
                ' Walks the saved row down into range: a saved row of 10 with 4 rows in the grid
                ' ends at 3.
                Do While iCurrentRow > 0
                    If iCurrentRow < .RowCount Then Exit Do
                    iCurrentRow = iCurrentRow - 1
                Loop
                .CurrentCell = .Rows(iCurrentRow).Cells("mi_MailID")
            End With
        Catch e As Exception
            Logger.Error_("SetDataGridViewIndexes", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first row is compared with FolderName, so all rows are taken to share one folder.
    ''' If it differs, each mi_MsgFile gets the new folder with its own file name, e.g. D:\Old\a.msg
    ''' with FolderName E:\New becomes E:\New\a.msg. The index on disk is then corrected as well. On
    ''' error the input table comes back unchanged.
    ''' </summary>
    Friend Function CheckXmlDirectory(ByVal FolderName As String, ByVal DataTableIn As DataTable) As DataTable
        Dim FName As FileInfo
        Dim iStatus As String = tsStatusLabel.Text
        Try
            Dim Table As DataTable = DataTableIn.Copy
            If Table.Rows.Count = 0 Then Return Table
            FName = New FileInfo(Table.Rows(0).Item("mi_MsgFile").ToString)

            If GetDir(FName.DirectoryName, False).ToLower = FolderName.ToLower Then Return Table
            tsStatusLabel.Text = My.Resources.CorrectingFolder & " " & FolderName
            FName = Nothing
            For i As Integer = 0 To Table.Rows.Count - 1
                FName = New FileInfo(Table.Rows(i).Item("mi_MsgFile").ToString)
                Table.Rows(i).Item("mi_MsgFile") = FolderName & "\" & FName.Name
                FName = Nothing
                ' DoEvents lets Escape in the tree set _Interrupt, which stops the loop early;
                ' Finally clears the flag again.
                Application.DoEvents()
                If _Interrupt Then Exit For
            Next
            If XmlLibrary.ReplaceFolderXml(FolderName) Then
                ' Drops the cached data set for this folder once the index file is corrected, so
                ' the next load reads the corrected one.
                _DSList.RemoveDS(FolderName)
                Logger.Log("Correction of gz file succeeded! (" & FolderName & ")")
            Else
                Logger.Error_("CheckXmlDirectory", "Correction of foldername in gz file not succeeded or completed (" & FolderName & ")")
            End If
            Return Table
        Catch e As Exception
            Logger.Error_("CheckXmlDirectory", e.Message)
            Return DataTableIn
        Finally
            FName = Nothing
            ' Puts back the status text that was shown before the folder correction started.
            tsStatusLabel.Text = iStatus
            _Interrupt = False
        End Try
    End Function


#Region "Print routines"

    ''' <summary>
    ''' Turns a raw cell value into display text. Empty or Nothing gives "". mi_MailID takes its
    ''' first 19 characters as a date; a shorter value throws and the catch returns the raw text.
    ''' In/Out values other than those two pass through unchanged.
    ''' </summary>
    Private Function FormatCell(ByVal CellName As String, ByVal CellValue As Object, Optional ByVal ToExcel As Boolean = False) As String
        Try
            Dim Value As String = ""
            If CellValue IsNot Nothing Then Value = CellValue.ToString

            If Value = "" Then Return ""
            Select Case CellName
                Case "mi_MailID"
                    ' The leading apostrophe makes the spreadsheet keep the value as text instead
                    ' of converting it.
                    If ToExcel Then Return "'" & Library.RegionalDate(Library.MailID2DateTime(Value.Substring(0, 19)), "G")
                    Return Library.RegionalDate(Library.MailID2DateTime(Value.Substring(0, 19)), "G")
                Case "mi_Attachments"
                    If Value <> "" Then Return My.Resources.ColYes
                Case "mi_InOut"
                    If Value = "In" Then Return My.Resources.ColIn
                    If Value = "Out" Then Return My.Resources.ColOut
                Case "mi_DBRef"
                    If ToExcel Then Return "'" & Value
            End Select
            Return Value
        Catch e As Exception
            Logger.Error_("FormatCell", e.Message)
            If CellValue Is Nothing Then Return ""
            Return CellValue.ToString
        End Try
    End Function

    Private Function PrintMsgFile(ByVal MsgFileName As String) As Boolean
        Try
            ' The quotes keep a path with spaces as one argument for the print verb.
            Dim Argument As String = """" & MsgFileName & """"

            If Not ShellExecAPI("print", Argument, True) Then
                ' Cancel turns _ShowErrors off, so later print failures return False without a
                ' message.
                If _ShowErrors AndAlso MsgBox(GetLastShellExecError(), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation) = MsgBoxResult.Cancel Then
                    _ShowErrors = False
                End If
                Return False
            End If

            Return True
        Catch e As Exception
            Logger.Error_("PrintMsgFile", e.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when no printer is installed; an error gives False, so printing is still tried.
    ''' </summary>
    Private Function NoPrinters() As Boolean
        Try
            Return (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0)
        Catch e As Exception
            Logger.Error_("NoPrinters", e.Message)
            Return False
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Binds DTable to the grid and applies the dgvColInfo layout: column settings on the first
    ''' bind or when asked, then display order, sort glyph, view sort and the first row as current.
    ''' _SkipEvent stays True until Finally, so handlers that check it, such as tv_KeyUp, ignore the
    ''' changes made here.
    ''' </summary>
    Private Function SetDgvDataSource(ByVal DTable As DataTable, Optional OverrideColumns As Boolean = False) As Boolean
        Try
            With dgvMsgData
                .SuspendLayout()
                _SkipEvent = True
                .DataSource = DTable
                If (_FirstTime2 Or OverrideColumns) Then
                    ' Columns are matched by position, so the grid's column order must follow
                    ' dgvColInfo's; e.g. with tables from MakeNewDataTable, a column added there
                    ' shifts which settings apply.
                    For i As Integer = 0 To dgvColInfo.Columns.Count - 1
                        .Columns(i).Visible = dgvColInfo.Columns(i).Visible
                        If .Columns(i).Visible Then
                            .Columns(i).HeaderText = dgvColInfo.Columns(i).HeaderText
                            .Columns(i).Width = dgvColInfo.GetColumnWidth(.Columns(i).Name)
                        End If
                    Next
                    .ColumnHeadersHeight = GetDesiredRowHeaderHeight()
                    _FirstTime2 = False
                End If
                Dim DisplayOrder As List(Of String) = dgvColInfo.DisplayOrderColumns
                ' Each shown column takes every second place: Mono sorts all columns by DisplayIndex
                ' (ties in any order), and the place taken then never holds a column set before.
                For i As Integer = 0 To DisplayOrder.Count - 1
                    ' Three shown columns get 0, 2 and 4.
                    .Columns(DisplayOrder.Item(i)).DisplayIndex = 2 * i
                Next
                If dgvColInfo.SortDirection = "D" Then
                    .Columns(dgvColInfo.SortColumn).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Descending
                Else
                    .Columns(dgvColInfo.SortColumn).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending
                End If
                ' The view sort must agree with the header glyph set just above, or the arrow and
                ' the row order would differ.
                If Not .DataSource Is Nothing Then DirectCast(.DataSource, DataTable).DefaultView.Sort = GetSortString(dgvColInfo.SortColumn, dgvColInfo.SortDirection)
                If .SelectedRows.Count > 0 Then .ClearSelection()
                If .Rows.Count > 0 Then .CurrentCell = .Rows(0).Cells("mi_MailID")
                .ResumeLayout()
                .Refresh()
                EnableDisableFindText(dgvMsgData.Rows.Count > 0)
            End With
            Return True
        Catch e As Exception
            Logger.Error_("SetDgvDataSource", e.Message)
            Return False
        Finally
            _SkipEvent = False
            _DisplayIndexChanged = False
        End Try
    End Function

    ''' <summary>
    ''' Sends each hidden column to the last display place first, scanning from the end, so the
    ''' visible columns keep the front places. Then the name, display index and width of each
    ''' visible column go to dgvColInfo, which SetDgvDataSource reads on the next bind.
    ''' </summary>
    Private Sub UpdateColumnValues()
        Try
            With dgvMsgData
                .SuspendLayout()
                For i As Integer = .Columns.Count - 1 To 0 Step -1
                    If Not .Columns(i).Visible Then .Columns(i).DisplayIndex = .Columns.Count - 1
                Next
                For i As Integer = 0 To .Columns.Count - 1
                    If .Columns(i).Visible Then dgvColInfo.SetColumnValues(.Columns(i).Name, .Columns(i).DisplayIndex, .Columns(i).Width)
                Next
                .ResumeLayout()
            End With
        Catch e As Exception
            Logger.Error_("UpdateColumnValues", e.Message)
        End Try
    End Sub

    Private Function MinimumValue(ByVal int1 As Integer, ByVal int2 As Integer) As Integer
        If int1 > int2 Then Return int1
        Return int2
    End Function

    ''' <summary>
    ''' Call before reloading the grid; RestoreRowSelection uses the keys once and then clears them.
    ''' </summary>
    Private Sub SaveRowSelection()
        Try
            _SelectedRowKeys.Clear()
            With dgvMsgData
                If .SelectedRows.Count = 0 Then Exit Sub
                For Each gRow As DataGridViewRow In .SelectedRows
                    _SelectedRowKeys.Add(gRow.Cells("mi_MsgFile").Value.ToString)
                Next
            End With
        Catch e As Exception
            Logger.Error_("SaveRowSelection", e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Scans rows from the bottom and reselects every row whose mi_MsgFile was saved. MaxRowIndex
    ''' ends as the topmost match: with matches at rows 7 and 3 in ten rows it goes 9, 7, 3, and row
    ''' 3 is scrolled to. With no match it stays on the last row.
    ''' </summary>
    Private Sub RestoreRowSelection()
        Dim RowKey As String
        Dim MaxRowIndex As Integer
        Try
            If _SelectedRowKeys.Count = 0 Then Exit Sub
            With dgvMsgData
                If .Rows.Count = 0 Then Exit Sub
                .ClearSelection()
                MaxRowIndex = .Rows.Count - 1
                For i As Integer = .Rows.Count - 1 To 0 Step -1
                    RowKey = .Rows(i).Cells("mi_MsgFile").Value.ToString
                    For n As Integer = 0 To _SelectedRowKeys.Count - 1
                        If _SelectedRowKeys.Item(n) = RowKey Then
                            .Rows(i).Selected = True
                            ' The inner Exit For leaves only the key loop; the row scan carries
                            ' on.
                            If i >= MaxRowIndex Then Exit For
                            MaxRowIndex = i
                            Exit For
                        End If
                    Next
                Next
                .FirstDisplayedScrollingRowIndex = MaxRowIndex
            End With
        Catch e As Exception
            Logger.Error_("RestoreRowSelection", e.Message)
        Finally
            ' Cleared even on error, so old keys never carry over to a later restore.
            _SelectedRowKeys.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the list of direct subfolders of DirName as XML. It writes to the .m2ftmp name first
    ''' and renames only at the end, so the .m2fxml file never exists half-written.
    ''' </summary>
    Private Sub RenewSubdirs(ByVal DirName As String)
        Dim SubXmlWriter As XmlWriter = Nothing
        Try
            Dim SubdirsXml As String = GetDir(DirName, True) & "Subdirs.m2fxml"
            Dim SubdirsTmp As String = GetDir(DirName, True) & "Subdirs.m2ftmp"
            If File.Exists(SubdirsXml) Then File.Delete(SubdirsXml)
            If File.Exists(SubdirsTmp) Then File.Delete(SubdirsTmp)

            SubXmlWriter = XmlWriter.Create(SubdirsTmp, XmlLibrary.WriterSettings)
            SubXmlWriter.WriteStartDocument(True)
            SubXmlWriter.WriteComment("MailToFile Subdir Data")
            SubXmlWriter.WriteComment("----------------------")
            SubXmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
            SubXmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
            SubXmlWriter.WriteComment("Or check www.support.example and send an email to helpdesk@support.example.")
            SubXmlWriter.WriteStartElement("Subdirs")
            For Each Subdir As String In IO.Directory.GetDirectories(DirName, "*.*", SearchOption.TopDirectoryOnly)
                ' Cuts off the DirName prefix so each entry is stored relative to DirName.
                Subdir = Subdir.Substring(DirName.Length)
                SubXmlWriter.WriteElementString("Subdir", Subdir)
            Next
            SubXmlWriter.WriteEndElement()
            SubXmlWriter.WriteEndDocument()
            SubXmlWriter.Flush()
            SubXmlWriter.Close()
            IO.File.Move(SubdirsTmp, SubdirsXml)
        Catch e As Exception
            Logger.Error_("RenewSubdirs", e.Message)
        Finally
            If SubXmlWriter IsNot Nothing Then SubXmlWriter.Close()
            SubXmlWriter = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Escape sets _Interrupt for long loops such as the one in CheckXmlDirectory; Up and Down set
    ''' _ArrowPressed until the key is released. Letters and digits are only logged.
    ''' </summary>
    Private Sub tv_KeyDown(sender As Object, e As KeyEventArgs) Handles tv.KeyDown
        Dim KeyValue As String = Chr(e.KeyCode)
        _ViaDirCombo = False
        _ViaTreeview = True
        Logger.Value("e.KeyValue (KeyDown)", e.KeyValue.ToString & " " & KeyValue)

        If e.KeyValue = Windows.Forms.Keys.Escape Then
            _Interrupt = True
            Logger.Log("Escape pressed (tv)")
            Exit Sub
        End If
        If e.KeyValue = Windows.Forms.Keys.Up Or e.KeyValue = Windows.Forms.Keys.Down Then
            _ArrowPressed = True
            Exit Sub
        End If
        If KeyValue.ToLower >= "a" And KeyValue.ToLower <= "z" Or
            KeyValue >= "0" And KeyValue <= "9" Then
            Logger.Log("Pressed " & KeyValue)
            Exit Sub
        End If
    End Sub

    Private Sub tv_KeyUp(sender As Object, e As KeyEventArgs) Handles tv.KeyUp
        Try
            _ViaTreeview = True
            _ViaDirCombo = False
            Logger.Value("e.KeyValue (KeyUp)", e.KeyValue.ToString & " " & Chr(e.KeyCode))
            _ArrowPressed = False
            ' A selection skipped while the key was down is made once here on release, unless a
            ' rebind is running.
            If _SelectSkipped Then
                If Not _SkipEvent Then SelectPath()
                _SelectSkipped = False
            End If
        Catch Excep As Exception
        Finally
            _ViaTreeview = False
        End Try
    End Sub

    ''' <summary>
    ''' iStep gains a letter after each step, so the logged flow shows how far activation got before
    ''' an error.
    ''' </summary>
    Private Sub TryToBringToFront()
        Dim iStep As String = "a"
        Try
            Logger.Log("_Load > Finally")
            _SkipEvent = False
            SetActiveWnd(Me.Handle)
            iStep &= "b"
            Logger.Log("_Load > after SetActiveWnd")
            _SkipActivateMainscreen = False

            Me.Focus()
            Me.Activate()
            iStep &= "c"
            Logger.Log("_Load > after Me.Activate()")
            ActivateForm(Me.Handle, Me.Text, False)
            iStep &= "d"
            Logger.Log("_Load > after ActivateForm")
            _sScreen.Activate()
            iStep &= "e"
            Logger.Log("_Load > after _sScreen.Activate()")
            Me.BringToFront()
            iStep &= "f"
            Logger.Log("_Load > after Me.BringToFront()")
            ' A minimized window gets its saved state back.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                iStep &= "g"
                Me.WindowState = _WindowState
                iStep &= "h"
                Logger.Log("MainScreen_Load: WindowState set to " & _WindowState.ToString & " !")
            End If
        Catch e As Exception
            Logger.Error_("TryToBringToFront (flow=" & iStep & ")", Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the message path into folder and file name, e.g. D:\Mail\a.msg gives folder D:\Mail
    ''' and a.msg. It then drops matching MailItem entries from that folder's
    ''' mailtofileindex.xml.gz. It returns False when the index is missing or on any error, and True
    ''' also when nothing matched.
    ''' </summary>
    Public Function RemoveXmlData(ByVal FullNameMsgXml As String) As Boolean
        Dim XmlFile As FileInfo
        Dim XDoc As XDocument
        Try
            ' The path as the program writes it (Mono hands back its file paths with "/").
            FullNameMsgXml = GetDir(FullNameMsgXml, False)
            Dim i As Integer = FullNameMsgXml.LastIndexOf("\")
            If i = 0 Then Return False

            Dim GZipXml As String = FullNameMsgXml.Substring(0, i)
            Dim sMsg As String = FullNameMsgXml.Substring(i + 1)
            XmlFile = New FileInfo(GZipXml & "\mailtofileindex.xml.gz")
            If Not XmlFile.Exists Then Return False
            ' A Nothing result from an unreadable index makes XDoc.Root throw, and the catch
            ' returns False.
            XDoc = GZipXml2XDoc(XmlFile.FullName)
            Dim qSub = From qMess As XElement In XDoc.Root.Elements(XName.Get("MailItem", ""))
                Where qMess.Element(XmlAttributeId).Value.EndsWith("\" & sMsg)

            Dim GotOne As Boolean = False
            For Each qElement As XElement In qSub
                If GotOne Then
                    qElement.Remove()
                Else
                    qElement.Remove()
                    GotOne = True
                End If
            Next
            ' The index is written back only if an entry was removed.
            If GotOne AndAlso Not CloseAndSave(XDoc, XmlFile.FullName) Then Return False
            Return True
        Catch
            Return False
        Finally
            XmlFile = Nothing
            XDoc = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole gzip file into an XDocument before the streams are closed; any read or parse
    ''' error gives Nothing.
    ''' </summary>
    Private Function GZipXml2XDoc(ByVal GZipXmlFile As String) As XDocument
        Dim myFile As FileInfo = New FileInfo(GZipXmlFile)
        Dim XDoc As XDocument = Nothing
        Try
            Using XFile As FileStream = myFile.OpenRead()
                Using ZipStream As New Compression.GZipStream(XFile, Compression.CompressionMode.Decompress)
                    XDoc = XDocument.Load(XmlReader.Create(ZipStream, New XmlReaderSettings))
                End Using
            End Using
            Return XDoc
        Catch
            Return Nothing
        Finally
            myFile = Nothing
            XDoc = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A Nothing document counts as success, as there is nothing to write.
    ''' </summary>
    Private Function CloseAndSave(ByVal XDoc As XDocument, ByVal ZipFile As String) As Boolean
        Try
            ' Bewaar de index-file
            If XDoc Is Nothing Then Return True

            ' File.Create cannot overwrite a file marked hidden, so the new index is written under
            ' a temporary name, the old index is deleted, and the new one is renamed and hidden.
            Dim Buffer = XDocToByteArray(XDoc)
            Dim TmpFile As String = ZipFile & ".tmp"
            Using XFile As FileStream = File.Create(TmpFile)
                Using ZipStream As New Compression.GZipStream(XFile, Compression.CompressionMode.Compress)
                    ZipStream.Write(Buffer, 0, Buffer.Length)
                End Using
            End Using
            If File.Exists(ZipFile) Then File.Delete(ZipFile)
            File.Move(TmpFile, ZipFile)
            ' The new file does not take on the old file's attributes, so Hidden is set again
            ' after the rename.
            MakeFileHidden(ZipFile)
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Function XDocToByteArray(ByVal XDoc As XDocument) As Byte()
        Using MStream As New MemoryStream
            ' Closing the writer flushes everything into the memory stream before its bytes are
            ' copied out.
            Dim XWriter As XmlWriter = XmlWriter.Create(MStream)
            XDoc.Save(XWriter)

            XWriter.Close()
            MStream.Position = 0
            Dim ReadBytes(CInt(MStream.Length)) As Byte
            ReadBytes = MStream.ToArray
            Return ReadBytes
        End Using
    End Function

    Private Sub MakeFileHidden(ByVal Fullname As String)
        Try
            ' Adds Hidden to the existing attributes and keeps the others; a failure here is
            ' ignored, so the save still counts as done.
            File.SetAttributes(Fullname, IO.File.GetAttributes(Fullname) Or FileAttributes.Hidden)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Makes an empty table named after the path, with the mi_ text columns the rest of the form
    ''' reads by name, such as mi_MsgFile as the row key and mi_MailID as the date source.
    ''' </summary>
    Private Function MakeNewDataTable(ByVal PathName As String) As DataTable
        Try
            Dim DT As DataTable = New DataTable(PathName)

            DT.Columns.Add("mi_MsgFile", GetType(String))
            DT.Columns.Add("mi_MailID", GetType(String))
            DT.Columns.Add("mi_Title", GetType(String))
            DT.Columns.Add("mi_Subject", GetType(String))
            DT.Columns.Add("mi_From", GetType(String))
            DT.Columns.Add("mi_To", GetType(String))
            DT.Columns.Add("mi_CC", GetType(String))
            DT.Columns.Add("mi_BCC", GetType(String))
            DT.Columns.Add("mi_MailToFile", GetType(String))
            DT.Columns.Add("mi_InOut", GetType(String))
            DT.Columns.Add("mi_OutlookVersion", GetType(String))
            DT.Columns.Add("mi_WindowsVersion", GetType(String))
            DT.Columns.Add("mi_Attachments", GetType(String))
            DT.Columns.Add("mi_DBRef", GetType(String))
            DT.Columns.Add("mi_Database", GetType(String))
            DT.Columns.Add("mi_Body", GetType(String))
            DT.Columns.Add("mi_HTMLBody", GetType(String))
            DT.Columns.Add("mi_Conversation", GetType(String))
            DT.Columns.Add("mi_Location", GetType(String))
            DT.Columns.Add("mi_MsgName", GetType(String))

            Return DT
        Catch e As Exception
            Logger.Error_("MakeNewDataTable", e.Message)
            Return Nothing
        End Try
    End Function



End Class
