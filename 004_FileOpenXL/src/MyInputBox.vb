''' <summary>
''' A small input dialog: a prompt, a text box with a default answer, OK and Cancel.
''' </summary>
Public Class MyInputBox
    Inherits System.Windows.Forms.Form
    Friend WithEvents lblPrompt As Label
    ''' <summary>
    ''' Friend so the caller can read the answer after ShowDialog returns, as the filter menu does
    ''' before its Using block disposes the box.
    ''' </summary>
    Friend WithEvents txtInput As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    ''' <summary>
    ''' Built in code: OK and Cancel carry a DialogResult, so clicking either closes the box shown
    ''' with ShowDialog and returns that result; AcceptButton and CancelButton give Enter and Esc
    ''' the same effect.
    ''' </summary>
    Public Sub New()
        lblPrompt = New Label With {.Location = New Point(12, 12), .Size = New Size(360, 36)}
        ' TabIndex 0 gives the text box the first focus, so the answer can be typed at once.
        txtInput = New TextBox With {.Location = New Point(12, 52), .Size = New Size(360, 22), .TabIndex = 0}
        btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(216, 84), .Size = New Size(75, 26), .TabIndex = 1}
        btnCancel = New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(297, 84), .Size = New Size(75, 26), .TabIndex = 2}
        Controls.AddRange({lblPrompt, txtInput, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(384, 120)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Friend Property Prompt As String
        Get
            Return lblPrompt.Text
        End Get
        Set(value As String)
            lblPrompt.Text = value
        End Set
    End Property

    Friend Property Title As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
        End Set
    End Property

    ''' <summary>The text shown, selected, when the box opens.</summary>
    Friend Property DefaultResponse As String
        Get
            Return txtInput.Text
        End Get
        Set(value As String)
            txtInput.Text = value
            ' Selecting after the text is set lets the first key typed replace the default answer.
            txtInput.SelectAll()
        End Set
    End Property
End Class
