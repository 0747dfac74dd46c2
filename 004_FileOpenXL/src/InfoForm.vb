''' <summary>
''' Information window that Button1_Click hides rather than closes; on its first Load it sits 20
''' pixels right of and below pMainScreenLeft/pMainScreenTop, and _loaded, set in Finally even on
''' error, stops later loads from moving it.
''' </summary>
Public Class InfoForm
    Private _loaded As Boolean = False

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Me.Hide()
    End Sub

    Private Sub InfoForm_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

    End Sub

    Private Sub InfoForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If _loaded = True Then Exit Sub
            Me.Left = pMainScreenLeft + 20
            Me.Top = pMainScreenTop + 20
        Catch ex As Exception
        Finally
            _loaded = True
        End Try
    End Sub

End Class
