' Shows a folder picker through the Windows API Code Pack common file dialog. The caller supplies
' the owner window handle, the initial path and the title, through the constructor or the
' properties. It then calls ShowDialog and reads SelectedPath and ErrorMsg. ShowDialog returns
' True whenever the dialog ran, including on cancel, where SelectedPath is empty. It returns False
' only when an exception was caught, and that exception's message is kept in ErrorMsg.
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Dialogs

Public Class CFBrowser

    ''' <summary>
    ''' This is the owner window handle for the dialog; the parameterless constructor sets it to
    ''' zero.
    ''' </summary>
    Private m_ObjectPtr As System.IntPtr = Nothing
    Private m_InitialPath As String = ""
    Private m_Title As String = ""
    Private m_ErrorMsg As String = ""
    Private m_SelectedPath As String = ""

    Public Sub New()
        m_ObjectPtr = 0
        m_InitialPath = ""
        m_Title = ""
    End Sub

    Public Sub New(ObjectPtr As IntPtr, InitialPath As String, Title As String)
        m_ObjectPtr = ObjectPtr
        m_InitialPath = InitialPath
        m_Title = Title
    End Sub

    Public Property ObjectPtr As IntPtr
        Get
            Return m_ObjectPtr
        End Get
        Set(value As IntPtr)
            m_ObjectPtr = value
        End Set
    End Property

    Public Property InitialPath As String
        Get
            Return m_InitialPath
        End Get
        Set(value As String)
            m_InitialPath = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return m_Title
        End Get
        Set(value As String)
            m_Title = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg As String
        Get
            Return m_ErrorMsg
        End Get
    End Property

    Public ReadOnly Property SelectedPath As String
        Get
            Return m_SelectedPath
        End Get
    End Property

    Public Function ShowDialog() As Boolean
        Try

            ' Both results are cleared first, so a value from an earlier call never survives a
            ' failed or cancelled one.
            m_SelectedPath = ""
            m_ErrorMsg = ""

            ' Using disposes the dialog even when ShowDialog throws.
            Using CD As New CommonOpenFileDialog
                CD.IsFolderPicker = True
                CD.EnsureFileExists = True
                CD.EnsurePathExists = True
                CD.AllowNonFileSystemItems = False
                CD.Multiselect = False
                CD.Title = m_Title
                CD.InitialDirectory = InitialPath

                ' The owner handle is passed so the dialog opens over that window; any result
                ' other than Ok counts as no selection.
                If CD.ShowDialog(m_ObjectPtr) = CommonFileDialogResult.Ok Then
                    m_SelectedPath = CD.FileName
                Else
                    m_SelectedPath = ""
                End If
            End Using

            Return True

        Catch ex As Exception
            m_ErrorMsg = ex.Message
            Return False
        End Try
    End Function

End Class
