' Stand-in for the Windows API Code Pack's common file dialogs
' (Microsoft.WindowsAPICodePack.Dialogs), which need the Windows shell. They hand on to the
' WinForms dialogs: a folder picker to FolderBrowserDialog, an open dialog to OpenFileDialog and a
' save dialog to SaveFileDialog, with the options the callers set.
Imports System.Windows.Forms

Namespace Microsoft.WindowsAPICodePack.Dialogs
    Public Enum CommonFileDialogResult
        None = 0
        Ok = 1
        Cancel = 2
    End Enum

    Public Class CommonFileDialogFilter
        Public Property DisplayName As String
        Public ReadOnly Property Extensions As New List(Of String)
        Public Sub New(ByVal rawDisplayName As String, ByVal extensionList As String)
            DisplayName = rawDisplayName
            Extensions.AddRange(extensionList.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim()))
        End Sub
        Friend Function ToWinFormsFilter() As String
            Return DisplayName & "|" & String.Join(";", Extensions)
        End Function
    End Class

    Public MustInherit Class CommonFileDialog
        Implements IDisposable
        Public Property Title As String = ""
        Public Property InitialDirectory As String = ""
        Public Property DefaultFileName As String = ""
        Public Property DefaultExtension As String = ""
        Public Property EnsureFileExists As Boolean
        Public Property EnsurePathExists As Boolean
        Public Property EnsureValidNames As Boolean
        Public Property RestoreDirectory As Boolean
        Public Property AddToMostRecentlyUsedList As Boolean
        ''' <summary>
        ''' AddToMostRecentlyUsedList and AllowNonFileSystemItems are kept but never passed to the
        ''' WinForms dialogs, so they change nothing here, unlike the Code Pack, which turns them
        ''' into options of the shell dialog.
        ''' </summary>
        Public Property AllowNonFileSystemItems As Boolean
        Public ReadOnly Property Filters As New List(Of CommonFileDialogFilter)
        ''' <summary>One-based, as the chosen filter's position.</summary>
        Public Property SelectedFileTypeIndex As Integer
        Protected m_FileNames As New List(Of String)

        Public ReadOnly Property FileName As String
            Get
                ' Before a dialog is shown, or after it is cancelled, this gives an empty string,
                ' where the Code Pack's FileName throws InvalidOperationException.
                Return If(m_FileNames.Count > 0, m_FileNames(0), "")
            End Get
        End Property
        Public ReadOnly Property FileNames As IEnumerable(Of String)
            Get
                Return m_FileNames
            End Get
        End Property

        Public Function ShowDialog() As CommonFileDialogResult
            Return ShowDialog(IntPtr.Zero)
        End Function
        Public Function ShowDialog(ByVal ownerWindowHandle As IntPtr) As CommonFileDialogResult
            m_FileNames.Clear()
            Dim Owner As IWin32Window = If(ownerWindowHandle = IntPtr.Zero, Nothing, Control.FromHandle(ownerWindowHandle))
            Return If(Show(Owner) = DialogResult.OK, CommonFileDialogResult.Ok, CommonFileDialogResult.Cancel)
        End Function
        Protected MustOverride Function Show(ByVal Owner As IWin32Window) As DialogResult

        ''' <summary>Passes on the settings that the WinForms file dialogs share.</summary>
        Protected Sub Prepare(ByVal Dlg As FileDialog)
            Dlg.Title = Title
            Dlg.InitialDirectory = InitialDirectory
            Dlg.FileName = DefaultFileName
            Dlg.DefaultExt = DefaultExtension.TrimStart("*"c, "."c)
            Dlg.CheckFileExists = EnsureFileExists
            Dlg.CheckPathExists = EnsurePathExists
            Dlg.ValidateNames = EnsureValidNames
            Dlg.RestoreDirectory = RestoreDirectory
            Dlg.Filter = String.Join("|", Filters.Select(Function(f) f.ToWinFormsFilter()))
        End Sub
        Protected Sub Collect(ByVal Dlg As FileDialog)
            m_FileNames.AddRange(Dlg.FileNames)
            SelectedFileTypeIndex = Dlg.FilterIndex
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CommonOpenFileDialog
        Inherits CommonFileDialog
        Public Property IsFolderPicker As Boolean
        Public Property Multiselect As Boolean

        Protected Overrides Function Show(ByVal Owner As IWin32Window) As DialogResult
            If IsFolderPicker Then
                Using Dlg As New FolderBrowserDialog With {.Description = Title, .SelectedPath = InitialDirectory, .ShowNewFolderButton = True}
                    Dim Result As DialogResult = Dlg.ShowDialog(Owner)
                    If Result = DialogResult.OK Then m_FileNames.Add(Dlg.SelectedPath)
                    Return Result
                End Using
            End If
            Using Dlg As New OpenFileDialog With {.Multiselect = Multiselect}
                Prepare(Dlg)
                Dim Result As DialogResult = Dlg.ShowDialog(Owner)
                If Result = DialogResult.OK Then Collect(Dlg)
                Return Result
            End Using
        End Function
    End Class

    Public Class CommonSaveFileDialog
        Inherits CommonFileDialog

        Protected Overrides Function Show(ByVal Owner As IWin32Window) As DialogResult
            Using Dlg As New SaveFileDialog With {.OverwritePrompt = True}
                Prepare(Dlg)
                Dim Result As DialogResult = Dlg.ShowDialog(Owner)
                If Result = DialogResult.OK Then Collect(Dlg)
                Return Result
            End Using
        End Function
    End Class
End Namespace
