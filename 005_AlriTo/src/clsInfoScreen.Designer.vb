<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsInfoScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsInfoScreen))
        Me.lblClose = New System.Windows.Forms.Label()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.lblRegister = New System.Windows.Forms.Label()
        Me.lblLicenseData = New System.Windows.Forms.Label()
        Me.lblLicensee = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblClose
        '
        Me.lblClose.BackColor = System.Drawing.Color.White
        Me.lblClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClose.ForeColor = System.Drawing.Color.Blue
        Me.lblClose.Location = New System.Drawing.Point(356, 265)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(90, 18)
        Me.lblClose.TabIndex = 1
        Me.lblClose.Text = "CLOSE"
        Me.lblClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLicense
        '
        Me.lblLicense.BackColor = System.Drawing.Color.White
        Me.lblLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicense.ForeColor = System.Drawing.Color.Blue
        Me.lblLicense.Location = New System.Drawing.Point(252, 265)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(98, 18)
        Me.lblLicense.TabIndex = 2
        Me.lblLicense.Text = "LICENSE"
        Me.lblLicense.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.BackColor = System.Drawing.Color.White
        Me.lblRegister.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegister.ForeColor = System.Drawing.Color.Blue
        Me.lblRegister.Location = New System.Drawing.Point(113, 265)
        Me.lblRegister.Name = "lblRegister"
        Me.lblRegister.Size = New System.Drawing.Size(67, 13)
        Me.lblRegister.TabIndex = 3
        Me.lblRegister.Text = "BESTEL NU"
        Me.lblRegister.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLicenseData
        '
        Me.lblLicenseData.BackColor = System.Drawing.Color.Transparent
        Me.lblLicenseData.Location = New System.Drawing.Point(154, 227)
        Me.lblLicenseData.Name = "lblLicenseData"
        Me.lblLicenseData.Size = New System.Drawing.Size(295, 34)
        Me.lblLicenseData.TabIndex = 4
        Me.lblLicenseData.Text = "lblLicenseData"
        '
        'lblLicensee
        '
        Me.lblLicensee.BackColor = System.Drawing.Color.Transparent
        Me.lblLicensee.Location = New System.Drawing.Point(154, 147)
        Me.lblLicensee.Name = "lblLicensee"
        Me.lblLicensee.Size = New System.Drawing.Size(295, 71)
        Me.lblLicensee.TabIndex = 5
        Me.lblLicensee.Text = "lblLicensee"
        Me.lblLicensee.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'clsInfoScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(453, 282)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblLicensee)
        Me.Controls.Add(Me.lblLicenseData)
        Me.Controls.Add(Me.lblRegister)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.lblClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "clsInfoScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NagScreen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents lblLicense As System.Windows.Forms.Label
    Friend WithEvents lblRegister As System.Windows.Forms.Label
    Friend WithEvents lblLicenseData As System.Windows.Forms.Label
    Friend WithEvents lblLicensee As System.Windows.Forms.Label
End Class
