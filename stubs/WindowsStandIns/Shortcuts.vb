' Stand-in for the Windows shell's shortcut objects (Shell32's Shell.Application and
' ShellLinkObject, and Windows Script Host's WScript.Shell / IWshRuntimeLibrary shortcuts), which
' can't be had here. They read and write real .lnk files (the Shell Link binary format) through
' LnkFile: target path, arguments, description and working directory.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Shell32
    Public Class Shell
        Public Function [NameSpace](ByVal vDir As Object) As Folder
            Return New Folder(CStr(vDir))
        End Function
    End Class

    Public Class Folder
        Private ReadOnly m_Path As String
        Friend Sub New(ByVal FolderPath As String)
            m_Path = FolderPath
        End Sub
        Public ReadOnly Property Title As String
            Get
                Return System.IO.Path.GetFileName(m_Path.TrimEnd("\"c, "/"c))
            End Get
        End Property
        Public Function Items() As FolderItems
            Return New FolderItems(m_Path)
        End Function
    End Class

    Public Class FolderItems
        Private ReadOnly m_Path As String
        Friend Sub New(ByVal FolderPath As String)
            m_Path = FolderPath
        End Sub
        ''' <summary>The named file of the folder, or Nothing when it isn't there.</summary>
        Public Function Item(Optional ByVal index As Object = Nothing) As FolderItem
            ' The index is always read as a file name here, where the shell also takes a number as
            ' a position in the folder.
            Dim FullName As String = System.IO.Path.Combine(m_Path, CStr(index))
            If Not File.Exists(FullName) Then Return Nothing
            Return New FolderItem(FullName)
        End Function
    End Class

    Public Class FolderItem
        Private ReadOnly m_FullName As String
        Friend Sub New(ByVal FullName As String)
            m_FullName = FullName
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(m_FullName)
            End Get
        End Property
        Public ReadOnly Property GetLink As Object
            Get
                Return New ShellLinkObject(m_FullName)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has only these members; the shell's own link object also offers, among others, Hotkey,
    ''' ShowCommand and Resolve.
    ''' </summary>
    Public Interface IShellLinkDual
        Property Path As String
        Property Description As String
        Property WorkingDirectory As String
        Property Arguments As String
        Sub Save(Optional ByVal vWhere As Object = Nothing)
    End Interface

    Public Class ShellLinkObject
        Inherits LnkFile
        Friend Sub New(ByVal FullName As String)
            MyBase.New(FullName)
        End Sub
    End Class
End Namespace

Namespace IWshRuntimeLibrary
    ''' <summary>
    ''' Has only these members; the Windows Script Host shortcut also has IconLocation, Hotkey,
    ''' WindowStyle and FullName.
    ''' </summary>
    Public Interface IWshShortcut
        Property TargetPath As String
        Property Arguments As String
        Property Description As String
        Property WorkingDirectory As String
        Sub Save()
    End Interface

    <ProgId("WScript.Shell")>
    Public Class WshShell
        Public Function CreateShortcut(ByVal PathLink As String) As Object
            ' The path is not checked, whereas WScript.Shell raises an error unless it ends in
            ' .lnk or .url.
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Public Class WshShortcut
        Inherits LnkFile
        Friend Sub New(ByVal FullName As String)
            MyBase.New(FullName)
        End Sub
    End Class
End Namespace

''' <summary>
''' One .lnk file in the Shell Link binary format: a header, a LinkInfo block with the target's
''' local path, and the string data (description, working directory, arguments) in Unicode. An
''' existing file is read when the object is made; Save writes it back.
''' </summary>
Public Class LnkFile
    Implements Shell32.IShellLinkDual, IWshRuntimeLibrary.IWshShortcut
    Private Shared ReadOnly LinkClsid As New Guid("00021401-0000-0000-C000-000000000046")
    Private Const HasLinkInfo As Integer = &H2, HasName As Integer = &H4, HasWorkingDir As Integer = &H10
    Private Const HasArguments As Integer = &H20, IsUnicode As Integer = &H80, HasTargetIDList As Integer = &H1
    Private Const HasRelativePath As Integer = &H8, HasIconLocation As Integer = &H40

    Private ReadOnly m_FullName As String
    Public Property TargetPath As String = "" Implements IWshRuntimeLibrary.IWshShortcut.TargetPath
    Public Property Description As String = "" Implements Shell32.IShellLinkDual.Description, IWshRuntimeLibrary.IWshShortcut.Description
    Public Property WorkingDirectory As String = "" Implements Shell32.IShellLinkDual.WorkingDirectory, IWshRuntimeLibrary.IWshShortcut.WorkingDirectory
    Public Property Arguments As String = "" Implements Shell32.IShellLinkDual.Arguments, IWshRuntimeLibrary.IWshShortcut.Arguments

    ''' <summary>The target, as the shell's link object names it.</summary>
    Public Property Path As String Implements Shell32.IShellLinkDual.Path
        Get
            Return TargetPath
        End Get
        Set(value As String)
            TargetPath = value
        End Set
    End Property

    Public Sub New(ByVal FullName As String)
        m_FullName = FullName
        If File.Exists(FullName) AndAlso New FileInfo(FullName).Length > 0 Then Read(File.ReadAllBytes(FullName))
    End Sub

    Private Sub Read(ByVal Data() As Byte)
        Using R As New BinaryReader(New MemoryStream(Data), Encoding.Unicode)
            If R.ReadInt32() <> &H4C OrElse New Guid(R.ReadBytes(16)) <> LinkClsid Then Throw New InvalidDataException("Not a shortcut file")
            Dim Flags As Integer = R.ReadInt32()
            R.BaseStream.Position = &H4C
            ' The target ID list is skipped, so a link that names its target only there reads with
            ' an empty TargetPath, unlike the shell, which resolves it.
            If (Flags And HasTargetIDList) <> 0 Then R.BaseStream.Position += R.ReadUInt16()
            If (Flags And HasLinkInfo) <> 0 Then
                Dim InfoStart As Long = R.BaseStream.Position
                Dim InfoSize As Integer = R.ReadInt32()
                Dim HeaderSize As Integer = R.ReadInt32()
                R.ReadInt32() : R.ReadInt32()
                Dim BasePathOffset As Integer = R.ReadInt32()
                Dim Unicode As Boolean = False
                If HeaderSize >= &H24 Then
                    R.BaseStream.Position = InfoStart + &H1C
                    BasePathOffset = R.ReadInt32()
                    Unicode = BasePathOffset <> 0
                End If
                If BasePathOffset <> 0 Then TargetPath = ReadZString(Data, CInt(InfoStart) + BasePathOffset, Unicode)
                R.BaseStream.Position = InfoStart + InfoSize
            End If
            Dim Strings As New List(Of String)
            For Each Flag As Integer In {HasName, HasRelativePath, HasWorkingDir, HasArguments, HasIconLocation}
                Dim Value As String = ""
                If (Flags And Flag) <> 0 Then
                    Dim Count As Integer = R.ReadUInt16()
                    Value = If((Flags And IsUnicode) <> 0, Encoding.Unicode.GetString(R.ReadBytes(Count * 2)), Encoding.Default.GetString(R.ReadBytes(Count)))
                End If
                Strings.Add(Value)
            Next
            Description = Strings(0) : WorkingDirectory = Strings(2) : Arguments = Strings(3)
        End Using
    End Sub

    Private Shared Function ReadZString(ByVal Data() As Byte, ByVal Offset As Integer, ByVal Unicode As Boolean) As String
        Dim Size As Integer = If(Unicode, 2, 1)
        Dim Ends As Integer = Offset
        While Ends + Size <= Data.Length AndAlso (Data(Ends) <> 0 OrElse (Unicode AndAlso Data(Ends + 1) <> 0))
            Ends += Size
        End While
        Return If(Unicode, Encoding.Unicode, Encoding.Default).GetString(Data, Offset, Ends - Offset)
    End Function

    Private Sub SaveHere() Implements IWshRuntimeLibrary.IWshShortcut.Save
        Save()
    End Sub

    ''' <summary>Writes the shortcut to vWhere, or to the file it was made for when none is given.</summary>
    Public Sub Save(Optional ByVal vWhere As Object = Nothing) Implements Shell32.IShellLinkDual.Save
        Dim Where As String = If(vWhere Is Nothing, "", CStr(vWhere))
        If Where = "" Then Where = m_FullName
        ' No ID list, relative path or icon location is written, so a shortcut that was read with
        ' them loses them on save, where the shell keeps them.
        Dim Flags As Integer = HasLinkInfo Or IsUnicode
        If Description <> "" Then Flags = Flags Or HasName
        If WorkingDirectory <> "" Then Flags = Flags Or HasWorkingDir
        If Arguments <> "" Then Flags = Flags Or HasArguments
        Using S As New MemoryStream, W As New BinaryWriter(S)
            W.Write(&H4C) : W.Write(LinkClsid.ToByteArray()) : W.Write(Flags)
            W.Write(If(Directory.Exists(TargetPath), &H10, &H20)) ' file attributes
            W.Write(New Byte(&H4C - 28 - 1) {})
            ' LinkInfo: header of 0x24 bytes, then the local base path in ANSI and in Unicode.
            Dim Ansi() As Byte = Encoding.Default.GetBytes(TargetPath & vbNullChar & vbNullChar)
            Dim Wide() As Byte = Encoding.Unicode.GetBytes(TargetPath & vbNullChar)
            W.Write(&H24 + Ansi.Length + Wide.Length) : W.Write(&H24) : W.Write(1) : W.Write(0)
            W.Write(&H24) : W.Write(0) : W.Write(&H24 + Ansi.Length - 1) : W.Write(&H24 + Ansi.Length) : W.Write(0)
            W.Write(Ansi) : W.Write(Wide)
            For Each Value As String In {Description, WorkingDirectory, Arguments}
                If Value <> "" Then W.Write(CUShort(Value.Length)) : W.Write(Encoding.Unicode.GetBytes(Value))
            Next
            W.Write(0)
            File.WriteAllBytes(Where, S.ToArray())
        End Using
    End Sub
End Class
