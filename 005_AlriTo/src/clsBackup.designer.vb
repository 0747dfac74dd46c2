<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsBackup
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsBackup))
        Me.btnExit = New System.Windows.Forms.Button()
        Me.gbxBackup = New System.Windows.Forms.GroupBox()
        Me.btnRestoreBackup = New System.Windows.Forms.Button()
        Me.btnMakeBackup = New System.Windows.Forms.Button()
        Me.gbxBackup.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(403, 142)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'gbxBackup
        '
        Me.gbxBackup.Controls.Add(Me.btnRestoreBackup)
        Me.gbxBackup.Controls.Add(Me.btnMakeBackup)
        Me.gbxBackup.Location = New System.Drawing.Point(12, 12)
        Me.gbxBackup.Name = "gbxBackup"
        Me.gbxBackup.Size = New System.Drawing.Size(466, 114)
        Me.gbxBackup.TabIndex = 0
        Me.gbxBackup.TabStop = False
        Me.gbxBackup.Text = "Datensicherung und Wiederherstellung der MailToFile Registry-Einstellungen"
        '
        'btnRestoreBackup
        '
        Me.btnRestoreBackup.Location = New System.Drawing.Point(20, 71)
        Me.btnRestoreBackup.Name = "btnRestoreBackup"
        Me.btnRestoreBackup.Size = New System.Drawing.Size(200, 23)
        Me.btnRestoreBackup.TabIndex = 1
        Me.btnRestoreBackup.Text = "&Restore backup"
        Me.btnRestoreBackup.UseVisualStyleBackColor = True
        '
        'btnMakeBackup
        '
        Me.btnMakeBackup.Location = New System.Drawing.Point(20, 29)
        Me.btnMakeBackup.Name = "btnMakeBackup"
        Me.btnMakeBackup.Size = New System.Drawing.Size(200, 23)
        Me.btnMakeBackup.TabIndex = 0
        Me.btnMakeBackup.Text = "&Make backup"
        Me.btnMakeBackup.UseVisualStyleBackColor = True
        '
        'clsBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(490, 177)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.gbxBackup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsBackup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup/Restore"
        Me.gbxBackup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents gbxBackup As System.Windows.Forms.GroupBox
    Friend WithEvents btnRestoreBackup As System.Windows.Forms.Button
    Friend WithEvents btnMakeBackup As System.Windows.Forms.Button
End Class
