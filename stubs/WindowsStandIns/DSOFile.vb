' Stand-in for the DSOFile component (DSOFile.OleDocumentProperties), which can't be had here. It
' reads and writes the document properties stored inside an OLE compound file (such as a .msg):
' the summary properties (Title, Subject, Author, Comments) in the "\005SummaryInformation"
' stream and the custom properties in the user-defined section of the
' "\005DocumentSummaryInformation" stream, in the OLE property set format. OpenMcdf opens the
' compound file; what is saved stays in the file itself.
Imports System.Runtime.InteropServices
Imports System.Text
Imports OpenMcdf

Namespace DSOFile
    Public Enum dsoFileOpenOptions
        dsoOptionDefault = 0
        dsoOptionOnlyOpenOLEFiles = 1
        dsoOptionOpenReadOnlyIfNoWriteAccess = 2
        dsoOptionDontAutoCreate = 4
        dsoOptionUseMBCStringsForNewSets = 8
    End Enum

    <ProgId("DSOFile.OleDocumentProperties")>
    Public Class OleDocumentProperties
        Private m_FileName As String = ""
        Private m_ReadOnly As Boolean
        Private m_Summary As SummaryProperties
        Private m_Custom As CustomProperties

        ''' <summary>Reads the property sets of a compound file; what isn't there reads as empty.</summary>
        Public Sub Open(ByVal sFileName As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal Options As dsoFileOpenOptions = dsoFileOpenOptions.dsoOptionDefault)
            ' Options is never read, and the file is read in full and closed before Open returns,
            ' so Save has to open it again. DSOFile holds the document open until Close and acts
            ' on the options it is given.
            Close()
            If Not File.Exists(sFileName) Then Throw New FileNotFoundException("The file does not exist.", sFileName)
            Dim Summary As New Dictionary(Of Integer, Object), Custom As New List(Of KeyValuePair(Of String, Object))
            ' Only OLE compound files open here, as if dsoOptionOnlyOpenOLEFiles were always set.
            ' Without that option, DSOFile also opens other files on NTFS and keeps their
            ' properties in the file system.
            Using Root As RootStorage = RootStorage.OpenRead(sFileName)
                Dim S As CfbStream = Nothing
                If Root.TryOpenStream(ChrW(5) & "SummaryInformation", S) Then
                    Using S
                        Dim Sections = PropertySetFormat.Read(S)
                        If Sections.Count > 0 Then Summary = Sections(0).Values
                    End Using
                End If
                If Root.TryOpenStream(ChrW(5) & "DocumentSummaryInformation", S) Then
                    Using S
                        Dim Sections = PropertySetFormat.Read(S)
                        Dim UserDefined = Sections.FirstOrDefault(Function(x) x.FormatId = PropertySetFormat.UserDefinedId)
                        If UserDefined IsNot Nothing Then
                            For Each Pair In UserDefined.Values.OrderBy(Function(p) p.Key)
                                Dim Name As String = Nothing
                                If Pair.Key > 1 AndAlso UserDefined.Names.TryGetValue(Pair.Key, Name) Then Custom.Add(New KeyValuePair(Of String, Object)(Name, Pair.Value))
                            Next
                        End If
                    End Using
                End If
            End Using
            m_FileName = sFileName
            m_ReadOnly = [ReadOnly]
            m_Summary = New SummaryProperties(Summary)
            m_Custom = New CustomProperties(Custom)
        End Sub

        Public Sub Close(Optional ByVal SaveBeforeClose As Boolean = False)
            If SaveBeforeClose AndAlso IsDirty Then Save()
            m_FileName = ""
            m_Summary = Nothing
            m_Custom = Nothing
        End Sub

        ''' <summary>Writes both property set streams back into the open file.</summary>
        Public Sub Save()
            If m_FileName = "" Then Throw New InvalidOperationException("No document is open.")
            If m_ReadOnly Then Throw New UnauthorizedAccessException("The document was opened read-only.")
            Dim SummarySet As New PropertySetFormat.Section(PropertySetFormat.SummaryId)
            For Each Pair In m_Summary.Values
                SummarySet.Values(Pair.Key) = Pair.Value
            Next
            ' The first section of DocumentSummaryInformation is written empty, and Open never
            ' read it. So values that the stream held there, such as Company or Manager, are gone
            ' after Save, while DSOFile leaves them in place.
            Dim DocSet As New PropertySetFormat.Section(PropertySetFormat.DocSummaryId)
            Dim UserSet As New PropertySetFormat.Section(PropertySetFormat.UserDefinedId)
            Dim Id As Integer = 2
            For Each Prop As CustomProperty In m_Custom
                UserSet.Names(Id) = Prop.Name
                UserSet.Values(Id) = Prop.Value
                Id += 1
            Next
            Using Root As RootStorage = RootStorage.Open(m_FileName, FileMode.Open, FileAccess.ReadWrite)
                WriteStream(Root, ChrW(5) & "SummaryInformation", PropertySetFormat.Write({SummarySet}))
                WriteStream(Root, ChrW(5) & "DocumentSummaryInformation", PropertySetFormat.Write({DocSet, UserSet}))
            End Using
            m_Summary.IsDirty = False
            m_Custom.IsDirty = False
        End Sub

        Private Shared Sub WriteStream(ByVal Root As RootStorage, ByVal Name As String, ByVal Data() As Byte)
            If Root.ContainsEntry(Name) Then Root.Delete(Name)
            Using S As CfbStream = Root.CreateStream(Name)
                S.Write(Data, 0, Data.Length)
            End Using
        End Sub

        Public ReadOnly Property IsDirty As Boolean
            Get
                Return m_Summary IsNot Nothing AndAlso (m_Summary.IsDirty OrElse m_Custom.IsDirty)
            End Get
        End Property

        Public ReadOnly Property SummaryProperties As SummaryProperties
            Get
                Return m_Summary
            End Get
        End Property

        Public ReadOnly Property CustomProperties As CustomProperties
            Get
                Return m_Custom
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(m_FileName.Replace("\"c, "/"c))
            End Get
        End Property
    End Class

    Public Class SummaryProperties
        Private Const PidTitle As Integer = 2, PidSubject As Integer = 3, PidAuthor As Integer = 4, PidComments As Integer = 6
        Friend ReadOnly Values As Dictionary(Of Integer, Object)
        Friend IsDirty As Boolean

        Public Sub New()
            Me.New(New Dictionary(Of Integer, Object))
        End Sub
        Friend Sub New(ByVal Values As Dictionary(Of Integer, Object))
            Me.Values = Values
        End Sub

        Private Function GetText(ByVal Pid As Integer) As String
            Dim Value As Object = Nothing
            If Values.TryGetValue(Pid, Value) AndAlso Value IsNot Nothing Then Return Value.ToString
            Return ""
        End Function
        Private Sub SetText(ByVal Pid As Integer, ByVal Value As String)
            Values(Pid) = If(Value, "")
            IsDirty = True
        End Sub

        Public Property Title As String
            Get
                Return GetText(PidTitle)
            End Get
            Set(value As String)
                SetText(PidTitle, value)
            End Set
        End Property
        Public Property Subject As String
            Get
                Return GetText(PidSubject)
            End Get
            Set(value As String)
                SetText(PidSubject, value)
            End Set
        End Property
        Public Property Author As String
            Get
                Return GetText(PidAuthor)
            End Get
            Set(value As String)
                SetText(PidAuthor, value)
            End Set
        End Property
        Public Property Comments As String
            Get
                Return GetText(PidComments)
            End Get
            Set(value As String)
                SetText(PidComments, value)
            End Set
        End Property
    End Class

    Public Class CustomProperties
        Implements System.Collections.IEnumerable
        Private ReadOnly m_List As New List(Of CustomProperty)
        Friend IsDirty As Boolean

        Public Sub New()
        End Sub
        Friend Sub New(ByVal Props As IEnumerable(Of KeyValuePair(Of String, Object)))
            For Each Pair In Props
                m_List.Add(New CustomProperty(Me, Pair.Key, Pair.Value))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Function Add(ByVal sPropName As String, ByRef Value As Object) As CustomProperty
            If m_List.Any(Function(p) String.Equals(p.Name, sPropName, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("A property of that name already exists.", NameOf(sPropName))
            Dim Prop As New CustomProperty(Me, sPropName, Value)
            m_List.Add(Prop)
            IsDirty = True
            Return Prop
        End Function

        ''' <summary>By position (a number) or by name; an unknown name throws.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CustomProperty
            Get
                If TypeOf Index Is String Then
                    Dim Found As CustomProperty = m_List.FirstOrDefault(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If Found Is Nothing Then Throw New ArgumentException("The property '" & CStr(Index) & "' does not exist.")
                    Return Found
                End If
                Return m_List(CInt(Index))
            End Get
        End Property

        Friend Sub Remove(ByVal Prop As CustomProperty)
            m_List.Remove(Prop)
            IsDirty = True
        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return m_List.ToList().GetEnumerator()
        End Function
    End Class

    <System.Reflection.DefaultMember("Value")>
    Public Class CustomProperty
        Private ReadOnly m_Owner As CustomProperties
        Private m_Value As Object
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal Owner As CustomProperties, ByVal Name As String, ByVal Value As Object)
            m_Owner = Owner
            Me.Name = Name
            m_Value = Value
        End Sub

        Public Property Value As Object
            Get
                Return m_Value
            End Get
            Set(value As Object)
                m_Value = value
                m_Owner.IsDirty = True
            End Set
        End Property

        Public Sub Remove()
            m_Owner.Remove(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The OLE property set stream format: a header naming its sections, and per section the
    ''' property ids with typed values (strings, numbers, booleans, dates) and, in the user-defined
    ''' section, the dictionary of property names. Strings are written in UTF-8 (code page 65001).
    ''' </summary>
    Friend Module PropertySetFormat
        Friend ReadOnly SummaryId As New Guid("F29F85E0-4FF9-1068-AB91-08002B27B3D9")
        Friend ReadOnly DocSummaryId As New Guid("D5CDD502-2E9C-101B-9397-08002B2CF9AE")
        Friend ReadOnly UserDefinedId As New Guid("D5CDD505-2E9C-101B-9397-08002B2CF9AE")
        Private Const VT_I2 As Integer = 2, VT_I4 As Integer = 3, VT_R8 As Integer = 5, VT_BOOL As Integer = 11
        Private Const VT_LPSTR As Integer = 30, VT_LPWSTR As Integer = 31, VT_FILETIME As Integer = 64
        Private Const PidDictionary As Integer = 0, PidCodePage As Integer = 1, Utf8CodePage As Integer = 65001

        Friend Class Section
            Friend ReadOnly FormatId As Guid
            Friend ReadOnly Values As New Dictionary(Of Integer, Object)
            Friend ReadOnly Names As New Dictionary(Of Integer, String)
            Friend Sub New(ByVal FormatId As Guid)
                Me.FormatId = FormatId
            End Sub
        End Class

        Friend Function Read(ByVal Input As Stream) As List(Of Section)
            Dim Data() As Byte
            Using M As New MemoryStream
                Input.CopyTo(M)
                Data = M.ToArray()
            End Using
            Dim Sections As New List(Of Section)
            If Data.Length < 28 OrElse BitConverter.ToUInt16(Data, 0) <> &HFFFE Then Return Sections
            Dim Count As Integer = BitConverter.ToInt32(Data, 24)
            For i As Integer = 0 To Count - 1
                Dim Entry As Integer = 28 + i * 20
                Dim Sec As New Section(New Guid(Data.Skip(Entry).Take(16).ToArray()))
                ReadSection(Data, BitConverter.ToInt32(Data, Entry + 16), Sec)
                Sections.Add(Sec)
            Next
            Return Sections
        End Function

        Private Sub ReadSection(ByVal Data() As Byte, ByVal Start As Integer, ByVal Sec As Section)
            Dim Count As Integer = BitConverter.ToInt32(Data, Start + 4)
            Dim Offsets As New Dictionary(Of Integer, Integer)
            For i As Integer = 0 To Count - 1
                Offsets(BitConverter.ToInt32(Data, Start + 8 + i * 8)) = Start + BitConverter.ToInt32(Data, Start + 12 + i * 8)
            Next
            Dim CodePage As Integer = 1252
            If Offsets.ContainsKey(PidCodePage) Then CodePage = BitConverter.ToUInt16(Data, Offsets(PidCodePage) + 4)
            Dim Enc As Encoding = If(CodePage = 1200, Encoding.Unicode, If(CodePage = Utf8CodePage, Encoding.UTF8, Encoding.GetEncoding(CodePage)))
            For Each Pair In Offsets
                If Pair.Key = PidDictionary Then
                    Dim Pos As Integer = Pair.Value
                    Dim Entries As Integer = BitConverter.ToInt32(Data, Pos) : Pos += 4
                    For e As Integer = 1 To Entries
                        Dim Id As Integer = BitConverter.ToInt32(Data, Pos)
                        Dim Length As Integer = BitConverter.ToInt32(Data, Pos + 4)
                        Dim Bytes As Integer = If(CodePage = 1200, Length * 2, Length)
                        Sec.Names(Id) = Enc.GetString(Data, Pos + 8, Bytes).TrimEnd(ChrW(0))
                        Pos += 8 + Bytes
                        If CodePage = 1200 Then Pos += (4 - Bytes Mod 4) Mod 4
                    Next
                ElseIf Pair.Key <> PidCodePage Then
                    Dim Value As Object = ReadValue(Data, Pair.Value, Enc)
                    If Value IsNot Nothing Then Sec.Values(Pair.Key) = Value
                End If
            Next
        End Sub

        Private Function ReadValue(ByVal Data() As Byte, ByVal Pos As Integer, ByVal Enc As Encoding) As Object
            Select Case BitConverter.ToUInt16(Data, Pos)
                Case VT_I2 : Return CInt(BitConverter.ToInt16(Data, Pos + 4))
                Case VT_I4 : Return BitConverter.ToInt32(Data, Pos + 4)
                Case VT_R8 : Return BitConverter.ToDouble(Data, Pos + 4)
                Case VT_BOOL : Return BitConverter.ToInt16(Data, Pos + 4) <> 0
                Case VT_FILETIME : Return DateTime.FromFileTime(BitConverter.ToInt64(Data, Pos + 4))
                Case VT_LPSTR : Return Enc.GetString(Data, Pos + 8, BitConverter.ToInt32(Data, Pos + 4)).TrimEnd(ChrW(0))
                Case VT_LPWSTR : Return Encoding.Unicode.GetString(Data, Pos + 8, BitConverter.ToInt32(Data, Pos + 4) * 2).TrimEnd(ChrW(0))
            End Select
            ' Values of any other type, such as a VT_CF thumbnail or a vector, come back as
            ' Nothing and are left out of the section. A later Save therefore writes the summary
            ' stream without them, where DSOFile keeps the properties it does not change.
            Return Nothing
        End Function

        Friend Function Write(ByVal Sections() As Section) As Byte()
            Dim Bodies As List(Of Byte()) = Sections.Select(Function(s) WriteSection(s)).ToList()
            Using M As New MemoryStream, W As New BinaryWriter(M)
                W.Write(CUShort(&HFFFE)) : W.Write(CUShort(0)) : W.Write(&H20006) : W.Write(Guid.Empty.ToByteArray())
                W.Write(Sections.Length)
                Dim Offset As Integer = 28 + 20 * Sections.Length
                For i As Integer = 0 To Sections.Length - 1
                    W.Write(Sections(i).FormatId.ToByteArray()) : W.Write(Offset)
                    Offset += Bodies(i).Length
                Next
                For Each Body In Bodies
                    W.Write(Body)
                Next
                Return M.ToArray()
            End Using
        End Function

        Private Function WriteSection(ByVal Sec As Section) As Byte()
            Dim Parts As New List(Of KeyValuePair(Of Integer, Byte()))
            ' Every section is written with code page 65001 and its strings as UTF-8 VT_LPSTR,
            ' whatever the open options. DSOFile writes new sets in Unicode unless
            ' dsoOptionUseMBCStringsForNewSets is given.
            Parts.Add(New KeyValuePair(Of Integer, Byte())(PidCodePage, Typed(VT_I2, BitConverter.GetBytes(CInt(Utf8CodePage And &HFFFF)))))
            If Sec.Names.Count > 0 Then
                Using M As New MemoryStream, W As New BinaryWriter(M)
                    W.Write(Sec.Names.Count)
                    For Each Pair In Sec.Names
                        Dim Name() As Byte = Encoding.UTF8.GetBytes(Pair.Value & ChrW(0))
                        W.Write(Pair.Key) : W.Write(Name.Length) : W.Write(Name)
                    Next
                    Parts.Add(New KeyValuePair(Of Integer, Byte())(PidDictionary, Padded(M.ToArray())))
                End Using
            End If
            For Each Pair In Sec.Values
                Parts.Add(New KeyValuePair(Of Integer, Byte())(Pair.Key, WriteValue(Pair.Value)))
            Next
            Using M As New MemoryStream, W As New BinaryWriter(M)
                Dim Offset As Integer = 8 + 8 * Parts.Count
                W.Write(Offset + Parts.Sum(Function(p) p.Value.Length)) : W.Write(Parts.Count)
                For Each Part In Parts
                    W.Write(Part.Key) : W.Write(Offset)
                    Offset += Part.Value.Length
                Next
                For Each Part In Parts
                    W.Write(Part.Value)
                Next
                Return M.ToArray()
            End Using
        End Function

        Private Function WriteValue(ByVal Value As Object) As Byte()
            Select Case True
                Case TypeOf Value Is Boolean : Return Typed(VT_BOOL, BitConverter.GetBytes(CInt(If(CBool(Value), &HFFFF, 0))))
                Case TypeOf Value Is Integer, TypeOf Value Is Short, TypeOf Value Is Byte : Return Typed(VT_I4, BitConverter.GetBytes(CInt(Value)))
                Case TypeOf Value Is Double, TypeOf Value Is Single, TypeOf Value Is Decimal, TypeOf Value Is Long : Return Typed(VT_R8, BitConverter.GetBytes(CDbl(Value)))
                Case TypeOf Value Is Date : Return Typed(VT_FILETIME, BitConverter.GetBytes(CDate(Value).ToFileTime()))
            End Select
            Dim Text() As Byte = Encoding.UTF8.GetBytes(If(Value Is Nothing, "", Value.ToString) & ChrW(0))
            Return Typed(VT_LPSTR, BitConverter.GetBytes(Text.Length).Concat(Text).ToArray())
        End Function

        Private Function Typed(ByVal VarType As Integer, ByVal Body() As Byte) As Byte()
            Return Padded(BitConverter.GetBytes(VarType).Concat(Body).ToArray())
        End Function

        Private Function Padded(ByVal Data() As Byte) As Byte()
            Return Data.Concat(New Byte((4 - Data.Length Mod 4) Mod 4 - 1) {}).ToArray()
        End Function
    End Module
End Namespace
