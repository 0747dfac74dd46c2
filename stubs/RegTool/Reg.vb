' Stand-in for Windows' reg.exe, which can't be had here: the two commands the add-in's settings
' backup runs through Shell, on the registry that Mono keeps for the user.
'   reg export <key> <file> [/y]   writes the key and its subkeys to a .reg file (UTF-16, version 5)
'   reg import <file>              writes the keys and values of a .reg file back to the registry
' Keys start with HKCU / HKLM (or their long names). Exit code 0 on success, 1 on an error.
Imports Microsoft.Win32
Imports System.Text

Module Reg

    Private Const Header As String = "Windows Registry Editor Version 5.00"

    Function Main(ByVal Args() As String) As Integer
        Try
            ' The output file is always replaced and a /y argument is never read, whereas reg
            ' export asks before overwriting an existing file unless /y is given.
            If Args.Length >= 3 AndAlso Args(0).ToLower() = "export" Then
                Using Key As RegistryKey = OpenKey(Args(1), False)
                    If Key Is Nothing Then Console.Error.WriteLine("ERROR: The system was unable to find the specified registry key or value.") : Return 1
                    Using Writer As New StreamWriter(Args(2), False, Encoding.Unicode)
                        Writer.WriteLine(Header)
                        Writer.WriteLine()
                        ExportKey(Key, LongName(Args(1)), Writer)
                    End Using
                End Using
            ElseIf Args.Length >= 2 AndAlso Args(0).ToLower() = "import" Then
                Import(File.ReadAllLines(Args(1)))
            Else
                Console.Error.WriteLine("Usage: reg export <key> <file> [/y] | reg import <file>")
                Return 1
            End If
            Console.WriteLine("The operation completed successfully.")
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("ERROR: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>The key of a full name such as HKCU\Software\X; Nothing when it doesn't exist.</summary>
    Private Function OpenKey(ByVal FullName As String, ByVal Create As Boolean) As RegistryKey
        Dim Parts() As String = FullName.Split(New Char() {"\"c}, 2)
        Dim Root As RegistryKey
        ' Only the HKCU and HKLM roots are known here. Any other root, such as HKCR, HKU or HKCC,
        ' which reg.exe accepts, throws, so the command ends with exit code 1.
        Select Case Parts(0).ToUpper()
            Case "HKCU", "HKEY_CURRENT_USER" : Root = Registry.CurrentUser
            Case "HKLM", "HKEY_LOCAL_MACHINE" : Root = Registry.LocalMachine
            Case Else : Throw New ArgumentException("Invalid key name: " & FullName)
        End Select
        If Parts.Length = 1 OrElse Parts(1) = "" Then Return Root
        If Create Then Return Root.CreateSubKey(Parts(1))
        Return Root.OpenSubKey(Parts(1))
    End Function

    Private Function LongName(ByVal FullName As String) As String
        Dim Parts() As String = FullName.TrimEnd("\"c).Split(New Char() {"\"c}, 2)
        Dim Root As String = If(Parts(0).ToUpper().StartsWith("HKLM") OrElse Parts(0).ToUpper() = "HKEY_LOCAL_MACHINE", "HKEY_LOCAL_MACHINE", "HKEY_CURRENT_USER")
        Return If(Parts.Length = 1, Root, Root & "\" & Parts(1))
    End Function

    Private Sub ExportKey(ByVal Key As RegistryKey, ByVal Name As String, ByVal Writer As TextWriter)
        Writer.WriteLine("[" & Name & "]")
        For Each ValueName As String In Key.GetValueNames()
            Dim Value As Object = Key.GetValue(ValueName, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
            Dim Text As String
            Select Case Key.GetValueKind(ValueName)
                Case RegistryValueKind.String : Text = """" & Escape(CStr(Value)) & """"
                Case RegistryValueKind.DWord : Text = "dword:" & BitConverter.ToUInt32(BitConverter.GetBytes(CInt(Value)), 0).ToString("x8")
                Case RegistryValueKind.QWord : Text = HexText("hex(b):", BitConverter.GetBytes(CLng(Value)))
                Case RegistryValueKind.ExpandString : Text = HexText("hex(2):", Encoding.Unicode.GetBytes(CStr(Value) & vbNullChar))
                Case RegistryValueKind.MultiString : Text = HexText("hex(7):", Encoding.Unicode.GetBytes(String.Join(vbNullChar, CType(Value, String())) & vbNullChar & vbNullChar))
                Case Else : Text = HexText("hex:", CType(Value, Byte()))
            End Select
            Writer.WriteLine(If(ValueName = "", "@", """" & Escape(ValueName) & """") & "=" & Text)
        Next
        Writer.WriteLine()
        For Each SubName As String In Key.GetSubKeyNames()
            Using SubKey As RegistryKey = Key.OpenSubKey(SubName)
                ExportKey(SubKey, Name & "\" & SubName, Writer)
            End Using
        Next
    End Sub

    Private Function Escape(ByVal Text As String) As String
        Return Text.Replace("\", "\\").Replace("""", "\""")
    End Function

    Private Function HexText(ByVal Prefix As String, ByVal Bytes() As Byte) As String
        Return Prefix & String.Join(",", Bytes.Select(Function(b) b.ToString("x2")))
    End Function

    ''' <summary>Writes each [key] and its "name"=value lines (lines ending in \ go on on the next line).</summary>
    Private Sub Import(ByVal Lines() As String)
        If Lines.Length = 0 OrElse (Lines(0).Trim() <> Header AndAlso Lines(0).Trim() <> "REGEDIT4") Then Throw New InvalidDataException("Not a registry file.")
        Dim Key As RegistryKey = Nothing
        Dim I As Integer = 1
        Do While I < Lines.Length
            Dim Line As String = Lines(I).Trim()
            Do While Line.EndsWith("\") AndAlso Line.Contains("=hex") AndAlso I + 1 < Lines.Length
                I += 1 : Line = Line.TrimEnd("\"c) & Lines(I).Trim()
            Loop
            I += 1
            ' A [-key] line is not handled here: it reaches OpenKey with the minus sign and fails.
            ' A "name"=- line fails too, at its missing colon. Either way the import stops with
            ' exit code 1 after the lines before it are written, while reg import deletes that key
            ' or value and goes on.
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                If Key IsNot Nothing Then Key.Close()
                Key = OpenKey(Line.Substring(1, Line.Length - 2), True)
            ElseIf Key IsNot Nothing AndAlso (Line.StartsWith("""") OrElse Line.StartsWith("@=")) Then
                Dim Pos As Integer = 0
                Dim Name As String = If(Line.StartsWith("@"), "", ReadQuoted(Line, Pos))
                Dim Data As String = Line.Substring(Line.IndexOf("="c, Pos) + 1)
                If Data.StartsWith("""") Then
                    Key.SetValue(Name, ReadQuoted(Data, 0), RegistryValueKind.String)
                ElseIf Data.StartsWith("dword:") Then
                    Key.SetValue(Name, BitConverter.ToInt32(BitConverter.GetBytes(Convert.ToUInt32(Data.Substring(6), 16)), 0), RegistryValueKind.DWord)
                Else
                    Dim Kind As String = Data.Substring(0, Data.IndexOf(":"c))
                    Dim Bytes() As Byte = Data.Substring(Kind.Length + 1).Split(","c).Where(Function(s) s.Trim() <> "").Select(Function(s) Convert.ToByte(s.Trim(), 16)).ToArray()
                    Select Case Kind
                        Case "hex(b)" : Key.SetValue(Name, BitConverter.ToInt64(Bytes, 0), RegistryValueKind.QWord)
                        Case "hex(2)" : Key.SetValue(Name, Encoding.Unicode.GetString(Bytes).TrimEnd(vbNullChar(0)), RegistryValueKind.ExpandString)
                        Case "hex(7)" : Key.SetValue(Name, Encoding.Unicode.GetString(Bytes).TrimEnd(vbNullChar(0)).Split(vbNullChar(0)), RegistryValueKind.MultiString)
                        Case Else : Key.SetValue(Name, Bytes, RegistryValueKind.Binary)
                    End Select
                End If
            End If
        Loop
        If Key IsNot Nothing Then Key.Close()
    End Sub

    ''' <summary>The quoted text that starts at Pos, with \\ and \" undone; Pos ends after the closing quote.</summary>
    Private Function ReadQuoted(ByVal Line As String, ByRef Pos As Integer) As String
        Dim Result As New StringBuilder()
        Pos += 1
        Do While Pos < Line.Length AndAlso Line(Pos) <> """"c
            If Line(Pos) = "\"c AndAlso Pos + 1 < Line.Length Then Pos += 1
            Result.Append(Line(Pos))
            Pos += 1
        Loop
        Pos += 1
        Return Result.ToString()
    End Function
End Module
