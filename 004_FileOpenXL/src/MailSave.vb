' Writes small XML files for a single mail item, for a folder's subdirectories or for a folder's
' date, and can merge a saved mail file into a cumulative legacy file. All writing goes through
' the shared _XmlWriter field. CreateXmlFile opens it with an open root element, AddProperties
' fills it, and SaveFile closes it through CloseXmlWriter before any legacy merge. WriteAllSubdirs
' and WriteFolderDate open, fill and close the writer within one call. Failures return False and
' leave text in ErrorMsg, which most calls clear when they start.
Imports System.IO
Imports System.Xml

Class MailSave
    Private _XmlWriter As XmlWriter
    Private _RootNode As XmlElement = Nothing
    Private _ErrorMsg As String = ""
    Private _Directory As String = ""
    Private _MailFileName As String = ""
    Private _LegacyFileName As String = ""
    ''' <summary>
    ''' Name/value pairs in a fixed order, built only by the list constructor, so this stays Nothing
    ''' after the empty constructor or a failed list constructor.
    ''' </summary>
    Private _PropNames As List(Of Values)
    Private _Legacy As Boolean = False

    ''' <summary>
    ''' Pairs an XML element name with the text AddProperties writes inside that element.
    ''' </summary>
    Private Structure Values
        Sub New(Name As String, Value As String)
            XmlName = Name
            XmlValue = Value
        End Sub
        Property XmlName As String
        Property XmlValue As String
    End Structure

    'empty constructor!
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Maps ValueList positions 0 to 17 to fixed element names, so ValueList(3) becomes mi_Subject.
    ''' A list with fewer than 18 items throws before the assignment completes, which leaves
    ''' _PropNames Nothing and the exception text in _ErrorMsg.
    ''' </summary>
    Friend Sub New(ValueList As List(Of String))
        Try
            _PropNames = New List(Of Values) From {
                New Values("mi_MsgFile", ValueList(0)),
                New Values("mi_MailID", ValueList(1)),
                New Values("mi_Title", ValueList(2)),
                New Values("mi_Subject", ValueList(3)),
                New Values("mi_From", ValueList(4)),
                New Values("mi_To", ValueList(5)),
                New Values("mi_CC", ValueList(6)),
                New Values("mi_BCC", ValueList(7)),
                New Values("mi_MailToFile", ValueList(8)),
                New Values("mi_InOut", ValueList(9)),
                New Values("mi_OutlookVersion", ValueList(10)),
                New Values("mi_WindowsVersion", ValueList(11)),
                New Values("mi_Attachments", ValueList(12)),
                New Values("mi_DBRef", ValueList(13)),
                New Values("mi_Database", ValueList(14)),
                New Values("mi_Body", ValueList(15)),
                New Values("mi_HTMLBody", ValueList(16)),
                New Values("mi_Conversation", ValueList(17))
            }
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' When True, SaveFile merges the closed mail file into the file set through LegacyFileName.
    ''' </summary>
    Friend Property Legacy As Boolean
        Get
            Return _Legacy
        End Get
        Set(value As Boolean)
            _Legacy = value
        End Set
    End Property

    ''' <summary>
    ''' SaveFile reads this path back into a DataSet during a legacy merge.
    ''' </summary>
    Friend WriteOnly Property MailFileName As String
        Set(value As String)
            _MailFileName = value
        End Set
    End Property

    Friend WriteOnly Property LegacyFileName As String
        Set(value As String)
            _LegacyFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Deletes any existing file at FullName and writes the declaration and header comments. It
    ''' leaves the MailItem root open for AddProperties, and SaveFile must close it. On an exception
    ''' the writer is closed with KeepErrorMsg True, so the CreateXmlFile message survives.
    ''' </summary>
    Friend Function CreateXmlFile(FullName As String) As Boolean

        Dim Fl As New FileInfo(FullName)
        ClearErrorMsg()
        Try
            ' A missing parent folder returns False before anything is deleted or written.
            If Not (IO.Directory.Exists(Fl.DirectoryName)) Then
                _ErrorMsg = "Directory not found: '" & Fl.DirectoryName & "'"
                Return False
            End If

            If File.Exists(Fl.FullName) Then
                File.Delete(Fl.FullName)
            End If

            _XmlWriter = XmlWriter.Create(Fl.FullName, XmlLibrary.WriterSettings)
            ' True writes standalone="yes" in the XML declaration.
            _XmlWriter.WriteStartDocument(True)
            _XmlWriter.WriteComment("MailToFile Single Email Data")
            _XmlWriter.WriteComment("----------------------------")
            _XmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
            _XmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
            _XmlWriter.WriteComment("Or check www.vendor.example and send an email to helpdesk@vendor.example.")
            _XmlWriter.WriteStartElement("MailItem")
            Return True

        Catch ex As Exception
            _ErrorMsg = "CreateXmlFile: " & ex.Message
            CloseXmlWriter(True)
            Return False
        Finally
            Fl = Nothing
        End Try
    End Function

    Friend Function AddProperties(MsgName As String, PropertyList As List(Of String)) As Boolean

        ' The count must match the 18 pairs from the constructor; passing 17 items gives "(17
        ' instead of 18)".
        If Not (PropertyList.Count = _PropNames.Count) Then
            _ErrorMsg = "Property list has incorrect number of items (" & PropertyList.Count.ToString &
                " instead of " & _PropNames.Count.ToString & ")"

            Return False
        End If
        ' The writer is Nothing until CreateXmlFile succeeds, and again after SaveFile or
        ' CloseXmlWriter.
        If (_XmlWriter Is Nothing) Then
            _ErrorMsg = "Xml file not yet created. Call 'CreateXmlFile' first!"
            Return False

        End If

        ClearErrorMsg()
        Try
            ' Writes one element per stored pair in constructor order, so mi_MsgFile comes first
            ' and mi_Conversation last.
            For i = 0 To _PropNames.Count - 1
                _XmlWriter.WriteElementString(_PropNames(i).XmlName, _PropNames(i).XmlValue)
            Next
            Return True
        Catch ex As Exception
            _ErrorMsg = "AddProperties: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores the resolved folder in _Directory, which the Directory property exposes. File names
    ''' below are appended to it by plain concatenation.
    ''' </summary>
    Friend Function WriteAllSubdirs(DirName As String, Optional DirList As String = "") As Boolean

        _Directory = Library.GetDir(DirName, True)
        ClearErrorMsg()
        Try

            If Not (IO.Directory.Exists(_Directory)) Then
                _ErrorMsg = "Directory not found: '" & _Directory & "'"
                Return False
            End If

            ' The list is written under the temporary name and moved to the final name only after
            ' the writer closes, so the .m2fxml name appears only after writing.
            Dim FileName As String = _Directory & "Subdirs.m2fxml"
            Dim TempName As String = _Directory & "Subdirs.m2ftmp"

            If File.Exists(FileName) Then
                File.Delete(FileName)
            End If
            If File.Exists(TempName) Then
                File.Delete(TempName)
            End If

            _XmlWriter = XmlWriter.Create(TempName, XmlLibrary.WriterSettings)
            _XmlWriter.WriteStartDocument(True)
            _XmlWriter.WriteComment("MailToFile Subdir Data")
            _XmlWriter.WriteComment("----------------------")
            _XmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
            _XmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
            _XmlWriter.WriteComment("Or check www.vendor.example and send an email to helpdesk@vendor.example.")
            _XmlWriter.WriteStartElement("Subdirs")

            'if no dirlist specified, directly read all subdirs
            If DirList = "" Then

                ' Reads the top level only. Substring removes the folder prefix, so with
                ' _Directory "C:\Mail\" the path "C:\Mail\Inbox" is written as "Inbox".
                For Each f In IO.Directory.GetDirectories(_Directory, "*.*", SearchOption.TopDirectoryOnly)
                    f = f.Substring(_Directory.Length)
                    _XmlWriter.WriteElementString("Subdir", f)
                Next
            Else
                ' DirList is pipe-separated: "A|B" gives two Subdir elements, and "A||B" adds an
                ' empty one between them.
                For Each f In DirList.Split("|"c)
                    _XmlWriter.WriteElementString("Subdir", f)
                Next

            End If

            ' CloseXmlWriter ends the Subdirs root and the document before the file is moved.
            Dim Result As Boolean = CloseXmlWriter()
            ' File.Move throws if the destination exists, so the final name is removed again just
            ' before the move.
            If (File.Exists(FileName)) Then
                File.Delete(FileName)
            End If

            File.Move(TempName, FileName)
            Return Result

        Catch ex As Exception
            _ErrorMsg = "WriteAllSubdirs: " & ex.Message
            CloseXmlWriter()
            Return False
        Finally
            ' Dropping the writer here means a following AddProperties or SaveFile sees Nothing
            ' and fails with its own message.
            _XmlWriter = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Follows the same temporary-then-move pattern as WriteAllSubdirs. DirDate is written
    ''' unchanged as the text of a DateTime element under the Folder root.
    ''' </summary>
    Friend Function WriteFolderDate(DirName As String, DirDate As String) As Boolean

        _Directory = Library.GetDir(DirName, True)
        ClearErrorMsg()
        Try
            If Not (IO.Directory.Exists(_Directory)) Then
                _ErrorMsg = "Directory not found: '" & _Directory & "'"
                Return False
            End If

            Dim TempName As String = _Directory & "Dirdate.m2ftmp"
            Dim FileName As String = _Directory & "Dirdate.m2fxml"

            If File.Exists(TempName) Then
                File.Delete(TempName)
            End If
            If File.Exists(FileName) Then
                File.Delete(FileName)
            End If

            _XmlWriter = XmlWriter.Create(TempName, XmlLibrary.WriterSettings)
            _XmlWriter.WriteStartDocument(True)
            _XmlWriter.WriteComment("MailToFile Folder Date and Time")
            _XmlWriter.WriteComment("-------------------------------")
            _XmlWriter.WriteComment("This file should have been processed by the MailToFile Service Software.")
            _XmlWriter.WriteComment("Please contact your helpdesk or ICT desk immediately!")
            _XmlWriter.WriteComment("Or check www.vendor.example and send an email to helpdesk@vendor.example.")
            _XmlWriter.WriteStartElement("Folder")
            _XmlWriter.WriteElementString("DateTime", DirDate)
            Dim Result As Boolean = CloseXmlWriter()
            File.Move(TempName, FileName)
            Return Result

        Catch ex As Exception
            _ErrorMsg = "WriteFolderDate: " & ex.Message
            CloseXmlWriter()
            Return False
        Finally
            _XmlWriter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Closes the writer opened by CreateXmlFile. When Legacy is set, it then merges the mail file
    ''' at _MailFileName into the legacy file.
    ''' </summary>
    Friend Function SaveFile() As Boolean

        If (_XmlWriter Is Nothing) Then
            _ErrorMsg = "XmlWriter Is Nothing!"
            Return False
        End If

        ClearErrorMsg()
        Try
            Dim Result As Boolean = CloseXmlWriter()
            ' On failure CloseXmlWriter has already set its own message, so the result reads like
            ' "CloseXmlWriter: <reason>, SaveFile returns False."
            If Not (Result) Then
                _ErrorMsg &= ", SaveFile returns False."
                If (_Legacy) Then
                    _ErrorMsg &= " Mail not added to legacy.m2ftmp!"
                End If
                Return False
            End If

            If (_Legacy And Result) Then
                Dim DataSetLegacy As New DataSet
                Dim DataSetLatest As New DataSet
                'check legacy file exists
                If Not (IO.File.Exists(_LegacyFileName)) Then
                    Dim xw As XmlWriter = XmlWriter.Create(_LegacyFileName, XmlLibrary.WriterSettings)
                    xw.WriteStartDocument(True)
                    xw.WriteComment("MailToFile Mail Data - (C) " & Year(Now).ToString & " Sample Vendor bv, Sampletown, The Netherlands")
                    xw.WriteComment("---------------------------------------------------------------------------------")
                    xw.WriteStartElement("MailItems")
                    xw.WriteEndElement()
                    xw.WriteEndDocument()
                    xw.Flush()
                    xw.Close()
                End If

                ' Both files are loaded as DataSets, and the latest mail's rows are merged into
                ' the legacy tables with preserveChanges True. The old legacy file is then deleted
                ' and rewritten from the merged DataSet.
                DataSetLegacy.ReadXml(_LegacyFileName)
                DataSetLatest.ReadXml(_MailFileName)
                DataSetLegacy.Merge(DataSetLatest, True)
                IO.File.Delete(_LegacyFileName)
                DataSetLegacy.WriteXml(_LegacyFileName)
                DataSetLatest = Nothing
            End If
            Return Result

        Catch ex As Exception
            _ErrorMsg = "SaveFile: " & ex.Message
            Return False
        Finally
            ' The writer is always released, so a second SaveFile call returns False with
            ' "XmlWriter Is Nothing!".
            _XmlWriter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A writer that is already Nothing returns True, so repeated calls succeed. After an exception
    ''' it still tries a bare Close and ignores any error from it. KeepErrorMsg keeps the caller's
    ''' message instead of overwriting it.
    ''' </summary>
    Friend Function CloseXmlWriter(Optional KeepErrorMsg As Boolean = False) As Boolean
        Try
            If Not (KeepErrorMsg) Then ClearErrorMsg()
            If _XmlWriter Is Nothing Then
                Return True
            End If

            ' Only the root is ended explicitly; WriteEndDocument closes any elements still left
            ' open.
            _XmlWriter.WriteEndElement()
            _XmlWriter.WriteEndDocument()
            _XmlWriter.Flush()
            _XmlWriter.Close()
            Return True
        Catch ex As Exception
            If Not KeepErrorMsg Then _ErrorMsg = "CloseXmlWriter: " & ex.Message
            Try
                If _XmlWriter IsNot Nothing Then _XmlWriter.Close()
            Catch
            End Try
            Return False
        Finally
            _XmlWriter = Nothing
        End Try

    End Function

    Friend ReadOnly Property ErrorMsg As String
        Get
            Return _ErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Holds the last folder resolved by WriteAllSubdirs or WriteFolderDate, even when that call
    ''' then failed.
    ''' </summary>
    Friend ReadOnly Property Directory As String
        Get
            Return _Directory
        End Get
    End Property

    Private Sub ClearErrorMsg()
        _ErrorMsg = ""
    End Sub
End Class
