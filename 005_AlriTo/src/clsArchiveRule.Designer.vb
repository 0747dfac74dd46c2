<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsArchiveRule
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsArchiveRule))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.chkOutlookSubfolders = New System.Windows.Forms.CheckBox()
    Me.btnOutlookFolder = New System.Windows.Forms.Button()
    Me.txtOutlookFolder = New System.Windows.Forms.TextBox()
    Me.lblOutlookFolder = New System.Windows.Forms.Label()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.cboScheduleDays = New System.Windows.Forms.ComboBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.dtpTime = New System.Windows.Forms.DateTimePicker()
    Me.lblPeriodFrom = New System.Windows.Forms.Label()
    Me.btnSave = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.ArchiveRuleTooltips = New System.Windows.Forms.ToolTip(Me.components)
    Me.txtRuleDoc = New System.Windows.Forms.TextBox()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.btnOpen = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.btnSelectRuleDoc = New System.Windows.Forms.Button()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.btnOpenExisting = New System.Windows.Forms.Button()
    Me.btnMakeNew = New System.Windows.Forms.Button()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.chkOutlookSubfolders)
    Me.GroupBox1.Controls.Add(Me.btnOutlookFolder)
    Me.GroupBox1.Controls.Add(Me.txtOutlookFolder)
    Me.GroupBox1.Controls.Add(Me.lblOutlookFolder)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 10)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(577, 87)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Select an Outlook folder"
    '
    'chkOutlookSubfolders
    '
    Me.chkOutlookSubfolders.AutoSize = True
    Me.chkOutlookSubfolders.Location = New System.Drawing.Point(15, 60)
    Me.chkOutlookSubfolders.Name = "chkOutlookSubfolders"
    Me.chkOutlookSubfolders.Size = New System.Drawing.Size(160, 17)
    Me.chkOutlookSubfolders.TabIndex = 3
    Me.chkOutlookSubfolders.Text = "Including Outlook subfolders"
    Me.chkOutlookSubfolders.UseVisualStyleBackColor = True
    '
    'btnOutlookFolder
    '
    Me.btnOutlookFolder.Location = New System.Drawing.Point(501, 34)
    Me.btnOutlookFolder.Name = "btnOutlookFolder"
    Me.btnOutlookFolder.Size = New System.Drawing.Size(60, 20)
    Me.btnOutlookFolder.TabIndex = 2
    Me.btnOutlookFolder.Text = "&Browse"
    Me.btnOutlookFolder.UseVisualStyleBackColor = True
    '
    'txtOutlookFolder
    '
    Me.txtOutlookFolder.BackColor = System.Drawing.SystemColors.Window
    Me.txtOutlookFolder.Enabled = False
    Me.txtOutlookFolder.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtOutlookFolder.Location = New System.Drawing.Point(15, 34)
    Me.txtOutlookFolder.Name = "txtOutlookFolder"
    Me.txtOutlookFolder.Size = New System.Drawing.Size(486, 20)
    Me.txtOutlookFolder.TabIndex = 1
    '
    'lblOutlookFolder
    '
    Me.lblOutlookFolder.AutoSize = True
    Me.lblOutlookFolder.Location = New System.Drawing.Point(12, 18)
    Me.lblOutlookFolder.Name = "lblOutlookFolder"
    Me.lblOutlookFolder.Size = New System.Drawing.Size(201, 13)
    Me.lblOutlookFolder.TabIndex = 0
    Me.lblOutlookFolder.Text = "Auto archive emails in this Outlook folder:"
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.cboScheduleDays)
    Me.GroupBox3.Controls.Add(Me.Label2)
    Me.GroupBox3.Controls.Add(Me.dtpTime)
    Me.GroupBox3.Controls.Add(Me.lblPeriodFrom)
    Me.GroupBox3.Location = New System.Drawing.Point(11, 267)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(577, 70)
    Me.GroupBox3.TabIndex = 3
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Schedule archiving"
    '
    'cboScheduleDays
    '
    Me.cboScheduleDays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboScheduleDays.FormattingEnabled = True
    Me.cboScheduleDays.Items.AddRange(New Object() {"", "Always", "Daily", "Weekdays", "Weekend Days", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"})
    Me.cboScheduleDays.Location = New System.Drawing.Point(15, 36)
    Me.cboScheduleDays.Name = "cboScheduleDays"
    Me.cboScheduleDays.Size = New System.Drawing.Size(201, 21)
    Me.cboScheduleDays.TabIndex = 1
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(12, 20)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(150, 13)
    Me.Label2.TabIndex = 0
    Me.Label2.Text = "Start archiving process during:"
    '
    'dtpTime
    '
    Me.dtpTime.CustomFormat = "HH:mm"
    Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
    Me.dtpTime.Location = New System.Drawing.Point(287, 36)
    Me.dtpTime.Name = "dtpTime"
    Me.dtpTime.ShowUpDown = True
    Me.dtpTime.Size = New System.Drawing.Size(100, 20)
    Me.dtpTime.TabIndex = 3
    Me.ArchiveRuleTooltips.SetToolTip(Me.dtpTime, "Enter ""00:00"" to skip")
    Me.dtpTime.Value = New Date(2019, 8, 22, 13, 17, 0, 0)
    '
    'lblPeriodFrom
    '
    Me.lblPeriodFrom.AutoSize = True
    Me.lblPeriodFrom.Enabled = False
    Me.lblPeriodFrom.Location = New System.Drawing.Point(262, 39)
    Me.lblPeriodFrom.Name = "lblPeriodFrom"
    Me.lblPeriodFrom.Size = New System.Drawing.Size(19, 13)
    Me.lblPeriodFrom.TabIndex = 2
    Me.lblPeriodFrom.Text = "at:"
    '
    'btnSave
    '
    Me.btnSave.Enabled = False
    Me.btnSave.Location = New System.Drawing.Point(341, 354)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(104, 31)
    Me.btnSave.TabIndex = 4
    Me.btnSave.Text = "Save"
    Me.btnSave.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(481, 354)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(104, 31)
    Me.btnCancel.TabIndex = 5
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'txtRuleDoc
    '
    Me.txtRuleDoc.BackColor = System.Drawing.SystemColors.Window
    Me.txtRuleDoc.Enabled = False
    Me.txtRuleDoc.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtRuleDoc.Location = New System.Drawing.Point(15, 37)
    Me.txtRuleDoc.Name = "txtRuleDoc"
    Me.txtRuleDoc.Size = New System.Drawing.Size(486, 20)
    Me.txtRuleDoc.TabIndex = 1
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.btnOpen)
    Me.GroupBox2.Controls.Add(Me.Label1)
    Me.GroupBox2.Controls.Add(Me.btnSelectRuleDoc)
    Me.GroupBox2.Controls.Add(Me.txtRuleDoc)
    Me.GroupBox2.Location = New System.Drawing.Point(12, 164)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(577, 96)
    Me.GroupBox2.TabIndex = 2
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Select a Rule Document"
    '
    'btnOpen
    '
    Me.btnOpen.Enabled = False
    Me.btnOpen.Location = New System.Drawing.Point(15, 63)
    Me.btnOpen.Name = "btnOpen"
    Me.btnOpen.Size = New System.Drawing.Size(90, 21)
    Me.btnOpen.TabIndex = 3
    Me.btnOpen.Text = "O&pen..."
    Me.btnOpen.UseVisualStyleBackColor = True
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(12, 20)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(125, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Use this Rule Document:"
    '
    'btnSelectRuleDoc
    '
    Me.btnSelectRuleDoc.Location = New System.Drawing.Point(501, 36)
    Me.btnSelectRuleDoc.Name = "btnSelectRuleDoc"
    Me.btnSelectRuleDoc.Size = New System.Drawing.Size(60, 21)
    Me.btnSelectRuleDoc.TabIndex = 2
    Me.btnSelectRuleDoc.Text = "&Browse"
    Me.btnSelectRuleDoc.UseVisualStyleBackColor = True
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.btnOpenExisting)
    Me.GroupBox4.Controls.Add(Me.btnMakeNew)
    Me.GroupBox4.Location = New System.Drawing.Point(12, 103)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(577, 55)
    Me.GroupBox4.TabIndex = 1
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Make or open a Rule Document"
    '
    'btnOpenExisting
    '
    Me.btnOpenExisting.Location = New System.Drawing.Point(192, 19)
    Me.btnOpenExisting.Name = "btnOpenExisting"
    Me.btnOpenExisting.Size = New System.Drawing.Size(90, 21)
    Me.btnOpenExisting.TabIndex = 1
    Me.btnOpenExisting.Text = "&Open existing..."
    Me.btnOpenExisting.UseVisualStyleBackColor = True
    '
    'btnMakeNew
    '
    Me.btnMakeNew.Location = New System.Drawing.Point(15, 19)
    Me.btnMakeNew.Name = "btnMakeNew"
    Me.btnMakeNew.Size = New System.Drawing.Size(90, 21)
    Me.btnMakeNew.TabIndex = 0
    Me.btnMakeNew.Text = "&Make new..."
    Me.btnMakeNew.UseVisualStyleBackColor = True
    '
    'clsArchiveRule
    '
    Me.AcceptButton = Me.btnSave
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.AutoSize = True
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(598, 397)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnSave)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "clsArchiveRule"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Add/Edit Auto Archive Rule"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox4.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents chkOutlookSubfolders As System.Windows.Forms.CheckBox
  Friend WithEvents btnOutlookFolder As System.Windows.Forms.Button
  Friend WithEvents txtOutlookFolder As System.Windows.Forms.TextBox
  Friend WithEvents lblOutlookFolder As System.Windows.Forms.Label
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents lblPeriodFrom As System.Windows.Forms.Label
  Friend WithEvents btnSave As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents ArchiveRuleTooltips As System.Windows.Forms.ToolTip
  Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
  Friend WithEvents cboScheduleDays As System.Windows.Forms.ComboBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents txtRuleDoc As System.Windows.Forms.TextBox
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents btnSelectRuleDoc As System.Windows.Forms.Button
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents btnOpenExisting As System.Windows.Forms.Button
  Friend WithEvents btnMakeNew As System.Windows.Forms.Button
  Friend WithEvents btnOpen As System.Windows.Forms.Button
End Class
