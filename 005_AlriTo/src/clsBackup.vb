' Backs up and restores the registry subtree HKCU\Software\MailToFile through a small form. It
' runs the Windows reg tool hidden to export the subtree to, or import it from, m2fbackup.reg in
' the user's Documents folder. Button captions and message-box texts have English defaults that
' callers can replace through the write-only properties. Each button click resets and then sets an
' error text and a status code, which callers read through ErrorMsg and Statistics. LanguageInfo
' separately reports the OS and Outlook UI languages.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class clsBackup

    Const bckupFileName As String = "m2fbackup.reg"
    ''' <summary>
    ''' Fallback folder. The constructor replaces it with the Documents folder, so it keeps this
    ''' value only if that lookup throws. It always ends with a backslash, so the file name can be
    ''' appended directly.
    ''' </summary>
    Dim bckupFilePath As String = "C:\"
    ''' <summary>
    ''' These message texts are English defaults that the Text... properties overwrite. They are
    ''' read only at the moment a message box is shown, so setting them at any time before a click
    ''' takes effect.
    ''' </summary>
    Dim m_ErrOccurred As String = "Error occurred:"
    Dim m_bckQuestion As String = "Create backup file of MailToFile registry settings?"
    Dim m_bckCreated As String = "Backup file created:"
    Dim m_bckNotCreated As String = "Backup file NOT created! Please try again."
    Dim m_resCannot As String = "Cannot restore. Backup file not found in:"
    Dim m_resQuestion As String = "Restore backup to MailToFile registry settings?"
    Dim m_resSuccess As String = "MailToFile registry settings successfully restored from Backup file:"
    Dim m_resNoSuccess As String = "MailToFile registry settings NOT restored from Backup file! Please try again."
    ''' <summary>
    ''' Both result fields are cleared at the start of each button click, so they describe only the
    ''' latest action. An error stored here by the constructor is lost once either backup or restore
    ''' is clicked.
    ''' </summary>
    Dim m_ErrorMsg As String = ""
    ''' <summary>
    ''' Status code: "1" after a successful backup, "2" after a successful restore and "0" after an
    ''' exception. It stays empty when the user answers No or reg returns a nonzero code.
    ''' </summary>
    Dim m_Statistics As String = ""

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            bckupFilePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"
        Catch ex As Exception
            m_ErrorMsg = ex.Message
        End Try

    End Sub


    ' Property Let by function LoadResourceStrings(LangID As String)
    Public WriteOnly Property FormTitle() As String
        Set(value As String)
            ' A leading space is put before every title passed in.
            Me.Text = " " & value
        End Set
    End Property

    Public WriteOnly Property GroupBoxCaption() As String
        Set(value As String)
            gbxBackup.Text = value
        End Set
    End Property

    Public WriteOnly Property MakeButtonCaption() As String
        Set(value As String)
            btnMakeBackup.Text = value

        End Set
    End Property

    Public WriteOnly Property RestoreButtonCaption() As String
        Set(value As String)
            btnRestoreBackup.Text = value
        End Set
    End Property

    Public WriteOnly Property ExitButtonCaption() As String
        Set(value As String)
            btnExit.Text = value
        End Set
    End Property


    'Texte für MsgBox-Dialoge
    Public WriteOnly Property TextErrOccurred() As String
        Set(value As String)
            m_ErrOccurred = value
        End Set
    End Property

    Public WriteOnly Property TextbckQuestion() As String
        Set(value As String)
            m_bckQuestion = value
        End Set
    End Property

    Public WriteOnly Property TextbckCreated() As String
        Set(value As String)
            m_bckCreated = value
        End Set
    End Property

    Public WriteOnly Property TextbckNotCreated() As String
        Set(value As String)
            m_bckNotCreated = value
        End Set
    End Property

    Public WriteOnly Property TextresCannot() As String
        Set(value As String)
            m_resCannot = value
        End Set
    End Property

    Public WriteOnly Property TextresQuestion() As String
        Set(value As String)
            m_resQuestion = value
        End Set
    End Property

    Public WriteOnly Property TextresSuccess() As String
        Set(value As String)
            m_resSuccess = value
        End Set
    End Property

    Public WriteOnly Property TextresNoSuccess() As String
        Set(value As String)
            m_resNoSuccess = value
        End Set
    End Property



    'Properties für ErrorMsg und Statistics (ReadOnly m_...)
    '(werden über Interface an M2FDLL übergeben)
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return m_ErrorMsg
        End Get
    End Property

    Public ReadOnly Property Statistics() As String
        Get
            Return m_Statistics
        End Get
    End Property


    ''' <summary>
    ''' Asks for confirmation, moves any previous backup aside, then exports the subtree. A No
    ''' answer returns with both result fields left empty.
    ''' </summary>
    Private Sub btnMakeBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeBackup.Click
        Dim Question As MsgBoxResult
        Dim Answer As MsgBoxResult
        Dim shellReturn As Integer
        ' Completed with the quoted target path, for example reg export "HKCU\Software\MailToFile"
        ' "D:\Docs\m2fbackup.reg". RunHidden splits this at the first space into the program reg
        ' and its arguments.
        Const codeSave As String = "reg export ""HKCU\Software\MailToFile"" "

        Try
            m_ErrorMsg = ""
            m_Statistics = ""

            'Abfrage, ob Sicherungsdatei erzeugt werden soll
            Question = MsgBox(m_bckQuestion, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "MailToFile")
            If Question = MsgBoxResult.No Then Return 'Button 1  "NO"

            ' alte Sicherung umbenennen mit Zeitstempel (wenn erzeugt, ist Sicherung immer aktuell
            If FileIO.FileSystem.FileExists(bckupFilePath & bckupFileName) Then
                ' RenameFile takes a bare name, so the renamed copy stays in the same folder. "HH"
                ' is the 24-hour clock, so 14:05:09 becomes _140509. If a
                ' file with that name already exists, the rename throws, the catch below reports
                ' it, and no export runs.
                FileIO.FileSystem.RenameFile(bckupFilePath & bckupFileName, "m2fbackup" & Format(Now(), "_yyyyMMdd_HHmmss") & ".reg")
            End If

            ' Registry-Teilbaum HKCU\Software\MailToFile sichern
            shellReturn = RunHidden(codeSave & """" & bckupFilePath & bckupFileName & """")

            ' Exit code 0 from reg counts as success. Any other code is recorded with its value,
            ' for example "Backup not created: Shell returns 1", and Statistics stays empty.
            If shellReturn = 0 Then
                Answer = MsgBox(m_bckCreated & vbNewLine & vbNewLine & bckupFilePath & bckupFileName, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MailToFile")
                m_Statistics = "1"
            Else
                Answer = MsgBox(m_bckNotCreated, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
                m_ErrorMsg = "Backup not created: Shell returns " & shellReturn.ToString
            End If
        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught. Rename, file-check
            ' and process-start failures therefore all end here with Statistics "0".
            Answer = MsgBox(m_ErrOccurred & vbNewLine & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
            m_ErrorMsg = "Make backup: " & Err.Description
            m_Statistics = "0"
        End Try
    End Sub

    ''' <summary>
    ''' Unlike backup, the file check comes before the question. A missing file ends with a warning
    ''' that names only the folder, and no confirmation prompt is shown.
    ''' </summary>
    Private Sub btnRestoreBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreBackup.Click
        Dim Question As MsgBoxResult
        Dim Answer As MsgBoxResult
        Dim shellReturn As Integer
        Const codeRestore As String = "reg import "

        Try
            m_ErrorMsg = ""
            m_Statistics = ""

            'prüfen, Existenz Sicherungsdatei
            If FileIO.FileSystem.FileExists(bckupFilePath & bckupFileName) = False Then
                Answer = MsgBox(m_resCannot & vbNewLine & vbNewLine & bckupFilePath, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "MailToFile")
                Return
            End If

            'Abfrage, ob Sicherungsdatei zurückgelesen werden soll
            Question = MsgBox(m_resQuestion, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "MailToFile")
            If Question = MsgBoxResult.No Then Return 'Button 1  "NO"

            'Sicherungsdatei zurücklesen
            shellReturn = RunHidden(codeRestore & """" & bckupFilePath & bckupFileName & """")

            ' Success sets Statistics to "2", so callers can tell a restore from a backup.
            If shellReturn = 0 Then
                Answer = MsgBox(m_resSuccess & vbNewLine & vbNewLine & bckupFilePath & bckupFileName, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "MailToFile")
                m_Statistics = "2"
            Else
                Answer = MsgBox(m_resNoSuccess, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
                m_ErrorMsg = "Backup not restored: Shell returns " & shellReturn.ToString
            End If
        Catch ex As Exception
            Answer = MsgBox(m_ErrOccurred & vbNewLine & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
            m_ErrorMsg = "Restore backup: " & Err.Description
            m_Statistics = "0"
        End Try

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ' Runs a command line hidden, waits for it to finish and returns its exit code.
    ' Under Mono an unquoted backslash in the arguments is an escape, so the key is quoted.
    Private Function RunHidden(ByVal commandLine As String) As Integer
        ' Only the first space separates the program name from its arguments. The program name
        ' itself must therefore contain no space, while the arguments may.
        Dim idx As Integer = commandLine.IndexOf(" "c)
        Dim psi As New ProcessStartInfo(commandLine.Substring(0, idx), commandLine.Substring(idx + 1))
        ' UseShellExecute must be False for CreateNoWindow to take effect. WaitForExit blocks the
        ' calling UI thread until reg finishes, which makes ExitCode readable.
        psi.UseShellExecute = False
        psi.CreateNoWindow = True
        psi.WindowStyle = ProcessWindowStyle.Hidden
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Returns a tag such as "OS1031(de-DE)-OL1031": the installed OS UI culture's LCID and name,
    ''' then Outlook's UI language ID. Any failure, including Outlook being unavailable through COM,
    ''' yields "OS/OL-Lang???".
    ''' </summary>
    Public ReadOnly Property LanguageInfo() As String
        Get
            Dim strOL = ""
            Dim objOfficeLanguageSettings As Microsoft.Office.Core.LanguageSettings

            Try
                ' Obtains an Outlook application object through COM only to read its
                ' LanguageSettings.
                objOfficeLanguageSettings = New Outlook.Application().LanguageSettings
                strOL = "OS" & Globalization.CultureInfo.InstalledUICulture.LCID.ToString _
                    & "(" & Globalization.CultureInfo.InstalledUICulture.Name & ")-OL" _
                    & objOfficeLanguageSettings(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)
            Catch obException As Exception
                strOL = "OS/OL-Lang???"
            End Try
            LanguageInfo = strOL
        End Get
    End Property


End Class
