''' <summary>
''' Writes a timestamped, indented session log to a text file. Setting LogIt to true builds a file
''' name from GetLogDir, the user name and the current time. It then calls Start, which closes any
''' open writer, resets the indentation and writes a header. Setting LogIt to false calls ShutDown,
''' which writes a footer, flushes and closes the file. Log, Value, MethodTrace and Error_ do
''' nothing unless logging is on, and _A prefixes each line with the time and the current indent.
''' When Direct is set, Value, MethodTrace and Error_ flush after each write, but Log does not.
''' </summary>
Friend Class App_Logger

    Private _Writer As IO.StreamWriter = Nothing
    Private _Indent As Integer
    Private _On As Boolean = False
    Private _Direct As Boolean = False

    Friend Property LogIt As Boolean
        Get
            Return _On
        End Get
        Set(value As Boolean)
            If value Then
                Dim FullName As String = GetLogDir()
                FullName &= "\" & "FileOpenXL Session "
                If Environment.UserName.Trim() <> "" Then
                    ' Each pair of spaces is replaced once, so three spaces shrink to two rather
                    ' than to one.
                    FullName &= Environment.UserName.Replace("  ", " ") & " "
                End If
                Dim Dat As Date = Now
                FullName &= Dat.ToString("yyyy-MM-dd HH-mm-ss") & ".log"
                Start(FullName)
            Else
                ShutDown()
            End If
        End Set
    End Property

    Friend WriteOnly Property Direct As Boolean
        Set(value As Boolean)
            _Direct = value
        End Set
    End Property

    Friend Sub Log(LogLine As String)
        If Not _On OrElse _Writer Is Nothing Then Exit Sub
        _Writer.WriteLine(_A() & LogLine)
    End Sub

    Friend Sub Value(AVar As String, ItsValue As String)
        If Not _On OrElse _Writer Is Nothing Then Exit Sub
        _Writer.WriteLine(_A() & "The value of " & AVar & " is: " & ItsValue)
        If _Direct Then _Writer.Flush()
    End Sub

    Friend Sub MethodTrace(Routine As String, Entering As Boolean)
        If Not _On OrElse _Writer Is Nothing Then Exit Sub
        Dim Prefix As String
        If Entering Then
            Prefix = _A() & "Entering"
            ' Each entry indents later lines by 3 spaces until the matching Leaving call.
            _Indent += 3
        Else
            ' The check keeps the indent from going negative when Leaving calls outnumber Entering
            ' calls; at indent 0 it stays 0.
            If _Indent >= 3 Then _Indent -= 3
            Prefix = _A() & "Leaving"
        End If
        _Writer.WriteLine(Prefix & Space(1) & Routine)
        If _Direct Then _Writer.Flush()
    End Sub

    Friend Sub Error_(ProcedureName As String, ErrorMsg As String)
        If Not _On OrElse _Writer Is Nothing Then Exit Sub
        _Writer.WriteLine(_A() & "[Error in Procedure " & ProcedureName & "]: " & ErrorMsg)
        If _Direct Then _Writer.Flush()
    End Sub

    Private Function _A() As String
        Dim Dat As Date = Now
        Dim D As String = Dat.ToString("dd-MM-yyyy HH:mm:ss")
        Return D & Space(1) & Space(_Indent)
    End Function

    Private Sub Start(FullName As String)
        ' Starting a second session closes the first file, with its END LOGGER line, before the
        ' new one opens.
        ShutDown()
        _Indent = 0
        _On = True
        _Writer = New IO.StreamWriter(FullName)
        _Writer.WriteLine(_A() & "BEGIN LOGGER")
        _Writer.WriteLine(_A() & My.Application.Info.AssemblyName & " - Version " & GetVersion() & "; OS Version: " & Environment.OSVersion.ToString())
    End Sub

    Friend Sub ShutDown()
        ' _On is cleared before the writer check, so calling ShutDown again, or with no file open,
        ' only turns logging off.
        _On = False
        If _Writer Is Nothing Then Exit Sub
        _Writer.WriteLine(_A() & "END LOGGER")
        _Writer.Flush()
        _Writer.Close()
        _Writer = Nothing
    End Sub

End Class
