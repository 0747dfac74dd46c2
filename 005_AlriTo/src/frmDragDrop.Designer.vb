<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDragDrop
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDragDrop))
        Me.cboSaveIn = New System.Windows.Forms.ComboBox()
        Me.btnSaveInBrowse = New System.Windows.Forms.Button()
        Me.lblSaveIn = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkSaveAtts = New System.Windows.Forms.CheckBox()
        Me.chkKeepInOL = New System.Windows.Forms.CheckBox()
        Me.gbxDrop = New System.Windows.Forms.GroupBox()
        Me.lblDrop = New System.Windows.Forms.Label()
        Me.DragDropToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblShortcuts = New System.Windows.Forms.Label()
        Me.drpShortcuts = New System.Windows.Forms.ComboBox()
        Me.gbxDrop.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboSaveIn
        '
        Me.cboSaveIn.DropDownWidth = 400
        Me.cboSaveIn.FormattingEnabled = True
        Me.cboSaveIn.Location = New System.Drawing.Point(11, 30)
        Me.cboSaveIn.Name = "cboSaveIn"
        Me.cboSaveIn.Size = New System.Drawing.Size(227, 21)
        Me.cboSaveIn.TabIndex = 1
        '
        'btnSaveInBrowse
        '
        Me.btnSaveInBrowse.Location = New System.Drawing.Point(240, 29)
        Me.btnSaveInBrowse.Name = "btnSaveInBrowse"
        Me.btnSaveInBrowse.Size = New System.Drawing.Size(28, 23)
        Me.btnSaveInBrowse.TabIndex = 2
        Me.btnSaveInBrowse.Text = "..."
        Me.btnSaveInBrowse.UseVisualStyleBackColor = True
        '
        'lblSaveIn
        '
        Me.lblSaveIn.AutoSize = True
        Me.lblSaveIn.Location = New System.Drawing.Point(8, 11)
        Me.lblSaveIn.Name = "lblSaveIn"
        Me.lblSaveIn.Size = New System.Drawing.Size(49, 13)
        Me.lblSaveIn.TabIndex = 0
        Me.lblSaveIn.Text = "Directory"
        '
        'chkSaveAtts
        '
        Me.chkSaveAtts.AutoSize = True
        Me.chkSaveAtts.Location = New System.Drawing.Point(12, 135)
        Me.chkSaveAtts.Name = "chkSaveAtts"
        Me.chkSaveAtts.Size = New System.Drawing.Size(198, 17)
        Me.chkSaveAtts.TabIndex = 6
        Me.chkSaveAtts.Text = "Save attachments separately as well"
        Me.chkSaveAtts.UseVisualStyleBackColor = True
        '
        'chkKeepInOL
        '
        Me.chkKeepInOL.AutoSize = True
        Me.chkKeepInOL.Location = New System.Drawing.Point(12, 112)
        Me.chkKeepInOL.Name = "chkKeepInOL"
        Me.chkKeepInOL.Size = New System.Drawing.Size(166, 17)
        Me.chkKeepInOL.TabIndex = 5
        Me.chkKeepInOL.Text = "Keep saved emails in Outlook"
        Me.chkKeepInOL.UseVisualStyleBackColor = True
        '
        'gbxDrop
        '
        Me.gbxDrop.Controls.Add(Me.lblDrop)
        Me.gbxDrop.Location = New System.Drawing.Point(12, 158)
        Me.gbxDrop.Name = "gbxDrop"
        Me.gbxDrop.Size = New System.Drawing.Size(166, 67)
        Me.gbxDrop.TabIndex = 7
        Me.gbxDrop.TabStop = False
        Me.gbxDrop.Text = "Drop here"
        '
        'lblDrop
        '
        Me.lblDrop.AllowDrop = True
        Me.lblDrop.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblDrop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDrop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrop.Location = New System.Drawing.Point(15, 16)
        Me.lblDrop.Name = "lblDrop"
        Me.lblDrop.Size = New System.Drawing.Size(134, 37)
        Me.lblDrop.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblProgress})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 236)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(280, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblProgress
        '
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(0, 17)
        '
        'btnCancel
        '
        Me.btnCancel.Enabled = False
        Me.btnCancel.Location = New System.Drawing.Point(193, 174)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 37)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblShortcuts
        '
        Me.lblShortcuts.AutoSize = True
        Me.lblShortcuts.Location = New System.Drawing.Point(9, 58)
        Me.lblShortcuts.Name = "lblShortcuts"
        Me.lblShortcuts.Size = New System.Drawing.Size(52, 13)
        Me.lblShortcuts.TabIndex = 3
        Me.lblShortcuts.Text = "Shortcuts"
        '
        'drpShortcuts
        '
        Me.drpShortcuts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.drpShortcuts.DropDownWidth = 257
        Me.drpShortcuts.FormattingEnabled = True
        Me.drpShortcuts.Location = New System.Drawing.Point(11, 80)
        Me.drpShortcuts.Name = "drpShortcuts"
        Me.drpShortcuts.Size = New System.Drawing.Size(257, 21)
        Me.drpShortcuts.TabIndex = 4
        '
        'frmDragDrop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(280, 258)
        Me.Controls.Add(Me.drpShortcuts)
        Me.Controls.Add(Me.lblShortcuts)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.chkSaveAtts)
        Me.Controls.Add(Me.chkKeepInOL)
        Me.Controls.Add(Me.gbxDrop)
        Me.Controls.Add(Me.cboSaveIn)
        Me.Controls.Add(Me.btnSaveInBrowse)
        Me.Controls.Add(Me.lblSaveIn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(157, 143)
        Me.Name = "frmDragDrop"
        Me.Text = "MailToFile - DragAndDrop"
        Me.TopMost = True
        Me.gbxDrop.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboSaveIn As ComboBox
    Friend WithEvents btnSaveInBrowse As Button
    Friend WithEvents lblSaveIn As Label
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents chkSaveAtts As CheckBox
    Friend WithEvents chkKeepInOL As CheckBox
    Friend WithEvents gbxDrop As GroupBox
    Friend WithEvents DragDropToolTips As ToolTip
    Friend WithEvents lblDrop As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblProgress As ToolStripStatusLabel
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblShortcuts As Label
    Friend WithEvents drpShortcuts As ComboBox
End Class
