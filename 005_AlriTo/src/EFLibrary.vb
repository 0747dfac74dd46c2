' Provides helpers for checking whether a file exists, for reading and writing small XML files,
' and for turning a mapped drive path into a network share path. FileFound runs three existence
' checks in a fixed order, stops at the first that succeeds, and passes back a trail of what it
' tried through Flow. LoadCompressedXml reads a gzip-compressed XML file into a DataSet.
' CreateDBXml writes one mail record using the shared WriterSettings. GetUNC looks up the share
' for a drive letter in the current user's registry, while GetUNCPath asks mpr.dll for it.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports Microsoft.Win32

Module EFLibrary

#Region "   Constants"
    Private Const ALTERNATE As Integer = 14
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' Names of the gzip-compressed XML files that LoadCompressedXml can read.
    ''' </summary>
    Public Const M2F_IndexDirFile As String = "mailtofiledir.xml.gz"
    Public Const M2F_IndexFile As String = "mailtofileindex.xml.gz"
#End Region

#Region "XML Configuration"
    ''' <summary>
    ''' Returns zero on success and fills buf with the share of a mapped drive; buflen is passed in
    ''' as the buffer size in characters.
    ''' </summary>
    <DllImport("mpr.dll", EntryPoint:="WNetGetConnection")> _
    Private Function WNetGetConnection(ByVal drive As String, _
                                       ByVal buf As StringBuilder, _
                                       ByRef buflen As Integer) As Int32
    End Function

    ''' <summary>
    ''' Holds an XML element name together with its text value.
    ''' </summary>
    Friend Structure Values
        Dim XmlName As String
        Dim XmlValue As String
        Public Sub New(Name As String, Value As String)
            XmlName = Name
            XmlValue = Value
        End Sub
    End Structure
#End Region

    ''' <summary>
    ''' Sequential Unicode layout matching the native find-data record; the fixed name buffers of
    ''' 260 and 14 characters match MAX_PATH and ALTERNATE.
    ''' </summary>
    <Serializable(), _
     StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure WIN32_FIND_DATA
        Public dwFileAttributes As FileAttributes
        Public ftCreationTime As System.Runtime.InteropServices.ComTypes.FILETIME
        Public ftLastAccessTime As System.Runtime.InteropServices.ComTypes.FILETIME
        Public ftLastWriteTime As System.Runtime.InteropServices.ComTypes.FILETIME
        Public nFileSizeHigh As Integer
        Public nFileSizeLow As Integer
        Public dwReserved0 As Integer
        Public dwReserved1 As Integer

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public cFileName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> _
        Public cAlternate As String
    End Structure
#Region "FileFound"
    ''' <summary>
    ''' Tries File.Exists, then Dir, then the VB FileSystem check. Because Finally runs even after a
    ''' Return, Flow is always overwritten with the trail, for example "FFExists NO;FFDir YES;" when
    ''' the second check finds the file.
    ''' </summary>
    Friend Function FileFound(FullName As String, Optional ByRef Flow As String = "") As Boolean
        Dim flwout As String = ""
        Try
            LogMethod("FileFound", True)
            Dim ff As String = FullName
            If FileFoundExists(ff) Then
                flwout = flwout & "FFExists YES;"
                Return True
            Else
                flwout = flwout & "FFExists NO;"
            End If
            If FileFoundDir(ff) Then
                flwout = flwout & "FFDir YES;"
                Return True
            Else
                flwout = flwout & "FFDir NO;"
            End If
            If FileFoundVB(ff) Then
                flwout = flwout & "FFVB YES;"
                Return True
            Else
                flwout = flwout & "FFVB NO;"
            End If

            flwout = flwout & "NIET gevonden met 3 findfile functies;"
            Return False
        Catch ex As Exception
            flwout = flwout & "Error in FileFound: " & ex.Message & ";"
            ' The incoming Flow is tested before Finally replaces it, so an exception is logged
            ' only when the caller passed an empty Flow.
            If Flow = "" Then
                LogError(ex.Message, "")
            End If
            Return False
        Finally
            Flow = flwout
            LogMethod("FileFound (" & flwout & ")", False)
        End Try
    End Function
    Friend Function FileFoundExists(FullName As String) As Boolean
        Try
            Return IO.File.Exists(FullName)
        Catch ex As Exception
            Return False
        End Try
    End Function
    Friend Function FileFoundVB(FullName As String) As Boolean
        Try
            Return Microsoft.VisualBasic.FileIO.FileSystem.FileExists(FullName)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Treats FullName as a directory and returns True only when it holds exactly one file; zero or
    ''' several files, or a bad path, give False.
    ''' </summary>
    Friend Function FileFoundGetFiles(FullName As String) As Boolean
        Try
            Dim files As String() = IO.Directory.GetFiles(FullName)
            If files.Length = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function FileFoundDir(FullName As String) As Boolean
        Try
            ' Dir returns the first matching name or an empty string, so wildcards in FullName
            ' also count as found.
            Dim foundFile As String = Dir(FullName, FileAttribute.Normal)
            If foundFile <> "" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function RemoveNulls(ByRef OriginalString As String) As String
        ' Used to strip off trailing null characters from
        ' fixed-length strings returned from Win32_Function_Calls.
        Dim nLoc As Integer

        ' Locate the first example of the "null" character.
        nLoc = InStr(OriginalString, Chr(0))

        ' If found then return the string to the left of
        ' the null character; otherwise you've been passed
        ' a regular string.
        If nLoc > 0 Then
            RemoveNulls = Left$(OriginalString, (nLoc - 1))
        Else
            RemoveNulls = OriginalString
        End If
    End Function
#End Region

    ''' <summary>
    ''' CloseOutput is True, so closing a writer built from these settings also closes the file it
    ''' writes to.
    ''' </summary>
    Friend Function WriterSettings() As XmlWriterSettings
        WriterSettings = New XmlWriterSettings
        With WriterSettings
            .Indent = True
            .IndentChars = "  "
            .Encoding = System.Text.Encoding.UTF8
            .CloseOutput = True
            .CheckCharacters = True
        End With

    End Function

    ''' <summary>
    ''' Infers the schema from the decompressed XML itself. On any failure ErrMsg receives the
    ''' message and Nothing is returned.
    ''' </summary>
    Friend Function LoadCompressedXml(XmlFile As String, Optional ByRef ErrMsg As String = "") As System.Data.DataSet
        Dim ds As DataSet
        Try
            Dim xmlFI As New FileInfo(XmlFile)
            ds = New DataSet
            'Data Reading
            Using currFileStream As FileStream = xmlFI.OpenRead
                Using DecompressStream As System.IO.Compression.GZipStream = New System.IO.Compression.GZipStream(currFileStream, System.IO.Compression.CompressionMode.Decompress)
                    ds.ReadXml(DecompressStream, XmlReadMode.InferSchema)
                End Using
            End Using
            ' The Finally clause clears only the local variable. The value already chosen for
            ' Return is still handed to the caller.
            Return ds
        Catch ex As Exception
            ErrMsg = ex.Message
            Return Nothing
        Finally
            ds = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes a single MailItemDB element with the ID, title and direction; mi_DBRef and mi_MsgFile
    ''' are written empty. Returns False if the file cannot be created or written.
    ''' </summary>
    Friend Function CreateDBXml(FullName As String,
                                MailID As String, Title As String, InOut As String) As Boolean
        Dim xmlWrt As XmlWriter = Nothing
        Try
            xmlWrt = XmlWriter.Create(FullName, EFLibrary.WriterSettings)
            With xmlWrt
                ' True marks the document as standalone in the XML declaration.
                .WriteStartDocument(True)
                .WriteComment("MailToFile MailDB Data - (C) " & Year(Now).ToString &
                              " Example Company, Example City")
                .WriteComment("-----------------------------------------------------------------------------------")
                .WriteStartElement("MailItemDB")
                .WriteElementString("mi_MailID", MailID)
                .WriteElementString("mi_Title", Title)
                .WriteElementString("mi_InOut", InOut)
                .WriteElementString("mi_DBRef", "")
                .WriteElementString("mi_MsgFile", "")
                .WriteEndElement()
                .WriteEndDocument()
                .Flush()
                .Close()
            End With
            Return True
        Catch ex As Exception
            ' Closes a half-written file after an error, and ignores any failure from that close
            ' so that the function still returns False.
            If xmlWrt IsNot Nothing Then
                Try
                    xmlWrt.Close()
                Catch
                End Try
                xmlWrt = Nothing
            End If
            Return False
        Finally
            xmlWrt = Nothing
        End Try
    End Function
    ''' <summary>
    ''' UNC paths, paths of two characters or fewer, and paths without a drive prefix are returned
    ''' unchanged. For a path like "h:\docs\a.msg" the value "RemotePath" is read under HKCU
    ''' "Network\H"; when no value is found strPath is returned.
    ''' </summary>
    Friend Function GetUNC(ByVal strPath As String) As String

        Dim strLeft2 As String
        Dim strBuilder As String
        Dim strHive As String

        Try
            If strPath = "" Then Return ""

            If strPath.Length > 2 Then
                strLeft2 = strPath.Substring(0, 2)
                If strLeft2 = "\\" Then
                    GetUNC = strPath
                    Exit Function
                End If
            Else
                GetUNC = strPath
                Exit Function
            End If

            ' Index 1 must start ":\", so a relative path such as "docs\a.msg" is returned as it
            ' is.
            If (strPath.Length > 2 AndAlso strPath.Substring(1, 2) <> ":\") Then
                GetUNC = strPath
                Exit Function
            End If

            strLeft2 = strPath.Substring(0, 1)
            strLeft2 = strLeft2.ToUpper
            strBuilder = strLeft2
            strHive = "Network\" & strBuilder

            ' The rest of strPath is appended to the stored value.
            Dim strRemote As String = CStr(GetRegistryValue(RegistryHive.CurrentUser, strHive, "RemotePath", "", RegistryValueKind.Unknown))
            If strRemote = "" Then
                GetUNC = strPath
            Else
                ' With a stored value of "\\srv\share", the path "h:\docs\a.msg" becomes
                ' "\\srv\share\docs\a.msg", because Substring(2) keeps everything after "h:".
                GetUNC = strRemote & strPath.Substring(2)
            End If

        Catch ex As Exception
            ' On any exception the input path is returned unchanged, so callers always get a
            ' usable path.
            LogError(ex.Message, "GetUNC [strPath=" & strPath & "]")
            GetUNC = strPath
        End Try

    End Function
    Friend Function GetUNCPath(FullPathName As String) As String
        Try
            Dim Apath As String = FullPathName
            If Apath = "" Then
                Return ""
            End If
            ' Takes the text up to and including the first colon, so "h:\docs" gives "h:". Without
            ' a colon IndexOf returns -1, Substring(0, 0) gives an empty string, and the path is
            ' returned unchanged.
            Dim driveName As String = Apath.Substring(0, Apath.IndexOf(":") + 1)
            If driveName = "" Then
                Return FullPathName
            End If
            Dim drive As DriveInfo = New DriveInfo(driveName)
            ' Paths on local, removable or other non-network drives come back unchanged; only
            ' network drives are resolved.
            If drive.DriveType = DriveType.Network Then
                ' The buffer size is passed as the capacity of the StringBuilder, 259 characters.
                Dim sb As StringBuilder = New StringBuilder(259)
                Dim size As Integer = sb.Capacity

                Dim [error] As Integer = WNetGetConnection(driveName, sb, size)


                ' Zero means success. The buffer then holds the share of the drive only, so the
                ' rest of the path is appended.
                If [error] = 0 Then
                    Dim DriveRootFolder As String = sb.ToString()
                    Return DriveRootFolder & Apath.Substring(driveName.Length)
                Else
                    LogError("Failed with error :" & [error] & ". Returning original path", "GetUNCPath")
                    Return FullPathName
                End If
            End If
            Return FullPathName
        Catch ex As Exception
            LogError(ex.Message, "GetUNCPath")
            Return FullPathName
        End Try

    End Function
End Module
