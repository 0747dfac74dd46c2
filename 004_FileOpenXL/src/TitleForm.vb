''' <summary>
''' Asks for a mail's new subject when it is renamed (MainScreen.RunFileEditRenameCommand).
''' </summary>
Public Class TitleForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Friend, so code in the same assembly can put the current subject in and read the new one
    ''' back.
    ''' </summary>
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    ''' <summary>
    ''' Laid out like MyInputBox but without a prompt: OK and Cancel close the modal form with their
    ''' DialogResult, and Enter and Esc act through AcceptButton and CancelButton.
    ''' </summary>
    Public Sub New()
        txtSubject = New TextBox With {.Location = New Point(12, 12), .Size = New Size(460, 22), .TabIndex = 0}
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(316, 44), .Size = New Size(75, 26), .TabIndex = 1}
        btnCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(397, 44), .Size = New Size(75, 26), .TabIndex = 2}
        Controls.AddRange({txtSubject, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(484, 80)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
