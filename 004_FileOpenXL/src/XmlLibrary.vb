' Writes one mail's properties, taken from a grid row, to an XML file beside the mail file, and
' rewrites the compressed mail index so its stored mail paths point to a new folder. `SaveAsXml`
' collects the row's cells in a fixed order and hands them to `MailSave`, which writes a temporary
' `.m2ftmp` file. Only after every step succeeds is that file moved over the `.m2fxml` file.
' `ReplaceFolderXml` unzips the index, points every `mi_MsgFile` entry at the new folder,
' serializes the result through `XDocToByteArray` and swaps it in through a temporary file,
' restoring the original attributes and timestamps. Free-text fields pass through
' `RemoveUnwantedControlChars` first, because characters that XML cannot hold would make writing
' fail.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports System.IO.Compression

Module XmlLibrary

    ''' <summary>
    ''' Gzip-compressed index file names; this module reads and rewrites only the mail index.
    ''' </summary>
    Friend Const MailToFileXmlMail_File As String = "mailtofileindex.xml.gz"
    Friend Const MailToFileXmlDir_File As String = "mailtofiledir.xml.gz"
    ''' <summary>The element of an index's MailItem that names its mail file.</summary>
    Friend Const XmlAttributeId As String = "mi_MsgFile"

    ''' <summary>
    ''' Returns True only when the temporary XML file was fully written and moved into place; every
    ''' failure is logged and returns False, including exceptions caught below.
    ''' </summary>
    Public Function SaveAsXml(dgRow As DataGridViewRow, SourceDir As String, ByRef CheckStatus As MainScreen.CheckXml) As Boolean
        Dim MailFileInfo As FileInfo, XmlFileInfo As FileInfo, XmlTmpFileInfo As FileInfo, MailSave As MailSave, arrMailProps As List(Of String), MailFileName As String

        Try
            If dgRow Is Nothing Then
                Logger.Error_("SaveAsXml", "DatagridRow Is Nothing")
                Return False
            End If

            ' A cell whose `Value` is Nothing throws on `ToString`; the `Catch` logs this, and the
            ' function returns False.
            MailFileName = dgRow.Cells("mi_MsgFile").Value.ToString
            ' The name must contain a backslash after its first character: "a.msg" gives -1 and
            ' "\a.msg" gives 0, and both are rejected.
            If MailFileName.LastIndexOf("\") <= 0 Then
                Logger.Error_("SaveAsXml", "Unexpected Filename: " & MailFileName)
                Return False
            End If
            ' When a source folder is given, only the file name is kept and the folder part is
            ' replaced by `GetDir(SourceDir, True)`; for example, "C:\old\a.msg" with SourceDir
            ' "D:\new" keeps "a.msg".
            If SourceDir <> "" Then
                If Not New DirectoryInfo(SourceDir).Exists Then
                    Logger.Error_("SaveAsXml", "Directory does not exist: " & SourceDir)
                    Return False
                Else
                    MailFileName = GetDir(SourceDir, True) & MailFileName.Substring(MailFileName.LastIndexOf("\") + 1)
                End If
            End If

            arrMailProps = New List(Of String)
            MailFileInfo = New FileInfo(MailFileName)
            ' Only .msg and .m2f are accepted, in any case. The four-character extension is cut
            ' off, so "a.msg" gives "a.m2fxml" and "a.m2ftmp".
            If MailFileInfo.FullName.ToLower.EndsWith(".msg") Or MailFileInfo.FullName.ToLower.EndsWith(".m2f") Then
                XmlFileInfo = New FileInfo(MailFileInfo.FullName.Substring(0, (MailFileInfo.FullName.Length - 4)) & ".m2fxml")
                XmlTmpFileInfo = New FileInfo(MailFileInfo.FullName.Substring(0, (MailFileInfo.FullName.Length - 4)) & ".m2ftmp")
            Else
                Logger.Error_("SaveAsXml", "Unexpected filename: " & MailFileInfo.FullName)
                Return False
            End If

            ' The list is positional: the full path, then ID, title and subject, then the two
            ' address slots, CC, BCC and the remaining cells in this exact order.
            arrMailProps.Add(MailFileInfo.FullName)
            arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_MailID").Value.ToString))
            arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_Title").Value.ToString))
            arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_Subject").Value.ToString))
            ' For outgoing mail the To cell fills the first address slot and From the second; for
            ' any other value of mi_InOut the order is reversed.
            If dgRow.Cells("mi_InOut").Value.ToString = "Out" Then
                arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_To").Value.ToString))
                arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_From").Value.ToString))
            Else
                arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_From").Value.ToString))
                arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_To").Value.ToString))
            End If
            arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_CC").Value.ToString))
            arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_BCC").Value.ToString))
            ' These cells, and mi_HTMLBody below, are added without stripping control characters.
            arrMailProps.Add(dgRow.Cells("mi_MailToFile").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_InOut").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_OutlookVersion").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_WindowsVersion").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_Attachments").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_DBRef").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_Database").Value.ToString)
            arrMailProps.Add(RemoveUnwantedControlChars(dgRow.Cells("mi_Body").Value.ToString))
            arrMailProps.Add(dgRow.Cells("mi_HTMLBody").Value.ToString)
            arrMailProps.Add(dgRow.Cells("mi_Conversation").Value.ToString)
            MailSave = New MailSave(arrMailProps)
            MailSave.Legacy = False
            ' `MailSave` writes to the temporary name, so an existing `.m2fxml` file stays
            ' untouched until the whole save has succeeded.
            MailSave.MailFileName = XmlTmpFileInfo.FullName

            ' Create and open the file
            If Not MailSave.CreateXmlFile(XmlTmpFileInfo.FullName) Then
                ' The writer is closed before returning so that the temporary file is not left
                ' open.
                MailSave.CloseXmlWriter(True)
                Logger.Error_("SaveAsXml (CreateXmlTmpFile)", MailSave.ErrorMsg)
                Return False
            End If
            ' Write all properties
            If MailSave.AddProperties(MailFileInfo.FullName, arrMailProps) Then
                ' Write attachments
                If MailSave.SaveFile() Then
                    ' `FileInfo.MoveTo` fails when the target exists, so the old XML file is
                    ' deleted first and the temporary file is then renamed over it.
                    If XmlFileInfo.Exists Then XmlFileInfo.Delete()
                    XmlTmpFileInfo.MoveTo(XmlFileInfo.FullName)
                    Return True
                Else
                    Logger.Error_("SaveAsXml (SaveFile)", MailSave.ErrorMsg)
                    Return False
                End If
            Else
                Logger.Error_("SaveAsXml (AddProperties)", MailSave.ErrorMsg)
                MailSave.CloseXmlWriter(True)
                Return False
            End If

        Catch ex As Exception
            Logger.Error_("SaveAsXml", ex.Message)
        Finally
            MailFileInfo = Nothing
            XmlFileInfo = Nothing
            XmlTmpFileInfo = Nothing
            MailSave = Nothing
            arrMailProps = Nothing
        End Try
        ' Reached only after an exception, since every other path returns inside the `Try`.
        Return False
    End Function 'SaveAsXml

    ''' <summary>
    ''' Removes code points 0 to 8, 11, 12 and 14 to 31, and keeps 9, 10 and 13 (tab, line feed,
    ''' carriage return). Nothing or empty input gives "", and on an error the input is
    ''' returned unchanged.
    ''' </summary>
    Private Function RemoveUnwantedControlChars(Input As String) As String
        If Input = "" Then Return ""
        Try
            Dim strInput As String = Input
            ' Known replacement characters
            For Ctrl As Integer = 0 To 8
                strInput = strInput.Replace(Chr(Ctrl), "")
            Next
            strInput = strInput.Replace(Chr(11), "").Replace(Chr(12), "")
            For Ctrl As Integer = 14 To 31
                strInput = strInput.Replace(Chr(Ctrl), "")
            Next
            Return strInput
        Catch ex As Exception
            Logger.Error_("RemoveUnwanted: ", ex.Message)
            Return Input
        End Try
    End Function

    ''' <summary>
    ''' Shared writer settings: two-space indentation and UTF-8. `CloseOutput` closes the underlying
    ''' stream together with the writer, and `CheckCharacters` raises an error on characters that
    ''' XML cannot hold.
    ''' </summary>
    Friend Function WriterSettings() As XmlWriterSettings
        Return New XmlWriterSettings With {
                    .Indent = True,
                    .IndentChars = ("  "),
                    .Encoding = System.Text.Encoding.UTF8,
                    .CloseOutput = True,
                    .CheckCharacters = True
                }
    End Function

    ''' <summary>
    ''' Returns True when no index exists or nothing needed changing, and False only when an
    ''' exception occurs.
    ''' </summary>
    Friend Function ReplaceFolderXml(NewFolder As String) As Boolean
        Dim MailIndexInfo As FileInfo, MailIndexXDoc As XDocument, MailDirectory As String

        MailDirectory = GetDir(NewFolder, True)
        Try
            MailIndexInfo = New FileInfo(MailDirectory & MailToFileXmlMail_File)
            If Not MailIndexInfo.Exists Then Return True

            ' The timestamps are captured before the file is read, so they can be restored after
            ' the rewrite and the index keeps its original times.
            Dim fLastAccessTime = MailIndexInfo.LastAccessTime
            Dim fLastWriteTime = MailIndexInfo.LastWriteTime

            Using fs As FileStream = MailIndexInfo.OpenRead()
                Using gzs As New GZipStream(fs, CompressionMode.Decompress)
                    ' The whole document is loaded into memory, so both streams can close before
                    ' any element is edited.
                    MailIndexXDoc = XDocument.Load(Xml.XmlReader.Create(gzs, New Xml.XmlReaderSettings()))
                End Using
            End Using

            ' Selects the `mi_MsgFile` child of every `MailItem` directly under the root.
            Dim lr = From el In MailIndexXDoc.Root.Elements("MailItem").Elements("mi_MsgFile")
                     Select el
            Dim fChanged As Boolean = False, sChanged As String = ""
            If lr IsNot Nothing Then
                For Each d In lr
                    With d
                        ' Always update the file path in the administration! scenario possibility:
                        ' - ../mailtofile/message.msg > copied to ../mailtofile.bak and table updated
                        ' - User decides to reset mailtofile folder, so file must now be here! (not copied back!)
                        ' - After move table is updated to new folder! (not attached if unchanged, so savefileasxml fails)
                        Dim sOldValue As String = .Value
                        ' Keeps only the file name after the last backslash, so "C:\old\a.msg"
                        ' becomes MailDirectory & "a.msg". A value without a backslash gives -1 +
                        ' 1 = 0 and is kept whole.
                        .Value = MailDirectory & .Value.Substring(.Value.LastIndexOf("\") + 1)
                        sChanged = "Replacing '" & sOldValue & "' with '" & .Value & "'"
                        d.ReplaceWith(d)
                        ' The flag is set for every element found, even when the path is already
                        ' correct, so any index with at least one `mi_MsgFile` entry is rewritten.
                        ' `sChanged` keeps only the last replacement for the log.
                        fChanged = True
                    End With
                Next
            End If
            ' Returns here without writing only when the index has no `mi_MsgFile` entries.
            If Not fChanged Then Return True

            ' The index is marked Hidden, and creating a file over an existing hidden file fails
            ' on Windows. The new index is therefore written under a temporary name, and the old
            ' file is deleted only then and replaced by it.
            Dim fileData As Byte() = XDocToByteArray(MailIndexXDoc)
            Dim TmpInfo As New FileInfo(MailIndexInfo.FullName & ".tmp")

            Using fs As FileStream = TmpInfo.Create()
                Using gzs As New GZipStream(fs, CompressionMode.Compress)
                    gzs.Write(fileData, 0, fileData.Length)
                End Using
            End Using
            MailIndexInfo.Delete()
            TmpInfo.MoveTo(MailIndexInfo.FullName)
            ' The new file is created without the old attributes, so Hidden and Archive are set
            ' again after the move, followed by the saved timestamps.
            MailIndexInfo.Attributes = FileAttributes.Hidden Or FileAttributes.Archive
            MailIndexInfo.LastAccessTime = fLastAccessTime
            MailIndexInfo.LastWriteTime = fLastWriteTime
            Logger.Log("GZ CHANGED! " & sChanged)
            Return True

        Catch ex As Exception
            Logger.Error_("ReplaceFolderXml", ex.Message)
            Return False
        Finally
            MailIndexInfo = Nothing
            MailIndexXDoc = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Serializes the document with default writer settings into memory. The writer is closed
    ''' before reading so that all its output is flushed, and `ms.ToArray` returns the full contents
    ''' regardless of `Position`.
    ''' </summary>
    Private Function XDocToByteArray(XDoc As XDocument) As Byte()
        ' Create empty byteArray
        Dim bytes As Byte()

        ' Create a XMLWriter using the MemoryStream
        Using ms = New MemoryStream()
            Dim w = XmlWriter.Create(ms)

            ' Save the xDocument to the XML writer 
            ' (which is linked to the MemoryStream)
            XDoc.Save(w)
            w.Close()

            ' Reset streamposition
            ms.Position = 0

            ' Create empty byte array of sufficient length
            ReDim bytes(CInt(ms.Length) - 1 + 1)

            ' Read all from the stream to the byte array
            bytes = ms.ToArray()
        End Using

        Return bytes

    End Function
End Module
