<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShortcuts
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnAdd = New System.Windows.Forms.Button
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblShortcutFolder = New System.Windows.Forms.Label
        Me.grpShortcuts = New System.Windows.Forms.GroupBox
        Me.btnDelete = New System.Windows.Forms.Button
        Me.cboShortcuts = New System.Windows.Forms.ComboBox
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.lblFolder = New System.Windows.Forms.Label
        Me.grpShortcuts.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(238, 102)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Hinzufügen"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(9, 104)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(210, 20)
        Me.txtName.TabIndex = 3
        '
        'lblPrompt
        '
        Me.lblPrompt.AutoSize = True
        Me.lblPrompt.Location = New System.Drawing.Point(11, 87)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(79, 13)
        Me.lblPrompt.TabIndex = 2
        Me.lblPrompt.Text = "Shortcut name:"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(238, 195)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblShortcutFolder
        '
        Me.lblShortcutFolder.AutoSize = True
        Me.lblShortcutFolder.Location = New System.Drawing.Point(11, 9)
        Me.lblShortcutFolder.Name = "lblShortcutFolder"
        Me.lblShortcutFolder.Size = New System.Drawing.Size(39, 13)
        Me.lblShortcutFolder.TabIndex = 0
        Me.lblShortcutFolder.Text = "Folder:"
        '
        'grpShortcuts
        '
        Me.grpShortcuts.Controls.Add(Me.btnDelete)
        Me.grpShortcuts.Controls.Add(Me.cboShortcuts)
        Me.grpShortcuts.Location = New System.Drawing.Point(3, 130)
        Me.grpShortcuts.Name = "grpShortcuts"
        Me.grpShortcuts.Size = New System.Drawing.Size(314, 59)
        Me.grpShortcuts.TabIndex = 9
        Me.grpShortcuts.TabStop = False
        Me.grpShortcuts.Text = "Shortcuts"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(235, 19)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cboShortcuts
        '
        Me.cboShortcuts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShortcuts.FormattingEnabled = True
        Me.cboShortcuts.Location = New System.Drawing.Point(7, 21)
        Me.cboShortcuts.Name = "cboShortcuts"
        Me.cboShortcuts.Size = New System.Drawing.Size(210, 21)
        Me.cboShortcuts.TabIndex = 9
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.lblFolder)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(10, 26)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(303, 59)
        Me.FlowLayoutPanel1.TabIndex = 11
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFolder.Location = New System.Drawing.Point(3, 0)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(39, 13)
        Me.lblFolder.TabIndex = 0
        Me.lblFolder.Text = "Label1"
        '
        'frmShortcuts
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(320, 229)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.grpShortcuts)
        Me.Controls.Add(Me.lblShortcutFolder)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShortcuts"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Shortcuts"
        Me.grpShortcuts.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblShortcutFolder As System.Windows.Forms.Label
    Friend WithEvents grpShortcuts As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cboShortcuts As System.Windows.Forms.ComboBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblFolder As System.Windows.Forms.Label
End Class
