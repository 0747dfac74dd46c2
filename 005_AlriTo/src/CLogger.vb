Imports System.IO

''' <summary>
''' The add-in's log (PublicValues.Logger). LogError to LogValue write errors, method entries and exits,
''' messages and values to one file per session in the log folder (MailToFilePad.GetLogDir).
''' </summary>
Public Class CLogger
    Public Enum LogCommandType
        StandardLog_Command = 0
        ValueTrace_Command = 1
    End Enum

    Private m_Writer As StreamWriter
    Private ReadOnly m_Timer As New System.Diagnostics.Stopwatch
    Private m_Depth As Integer = 0
    Private ReadOnly m_Lock As New Object

    ''' <summary>True when the log file could not be opened; nothing is written then.</summary>
    Public ReadOnly Property CreationError As Boolean
    ''' <summary>Every line is flushed at once, so the log survives a crash of the host.</summary>
    Public ReadOnly Property Flushing As Boolean = True
    Public ReadOnly Property FileName As String = ""

    Public Sub New()
        Try
            FileName = MailToFilePad.GetLogDir() & "MailToFile_" & Now.ToString("yyyyMMdd_HHmmss") & ".log"
            m_Writer = New StreamWriter(FileName, True, System.Text.Encoding.UTF8)
            m_Writer.AutoFlush = Flushing
            m_Timer.Start()
        Catch ex As Exception
            CreationError = True
            m_Writer = Nothing
        End Try
    End Sub

    Public ReadOnly Property LoggerOn As Boolean
        Get
            Return m_Writer IsNot Nothing
        End Get
    End Property

    Public Sub ErrorR(ErrorMsg As String, Optional FunctionName As String = "")
        Write("ERROR", If(FunctionName = "", "", "[" & FunctionName & "] ") & ErrorMsg)
    End Sub

    ''' <summary>Start writes the entry of ProcName and indents what follows; its end undoes that.</summary>
    Public Sub MethodTrace(ProcName As String, Start As Boolean)
        If Start Then
            Write("START", ProcName)
            m_Depth += 1
        Else
            If m_Depth > 0 Then m_Depth -= 1
            Write("END", ProcName)
        End If
    End Sub

    Public Sub Log(Message As String, Optional CommandType As LogCommandType = LogCommandType.StandardLog_Command)
        Write(If(CommandType = LogCommandType.ValueTrace_Command, "TRACE", "INFO"), Message)
    End Sub

    Public Sub Value(Name As String, Value As String)
        Write("VALUE", Name & " = '" & Value & "'")
    End Sub

    ''' <summary>Restarts the clock whose milliseconds stand in every line.</summary>
    Public Sub TimerReset()
        m_Timer.Restart()
    End Sub

    Public Sub Close()
        SyncLock m_Lock
            If m_Writer Is Nothing Then Exit Sub
            m_Writer.Close()
            m_Writer = Nothing
        End SyncLock
    End Sub

    Private Sub Write(Kind As String, Text As String)
        SyncLock m_Lock
            If m_Writer Is Nothing Then Exit Sub
            m_Writer.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " (" & m_Timer.ElapsedMilliseconds.ToString("000000") & ") " &
                               Kind.PadRight(5) & " " & New String(" "c, m_Depth * 2) & Text)
        End SyncLock
    End Sub
End Class
