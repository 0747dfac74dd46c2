<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FOSplashScreen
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
    Friend WithEvents lblApplicationTitle As Label

    Friend WithEvents MainLayoutPanel As TableLayoutPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FOSplashScreen))
        Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblApplicationTitle = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblExit = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.lnklblOnlineSupport = New System.Windows.Forms.LinkLabel()
        Me.MainLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainLayoutPanel
        '
        resources.ApplyResources(Me.MainLayoutPanel, "MainLayoutPanel")
        Me.MainLayoutPanel.Controls.Add(Me.lblApplicationTitle, 1, 0)
        Me.MainLayoutPanel.Controls.Add(Me.TableLayoutPanel1, 1, 1)
        Me.MainLayoutPanel.Name = "MainLayoutPanel"
        '
        'lblApplicationTitle
        '
        resources.ApplyResources(Me.lblApplicationTitle, "lblApplicationTitle")
        Me.lblApplicationTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblApplicationTitle.Name = "lblApplicationTitle"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.Controls.Add(Me.lblExit, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCopyright, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblVersion, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCompany, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lnklblOnlineSupport, 0, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'lblExit
        '
        resources.ApplyResources(Me.lblExit, "lblExit")
        Me.lblExit.BackColor = System.Drawing.Color.Transparent
        Me.lblExit.ForeColor = System.Drawing.Color.Blue
        Me.lblExit.Name = "lblExit"
        '
        'lblCopyright
        '
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Name = "lblCopyright"
        '
        'lblVersion
        '
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Name = "lblVersion"
        '
        'lblCompany
        '
        resources.ApplyResources(Me.lblCompany, "lblCompany")
        Me.lblCompany.BackColor = System.Drawing.Color.Transparent
        Me.lblCompany.Name = "lblCompany"
        '
        'lnklblOnlineSupport
        '
        resources.ApplyResources(Me.lnklblOnlineSupport, "lnklblOnlineSupport")
        Me.lnklblOnlineSupport.Name = "lnklblOnlineSupport"
        Me.lnklblOnlineSupport.TabStop = True
        '
        'FOSplashScreen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.MainLayoutPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FOSplashScreen"
        Me.ShowInTaskbar = False
        Me.MainLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblCopyright As Label
    Friend WithEvents lnklblOnlineSupport As LinkLabel
    Friend WithEvents lblCompany As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblExit As Label
End Class
