<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsLecagy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsLecagy))
        Me.lblDirectory = New System.Windows.Forms.Label()
        Me.txtDirectory = New System.Windows.Forms.TextBox()
        Me.btnDirectory = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.LegacyToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkFiles = New System.Windows.Forms.CheckBox()
        Me.chkFast = New System.Windows.Forms.CheckBox()
        Me.chkAttachmentsSave = New System.Windows.Forms.CheckBox()
        Me.chkSubdirs = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDirectory
        '
        Me.lblDirectory.AutoSize = True
        Me.lblDirectory.Location = New System.Drawing.Point(12, 9)
        Me.lblDirectory.Name = "lblDirectory"
        Me.lblDirectory.Size = New System.Drawing.Size(274, 13)
        Me.lblDirectory.TabIndex = 0
        Me.lblDirectory.Text = "In welke directory wilt u de email-bestanden hernoemen?"
        '
        'txtDirectory
        '
        Me.txtDirectory.Location = New System.Drawing.Point(15, 25)
        Me.txtDirectory.Name = "txtDirectory"
        Me.txtDirectory.Size = New System.Drawing.Size(515, 20)
        Me.txtDirectory.TabIndex = 1
        '
        'btnDirectory
        '
        Me.btnDirectory.Location = New System.Drawing.Point(531, 24)
        Me.btnDirectory.Name = "btnDirectory"
        Me.btnDirectory.Size = New System.Drawing.Size(31, 21)
        Me.btnDirectory.TabIndex = 2
        Me.btnDirectory.Text = "..."
        Me.btnDirectory.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(457, 91)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 31)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(331, 91)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 31)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkFiles)
        Me.GroupBox1.Controls.Add(Me.chkFast)
        Me.GroupBox1.Controls.Add(Me.chkAttachmentsSave)
        Me.GroupBox1.Controls.Add(Me.chkSubdirs)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 51)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(300, 71)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'chkFiles
        '
        Me.chkFiles.AutoSize = True
        Me.chkFiles.Location = New System.Drawing.Point(137, 17)
        Me.chkFiles.Name = "chkFiles"
        Me.chkFiles.Size = New System.Drawing.Size(78, 17)
        Me.chkFiles.TabIndex = 1
        Me.chkFiles.Text = "Check files"
        Me.chkFiles.UseVisualStyleBackColor = True
        '
        'chkFast
        '
        Me.chkFast.AutoSize = True
        Me.chkFast.Location = New System.Drawing.Point(15, 17)
        Me.chkFast.Name = "chkFast"
        Me.chkFast.Size = New System.Drawing.Size(47, 17)
        Me.chkFast.TabIndex = 0
        Me.chkFast.Text = "Snel"
        Me.chkFast.UseVisualStyleBackColor = True
        '
        'chkAttachmentsSave
        '
        Me.chkAttachmentsSave.AutoSize = True
        Me.chkAttachmentsSave.Location = New System.Drawing.Point(15, 63)
        Me.chkAttachmentsSave.Name = "chkAttachmentsSave"
        Me.chkAttachmentsSave.Size = New System.Drawing.Size(169, 17)
        Me.chkAttachmentsSave.TabIndex = 3
        Me.chkAttachmentsSave.Text = "Attachments ook mee opslaan"
        Me.chkAttachmentsSave.UseVisualStyleBackColor = True
        Me.chkAttachmentsSave.Visible = False
        '
        'chkSubdirs
        '
        Me.chkSubdirs.AutoSize = True
        Me.chkSubdirs.Checked = True
        Me.chkSubdirs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubdirs.Location = New System.Drawing.Point(15, 40)
        Me.chkSubdirs.Name = "chkSubdirs"
        Me.chkSubdirs.Size = New System.Drawing.Size(123, 17)
        Me.chkSubdirs.TabIndex = 2
        Me.chkSubdirs.Text = "Inclusief submappen"
        Me.chkSubdirs.UseVisualStyleBackColor = True
        '
        'clsLecagy
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(574, 134)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnDirectory)
        Me.Controls.Add(Me.txtDirectory)
        Me.Controls.Add(Me.lblDirectory)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsLecagy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Email-bestanden hernoemen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDirectory As Label
    Friend WithEvents txtDirectory As TextBox
    Friend WithEvents btnDirectory As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents LegacyToolTips As ToolTip
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkAttachmentsSave As CheckBox
    Friend WithEvents chkSubdirs As CheckBox
    Friend WithEvents chkFast As CheckBox
    Friend WithEvents chkFiles As CheckBox
End Class
