''' <summary>
''' Hosts a save-file dialog and a folder browser on a form that its constructor makes fully
''' transparent, so the dialogs can be shown without the host form being seen. Callers set the
''' filter, title, extension, initial folder or selected path through the properties. They then call
''' ShowFileSave or ShowBrowseDirs and, when that returns True, read the chosen file name or folder
''' back through the same properties. The properties pass straight through to the dialog components,
''' so values persist between calls on the same instance.
''' </summary>
Public Class clsDialogs
    Dim m_ShowFileSaveAs As Boolean = False
    Dim m_ShowBrowseForFolder As Boolean = False

    ''' <summary>
    ''' The only button simply closes the host form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Opacity = 0

    End Sub

    ''' <summary>
    ''' Returns True for any result except Cancel. RestoreDirectory puts back the process working
    ''' directory after the dialog closes. CheckPathExists False lets the user type a folder that
    ''' does not exist yet, and AddExtension appends DefaultExt when the typed name has no
    ''' extension.
    ''' </summary>
    Function ShowFileSave() As Boolean
        With SaveFileDialog1
            .RestoreDirectory = True
            .CheckPathExists = False
            .AddExtension = True
            Return (.ShowDialog <> DialogResult.Cancel)
        End With
    End Function

    ''' <summary>
    ''' Returns True for any result except Cancel. On Cancel, BrowseDirSelectedPath keeps its
    ''' earlier value.
    ''' </summary>
    Function ShowBrowseDirs() As Boolean
        Return (FolderBrowserDialog1.ShowDialog() <> DialogResult.Cancel)
    End Function

    '###############################################################################
    '### Properties für SaveFileDialog
    '###############################################################################

    'Filter - example  Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
    WriteOnly Property FileSaveFileFilter() As String
        Set(ByVal value As String)
            SaveFileDialog1.Filter = value
        End Set
    End Property

    'FilterIndex - default = 1 - Index ot filter
    Property FileSaveFilterIndex() As Integer
        Get
            Return SaveFileDialog1.FilterIndex
        End Get
        Set(ByVal value As Integer)
            SaveFileDialog1.FilterIndex = value
        End Set
    End Property

    '   - Title - default=""
    WriteOnly Property FileSaveDialogTitle() As String
        Set(ByVal value As String)
            SaveFileDialog1.Title = value
        End Set
    End Property

    WriteOnly Property FileSaveDefaultExtension() As String
        Set(ByVal value As String)
            SaveFileDialog1.DefaultExt = value
        End Set
    End Property

    '   read/write
    Property FileSaveInitialPath() As String
        Get
            Return SaveFileDialog1.InitialDirectory
        End Get
        Set(ByVal value As String)
            SaveFileDialog1.InitialDirectory = value
        End Set
    End Property

    ReadOnly Property FileSaveSelectedPath() As String
        Get
            Dim currFileName = SaveFileDialog1.FileName
            ' An empty file name, as before any selection, is returned unchanged.
            If currFileName = "" Then Return currFileName

            ' Cuts the name at its last backslash, so "C:\Data\mail.msg" gives "C:\Data" and
            ' "C:\mail.msg" gives "C:". With no backslash, or one only at position 0, the full
            ' name is returned.
            Dim pos = currFileName.LastIndexOf("\")
            If pos > 0 Then currFileName = currFileName.Substring(0, pos)

            FileSaveSelectedPath = currFileName
        End Get
    End Property

    Property FileSaveFileName() As String
        Get
            Return SaveFileDialog1.FileName
        End Get
        Set(ByVal value As String)
            SaveFileDialog1.FileName = value
        End Set
    End Property

    '###############################################################################
    '### Properties für FolderBrowserDialog
    '###############################################################################

    'SelectedPath ... getter: If the user cancels the dialog box, the return value is the original value that you specified with the SelectedPath property.
    '                 getter: SelectedPath... the path of the selected directory;
    Property BrowseDirSelectedPath() As String
        Get
            Return FolderBrowserDialog1.SelectedPath
        End Get
        Set(ByVal value As String)
            FolderBrowserDialog1.SelectedPath = value
        End Set
    End Property

    Property BrowseDirTitle() As String
        Get
            Return FolderBrowserDialog1.Description
        End Get
        Set(ByVal value As String)
            FolderBrowserDialog1.Description = value
        End Set
    End Property



End Class
