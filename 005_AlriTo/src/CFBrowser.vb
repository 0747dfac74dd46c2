Option Strict OFf
Option Explicit On

Imports Microsoft.WindowsAPICodePack.Dialogs

''' <summary>
''' Wraps a folder-picker dialog: set ObjectPtr, InitialPath and Title (or pass them to the
''' constructor), call ShowDialog, then read SelectedPath or ErrorMsg.
''' </summary>
Public Class CFBrowser

    '=========================================================================
    ' Member variables.
    '=========================================================================

    Private m_ObjectPtr As IntPtr = 0   'Pointer to application main window
    Private m_InitialPath As String = ""   'Initial path in file open dialog
    Private m_Title As String = ""   'Title of the dialog

    ' API errors.
    Private m_ErrorMsg As String = ""   'Error message
    ''' <summary>
    ''' Empty after ShowDialog when the user cancels or an exception occurs.
    ''' </summary>
    Private m_SelectedPath As String = ""   'Ultimately selected path.


    Public Sub New()
        ' constructor with no arguments
        m_ObjectPtr = 0
        m_InitialPath = ""
        m_Title = ""
    End Sub

    Public Sub New(ByVal ObjectPtr As IntPtr, ByVal InitialPath As String, ByVal Title As String)
        ' constructor with arguments
        m_ObjectPtr = ObjectPtr
        m_InitialPath = InitialPath
        m_Title = Title
    End Sub

    '=========================================================================
    ' Methods
    '=========================================================================
    Public Property ObjectPtr() As IntPtr
        ' Object's handle.
        Get
            ' Return value.
            ObjectPtr = m_ObjectPtr
        End Get
        Set(ByVal value As IntPtr)
            ' Set value.
            m_ObjectPtr = value
        End Set
    End Property


    Public Property InitialPath() As String
        ' Initial path in file open dialog.
        Get
            ' Return value.
            InitialPath = m_InitialPath
        End Get
        Set(ByVal value As String)
            ' Set value.
            m_InitialPath = value
        End Set
    End Property


    Public Property Title() As String
        ' Dialog title.
        Get
            ' Return value.
            Title = m_Title
        End Get
        Set(ByVal value As String)
            ' Set value.
            m_Title = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        ' Error message.
        Get
            ' Return value.
            ErrorMsg = m_ErrorMsg
        End Get
    End Property

    Public ReadOnly Property SelectedPath() As String
        ' Selected path.
        Get
            ' Return value.
            SelectedPath = m_SelectedPath
        End Get
    End Property

    ''' <summary>
    ''' Returns True whenever the dialog ran, including when it was cancelled, so cancel shows only
    ''' as an empty SelectedPath; False means an exception, whose message is in ErrorMsg.
    ''' </summary>
    Public Function ShowDialog() As Boolean

        Try
            ' Both results are reset first, so values from an earlier call never survive into this
            ' one.
            m_SelectedPath = ""
            m_ErrorMsg = ""
            ' The drive list and check run before the dialog opens, and an exception from either
            ' also ends in False.
            Dim currentAccessiblePaths As List(Of String) = LocalNetwork.DriveList(m_InitialPath, "", "", "", "")
            LocalNetwork.CheckDrives(currentAccessiblePaths)

            Using fODialog As CommonOpenFileDialog = New CommonOpenFileDialog()
                fODialog.IsFolderPicker = True
                fODialog.EnsureFileExists = False
                fODialog.EnsurePathExists = True
                ' Lets the picker offer shell locations that are not file-system folders.
                fODialog.AllowNonFileSystemItems = True
                fODialog.Multiselect = False
                fODialog.RestoreDirectory = True
                fODialog.Title = m_Title
                ' An InitialPath starting with "https" is not used as the starting folder;
                ' InitialDirectory is set empty instead.
                If m_InitialPath <> "" AndAlso m_InitialPath.StartsWith("https") Then
                    fODialog.InitialDirectory = ""
                Else
                    fODialog.InitialDirectory = m_InitialPath
                End If

                ' m_ObjectPtr is passed as the owner window handle of the dialog.
                If fODialog.ShowDialog(m_ObjectPtr) = CommonFileDialogResult.Ok Then
                    ' With IsFolderPicker set, FileName holds the chosen folder path.
                    m_SelectedPath = fODialog.FileName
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
