Imports System.Windows.Forms

''' <summary>
''' Answers the dialogs that the program opens, in the order given, the way a user would: a timer
''' on the window's thread finds the dialog in front and hands it to the next answer. The captions
''' of the dialogs answered are kept in Seen.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Private ReadOnly Answers As Queue(Of Action(Of Form))
    Private ReadOnly Main As Form
    Private WithEvents Tick As New Timer With {.Interval = 50}
    Friend ReadOnly Seen As New List(Of String)

    Friend Sub New(ByVal Main As Form, ParamArray Answers() As Action(Of Form))
        Me.Main = Main
        Me.Answers = New Queue(Of Action(Of Form))(Answers)
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        If Answers.Count = 0 Then Exit Sub
        Dim Dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f IsNot Main AndAlso f.Visible AndAlso f.Modal)
        If Dialog Is Nothing Then Exit Sub
        Tick.Stop()
        Seen.Add(Dialog.GetType().Name & ":" & Dialog.Text)
        Answers.Dequeue()(Dialog)
        Tick.Start()
    End Sub

    ''' <summary>Closes the dialog with the given answer.</summary>
    Friend Shared Function Reply(ByVal Result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = Result
    End Function

    ''' <summary>Types Text into the input box and presses OK.</summary>
    Friend Shared Function Input(ByVal Text As String) As Action(Of Form)
        Return Sub(f)
                   DirectCast(f, FileOpenXL.MyInputBox).txtInput.Text = Text
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    ''' <summary>Picks Folder in the folder browser and presses OK.</summary>
    Friend Shared Function PickFolder(ByVal Folder As String) As Action(Of Form)
        Return Sub(f)
                   Dim Owner As Object = f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).GetValue(f)
                   Owner.GetType().GetField("selectedPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Owner, Folder)
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub
End Class
