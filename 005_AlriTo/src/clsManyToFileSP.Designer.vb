<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsManyToFileSP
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsManyToFileSP))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grpRange = New System.Windows.Forms.GroupBox()
        Me.txtTill = New System.Windows.Forms.TextBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.lblRangeTill = New System.Windows.Forms.Label()
        Me.lblRangeFrom = New System.Windows.Forms.Label()
        Me.chkRange = New System.Windows.Forms.CheckBox()
        Me.chkOutlookSubfolders = New System.Windows.Forms.CheckBox()
        Me.btnOutlookFolder = New System.Windows.Forms.Button()
        Me.txtOutlookFolder = New System.Windows.Forms.TextBox()
        Me.lblOutlookFolder = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboFavsSub2 = New System.Windows.Forms.ComboBox()
        Me.cboFavsSub1 = New System.Windows.Forms.ComboBox()
        Me.cboFavsFolder = New System.Windows.Forms.ComboBox()
        Me.btnDirectory = New System.Windows.Forms.Button()
        Me.txtDirectory = New System.Windows.Forms.TextBox()
        Me.lblDirectory = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.dtpTill = New System.Windows.Forms.DateTimePicker()
        Me.lblPeriodTill = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblPeriodFrom = New System.Windows.Forms.Label()
        Me.chkPeriod = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkAttachmentsSave = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ManyToFileTooltips = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.grpRange.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grpRange)
        Me.GroupBox1.Controls.Add(Me.chkOutlookSubfolders)
        Me.GroupBox1.Controls.Add(Me.btnOutlookFolder)
        Me.GroupBox1.Controls.Add(Me.txtOutlookFolder)
        Me.GroupBox1.Controls.Add(Me.lblOutlookFolder)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(643, 95)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'grpRange
        '
        Me.grpRange.Controls.Add(Me.txtTill)
        Me.grpRange.Controls.Add(Me.txtFrom)
        Me.grpRange.Controls.Add(Me.lblRangeTill)
        Me.grpRange.Controls.Add(Me.lblRangeFrom)
        Me.grpRange.Controls.Add(Me.chkRange)
        Me.grpRange.Location = New System.Drawing.Point(311, 59)
        Me.grpRange.Name = "grpRange"
        Me.grpRange.Size = New System.Drawing.Size(317, 36)
        Me.grpRange.TabIndex = 4
        Me.grpRange.TabStop = False
        Me.grpRange.Visible = False
        '
        'txtTill
        '
        Me.txtTill.Enabled = False
        Me.txtTill.Location = New System.Drawing.Point(253, 10)
        Me.txtTill.Name = "txtTill"
        Me.txtTill.Size = New System.Drawing.Size(36, 20)
        Me.txtTill.TabIndex = 4
        '
        'txtFrom
        '
        Me.txtFrom.Enabled = False
        Me.txtFrom.Location = New System.Drawing.Point(133, 10)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(36, 20)
        Me.txtFrom.TabIndex = 2
        '
        'lblRangeTill
        '
        Me.lblRangeTill.AutoSize = True
        Me.lblRangeTill.Enabled = False
        Me.lblRangeTill.Location = New System.Drawing.Point(192, 13)
        Me.lblRangeTill.Name = "lblRangeTill"
        Me.lblRangeTill.Size = New System.Drawing.Size(55, 13)
        Me.lblRangeTill.TabIndex = 3
        Me.lblRangeTill.Text = "jusque'au:"
        Me.lblRangeTill.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRangeFrom
        '
        Me.lblRangeFrom.AutoSize = True
        Me.lblRangeFrom.Enabled = False
        Me.lblRangeFrom.Location = New System.Drawing.Point(99, 13)
        Me.lblRangeFrom.Name = "lblRangeFrom"
        Me.lblRangeFrom.Size = New System.Drawing.Size(28, 13)
        Me.lblRangeFrom.TabIndex = 1
        Me.lblRangeFrom.Text = "van:"
        Me.lblRangeFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkRange
        '
        Me.chkRange.AutoSize = True
        Me.chkRange.Location = New System.Drawing.Point(13, 12)
        Me.chkRange.Name = "chkRange"
        Me.chkRange.Size = New System.Drawing.Size(58, 17)
        Me.chkRange.TabIndex = 0
        Me.chkRange.Text = "Range"
        Me.chkRange.UseVisualStyleBackColor = True
        '
        'chkOutlookSubfolders
        '
        Me.chkOutlookSubfolders.AutoSize = True
        Me.chkOutlookSubfolders.Location = New System.Drawing.Point(15, 60)
        Me.chkOutlookSubfolders.Name = "chkOutlookSubfolders"
        Me.chkOutlookSubfolders.Size = New System.Drawing.Size(123, 17)
        Me.chkOutlookSubfolders.TabIndex = 3
        Me.chkOutlookSubfolders.Text = "Inclusief submappen"
        Me.chkOutlookSubfolders.UseVisualStyleBackColor = True
        '
        'btnOutlookFolder
        '
        Me.btnOutlookFolder.Location = New System.Drawing.Point(521, 34)
        Me.btnOutlookFolder.Name = "btnOutlookFolder"
        Me.btnOutlookFolder.Size = New System.Drawing.Size(107, 20)
        Me.btnOutlookFolder.TabIndex = 2
        Me.btnOutlookFolder.Text = "&Bladeren"
        Me.btnOutlookFolder.UseVisualStyleBackColor = True
        '
        'txtOutlookFolder
        '
        Me.txtOutlookFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtOutlookFolder.Enabled = False
        Me.txtOutlookFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOutlookFolder.Location = New System.Drawing.Point(15, 34)
        Me.txtOutlookFolder.Name = "txtOutlookFolder"
        Me.txtOutlookFolder.Size = New System.Drawing.Size(502, 20)
        Me.txtOutlookFolder.TabIndex = 1
        '
        'lblOutlookFolder
        '
        Me.lblOutlookFolder.AutoSize = True
        Me.lblOutlookFolder.Location = New System.Drawing.Point(12, 18)
        Me.lblOutlookFolder.Name = "lblOutlookFolder"
        Me.lblOutlookFolder.Size = New System.Drawing.Size(198, 13)
        Me.lblOutlookFolder.TabIndex = 0
        Me.lblOutlookFolder.Text = "Welke map in Outlook wilt u archiveren?"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboFavsSub2)
        Me.GroupBox2.Controls.Add(Me.cboFavsSub1)
        Me.GroupBox2.Controls.Add(Me.cboFavsFolder)
        Me.GroupBox2.Controls.Add(Me.btnDirectory)
        Me.GroupBox2.Controls.Add(Me.txtDirectory)
        Me.GroupBox2.Controls.Add(Me.lblDirectory)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 102)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(643, 125)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'cboFavsSub2
        '
        Me.cboFavsSub2.FormattingEnabled = True
        Me.cboFavsSub2.Location = New System.Drawing.Point(428, 45)
        Me.cboFavsSub2.Name = "cboFavsSub2"
        Me.cboFavsSub2.Size = New System.Drawing.Size(200, 21)
        Me.cboFavsSub2.Sorted = True
        Me.cboFavsSub2.TabIndex = 3
        '
        'cboFavsSub1
        '
        Me.cboFavsSub1.FormattingEnabled = True
        Me.cboFavsSub1.Location = New System.Drawing.Point(222, 45)
        Me.cboFavsSub1.Name = "cboFavsSub1"
        Me.cboFavsSub1.Size = New System.Drawing.Size(200, 21)
        Me.cboFavsSub1.Sorted = True
        Me.cboFavsSub1.TabIndex = 2
        '
        'cboFavsFolder
        '
        Me.cboFavsFolder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFavsFolder.FormattingEnabled = True
        Me.cboFavsFolder.Location = New System.Drawing.Point(16, 45)
        Me.cboFavsFolder.Name = "cboFavsFolder"
        Me.cboFavsFolder.Size = New System.Drawing.Size(200, 21)
        Me.cboFavsFolder.Sorted = True
        Me.cboFavsFolder.TabIndex = 1
        '
        'btnDirectory
        '
        Me.btnDirectory.Location = New System.Drawing.Point(601, 82)
        Me.btnDirectory.Name = "btnDirectory"
        Me.btnDirectory.Size = New System.Drawing.Size(27, 20)
        Me.btnDirectory.TabIndex = 5
        Me.btnDirectory.Text = "..."
        Me.btnDirectory.UseVisualStyleBackColor = True
        '
        'txtDirectory
        '
        Me.txtDirectory.Location = New System.Drawing.Point(15, 82)
        Me.txtDirectory.Name = "txtDirectory"
        Me.txtDirectory.Size = New System.Drawing.Size(587, 20)
        Me.txtDirectory.TabIndex = 4
        '
        'lblDirectory
        '
        Me.lblDirectory.AutoSize = True
        Me.lblDirectory.Location = New System.Drawing.Point(12, 16)
        Me.lblDirectory.Name = "lblDirectory"
        Me.lblDirectory.Size = New System.Drawing.Size(280, 13)
        Me.lblDirectory.TabIndex = 0
        Me.lblDirectory.Text = "In welke directory moeten de e-mails opgeslagen worden?"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.dtpTill)
        Me.GroupBox3.Controls.Add(Me.lblPeriodTill)
        Me.GroupBox3.Controls.Add(Me.dtpFrom)
        Me.GroupBox3.Controls.Add(Me.lblPeriodFrom)
        Me.GroupBox3.Controls.Add(Me.chkPeriod)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 233)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(643, 70)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'dtpTill
        '
        Me.dtpTill.Enabled = False
        Me.dtpTill.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTill.Location = New System.Drawing.Point(257, 39)
        Me.dtpTill.Name = "dtpTill"
        Me.dtpTill.Size = New System.Drawing.Size(100, 20)
        Me.dtpTill.TabIndex = 4
        '
        'lblPeriodTill
        '
        Me.lblPeriodTill.AutoSize = True
        Me.lblPeriodTill.Enabled = False
        Me.lblPeriodTill.Location = New System.Drawing.Point(196, 43)
        Me.lblPeriodTill.Name = "lblPeriodTill"
        Me.lblPeriodTill.Size = New System.Drawing.Size(55, 13)
        Me.lblPeriodTill.TabIndex = 3
        Me.lblPeriodTill.Text = "jusque'au:"
        '
        'dtpFrom
        '
        Me.dtpFrom.Enabled = False
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(82, 39)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(100, 20)
        Me.dtpFrom.TabIndex = 2
        Me.dtpFrom.Value = New Date(2013, 8, 27, 0, 0, 0, 0)
        '
        'lblPeriodFrom
        '
        Me.lblPeriodFrom.AutoSize = True
        Me.lblPeriodFrom.Enabled = False
        Me.lblPeriodFrom.Location = New System.Drawing.Point(39, 43)
        Me.lblPeriodFrom.Name = "lblPeriodFrom"
        Me.lblPeriodFrom.Size = New System.Drawing.Size(28, 13)
        Me.lblPeriodFrom.TabIndex = 1
        Me.lblPeriodFrom.Text = "van:"
        '
        'chkPeriod
        '
        Me.chkPeriod.AutoSize = True
        Me.chkPeriod.Location = New System.Drawing.Point(15, 19)
        Me.chkPeriod.Name = "chkPeriod"
        Me.chkPeriod.Size = New System.Drawing.Size(210, 17)
        Me.chkPeriod.TabIndex = 0
        Me.chkPeriod.Text = "Alleen e-mails verzonden in de periode:"
        Me.chkPeriod.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkAttachmentsSave)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 309)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(271, 49)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        '
        'chkAttachmentsSave
        '
        Me.chkAttachmentsSave.AutoSize = True
        Me.chkAttachmentsSave.Location = New System.Drawing.Point(15, 19)
        Me.chkAttachmentsSave.Name = "chkAttachmentsSave"
        Me.chkAttachmentsSave.Size = New System.Drawing.Size(169, 17)
        Me.chkAttachmentsSave.TabIndex = 0
        Me.chkAttachmentsSave.Text = "Attachments ook mee opslaan"
        Me.chkAttachmentsSave.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(425, 327)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 31)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(551, 327)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 31)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'clsManyToFileSP
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(667, 369)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "clsManyToFileSP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VeelToFile: archiveer Outlook-map"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpRange.ResumeLayout(False)
        Me.grpRange.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOutlookSubfolders As System.Windows.Forms.CheckBox
    Friend WithEvents btnOutlookFolder As System.Windows.Forms.Button
    Friend WithEvents txtOutlookFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblOutlookFolder As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDirectory As System.Windows.Forms.Button
    Friend WithEvents txtDirectory As System.Windows.Forms.TextBox
    Friend WithEvents lblDirectory As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents dtpTill As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblPeriodTill As System.Windows.Forms.Label
    Friend WithEvents lblPeriodFrom As System.Windows.Forms.Label
    Friend WithEvents chkPeriod As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAttachmentsSave As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ManyToFileTooltips As System.Windows.Forms.ToolTip
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpRange As System.Windows.Forms.GroupBox
    Friend WithEvents txtTill As System.Windows.Forms.TextBox
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblRangeTill As System.Windows.Forms.Label
    Friend WithEvents lblRangeFrom As System.Windows.Forms.Label
    Friend WithEvents chkRange As System.Windows.Forms.CheckBox
    Friend WithEvents cboFavsSub2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboFavsSub1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboFavsFolder As System.Windows.Forms.ComboBox
End Class
