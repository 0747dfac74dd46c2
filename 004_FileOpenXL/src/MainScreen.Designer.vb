<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainScreen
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
        Me.mi_MsgFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_MailID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Title = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Subject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_From = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_To = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_CC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_BCC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_MailToFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_InOut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_OutlookVersion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_WindowsVersion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Attachments = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_DBRef = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Database = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Body = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Conversation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_Location = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_MsgName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.mi_HTMLBody = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tscbDirectories = New System.Windows.Forms.ToolStripComboBox()
        Me.tscbShortcuts = New System.Windows.Forms.ToolStripComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.tv = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.dgvMsgData = New System.Windows.Forms.DataGridView()
        Me.lblAttachments = New System.Windows.Forms.Label()
        Me.rtbBody = New System.Windows.Forms.RichTextBox()
        Me.brwHTMLBody = New System.Windows.Forms.WebBrowser()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopyMails = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFindText = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshEmailsIncurrentFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayHTMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyPathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindEmailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutFileOpenXmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshContextMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindContextMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFolderContextMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2Info = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2OpenFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2OpenMsgfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2CopyMsgfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2CopyPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.context2EditMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2EditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2EditDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.context2EditRename = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dgvMsgData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.tsmiEdit, Me.SearchToolStripMenuItem, Me.ViewToolStripMenuItem, Me.FindEmailsToolStripMenuItem, Me.HelpMenuToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiOpen, Me.tsmiCopyMails, Me.tsmiPrint, Me.tsmiExport, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'tsmiOpen
        '
        Me.tsmiOpen.Name = "tsmiOpen"
        Me.tsmiOpen.Text = "&Open"
        '
        'tsmiCopyMails
        '
        Me.tsmiCopyMails.Name = "tsmiCopyMails"
        Me.tsmiCopyMails.Text = "Copy mails to clipboard"
        Me.tsmiCopyMails.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        '
        'tsmiPrint
        '
        Me.tsmiPrint.Name = "tsmiPrint"
        Me.tsmiPrint.Text = "&Print"
        Me.tsmiPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        '
        'tsmiExport
        '
        Me.tsmiExport.Name = "tsmiExport"
        Me.tsmiExport.Text = "&Export to Excel"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'tsmiEdit
        '
        Me.tsmiEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiMove, Me.tsmiCopy, Me.tsmiDelete, Me.tsmiRename})
        Me.tsmiEdit.Name = "tsmiEdit"
        Me.tsmiEdit.Text = "&Edit"
        '
        'tsmiMove
        '
        Me.tsmiMove.Name = "tsmiMove"
        Me.tsmiMove.Text = "&Move..."
        '
        'tsmiCopy
        '
        Me.tsmiCopy.Name = "tsmiCopy"
        Me.tsmiCopy.Text = "&Copy..."
        '
        'tsmiDelete
        '
        Me.tsmiDelete.Name = "tsmiDelete"
        Me.tsmiDelete.Text = "&Delete"
        '
        'tsmiRename
        '
        Me.tsmiRename.Name = "tsmiRename"
        Me.tsmiRename.Text = "&Rename..."
        Me.tsmiRename.ShortcutKeys = CType((System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiFind, Me.tsmiFindText, Me.FilterDataToolStripMenuItem})
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Text = "&Search"
        '
        'tsmiFind
        '
        Me.tsmiFind.Name = "tsmiFind"
        Me.tsmiFind.Text = "&Find..."
        Me.tsmiFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        '
        'tsmiFindText
        '
        Me.tsmiFindText.Name = "tsmiFindText"
        Me.tsmiFindText.Text = "Find &text in message..."
        Me.tsmiFindText.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        '
        'FilterDataToolStripMenuItem
        '
        Me.FilterDataToolStripMenuItem.Name = "FilterDataToolStripMenuItem"
        Me.FilterDataToolStripMenuItem.Text = "F&ilter..."
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiRefresh, Me.RefreshEmailsIncurrentFolderToolStripMenuItem, Me.DisplayHTMLToolStripMenuItem, Me.CopyPathToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'tsmiRefresh
        '
        Me.tsmiRefresh.Name = "tsmiRefresh"
        Me.tsmiRefresh.Text = "&Refresh"
        Me.tsmiRefresh.ShortcutKeys = CType((System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        '
        'RefreshEmailsIncurrentFolderToolStripMenuItem
        '
        Me.RefreshEmailsIncurrentFolderToolStripMenuItem.Name = "RefreshEmailsIncurrentFolderToolStripMenuItem"
        Me.RefreshEmailsIncurrentFolderToolStripMenuItem.Text = "Refresh emails in current folder"
        Me.RefreshEmailsIncurrentFolderToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        '
        'DisplayHTMLToolStripMenuItem
        '
        Me.DisplayHTMLToolStripMenuItem.Name = "DisplayHTMLToolStripMenuItem"
        Me.DisplayHTMLToolStripMenuItem.Text = "Display &HTML"
        '
        'CopyPathToolStripMenuItem
        '
        Me.CopyPathToolStripMenuItem.Name = "CopyPathToolStripMenuItem"
        Me.CopyPathToolStripMenuItem.Text = "Copy &path"
        '
        'FindEmailsToolStripMenuItem
        '
        Me.FindEmailsToolStripMenuItem.Name = "FindEmailsToolStripMenuItem"
        Me.FindEmailsToolStripMenuItem.Text = "Find e&mails"
        '
        'HelpMenuToolStripMenuItem
        '
        Me.HelpMenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.AboutFileOpenXmlToolStripMenuItem})
        Me.HelpMenuToolStripMenuItem.Name = "HelpMenuToolStripMenuItem"
        Me.HelpMenuToolStripMenuItem.Text = "&Help"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help (website)"
        Me.HelpToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        '
        'AboutFileOpenXmlToolStripMenuItem
        '
        Me.AboutFileOpenXmlToolStripMenuItem.Name = "AboutFileOpenXmlToolStripMenuItem"
        Me.AboutFileOpenXmlToolStripMenuItem.Text = "&About"
        '
        'RefreshContextMenuItem
        '
        Me.RefreshContextMenuItem.Name = "RefreshContextMenuItem"
        Me.RefreshContextMenuItem.Text = "Refresh"
        '
        'FindContextMenuItem
        '
        Me.FindContextMenuItem.Name = "FindContextMenuItem"
        Me.FindContextMenuItem.Text = "Find"
        '
        'OpenFolderContextMenuItem
        '
        Me.OpenFolderContextMenuItem.Name = "OpenFolderContextMenuItem"
        Me.OpenFolderContextMenuItem.Text = "Open"
        '
        'context2Info
        '
        Me.context2Info.Name = "context2Info"
        Me.context2Info.Text = "Info"
        '
        'context2OpenFolder
        '
        Me.context2OpenFolder.Name = "context2OpenFolder"
        Me.context2OpenFolder.Text = "Open containing folder"
        '
        'context2OpenMsgfile
        '
        Me.context2OpenMsgfile.Name = "context2OpenMsgfile"
        Me.context2OpenMsgfile.Text = "Open"
        '
        'context2CopyMsgfile
        '
        Me.context2CopyMsgfile.Name = "context2CopyMsgfile"
        Me.context2CopyMsgfile.Text = "Copy mail to clipboard"
        '
        'context2CopyPath
        '
        Me.context2CopyPath.Name = "context2CopyPath"
        Me.context2CopyPath.Text = "Copy path"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'context2EditMove
        '
        Me.context2EditMove.Name = "context2EditMove"
        Me.context2EditMove.Text = "Move..."
        '
        'context2EditCopy
        '
        Me.context2EditCopy.Name = "context2EditCopy"
        Me.context2EditCopy.Text = "Copy..."
        '
        'context2EditDelete
        '
        Me.context2EditDelete.Name = "context2EditDelete"
        Me.context2EditDelete.Text = "Delete"
        '
        'context2EditRename
        '
        Me.context2EditRename.Name = "context2EditRename"
        Me.context2EditRename.Text = "Rename..."
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.tscbDirectories, Me.tscbShortcuts})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1000, 25)
        Me.ToolStrip1.TabIndex = 1
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "Folder:"
        '
        'tscbDirectories
        '
        Me.tscbDirectories.Name = "tscbDirectories"
        Me.tscbDirectories.Size = New System.Drawing.Size(450, 25)
        '
        'tscbShortcuts
        '
        Me.tscbShortcuts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbShortcuts.Name = "tscbShortcuts"
        Me.tscbShortcuts.Size = New System.Drawing.Size(220, 25)
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsStatusLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 678)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1000, 22)
        Me.StatusStrip.TabIndex = 3
        '
        'tsStatusLabel
        '
        Me.tsStatusLabel.Name = "tsStatusLabel"
        Me.tsStatusLabel.Spring = True
        Me.tsStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.tv)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1000, 629)
        Me.SplitContainer1.SplitterDistance = 300
        Me.SplitContainer1.TabIndex = 2
        '
        'tv
        '
        Me.tv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv.HideSelection = False
        Me.tv.ImageList = Me.ImageList1
        Me.tv.Name = "tv"
        Me.tv.ShowNodeToolTips = True
        Me.tv.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer2.Panel1.Controls.Add(Me.dgvMsgData)
        Me.SplitContainer2.Panel2.Controls.Add(Me.rtbBody)
        Me.SplitContainer2.Panel2.Controls.Add(Me.brwHTMLBody)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lblAttachments)
        Me.SplitContainer2.Size = New System.Drawing.Size(696, 629)
        Me.SplitContainer2.SplitterDistance = 340
        Me.SplitContainer2.TabIndex = 0
        '
        'dgvMsgData
        '
        Me.dgvMsgData.AutoGenerateColumns = False
        Me.dgvMsgData.AllowUserToAddRows = False
        Me.dgvMsgData.AllowUserToDeleteRows = False
        Me.dgvMsgData.AllowUserToOrderColumns = True
        Me.dgvMsgData.AllowUserToResizeRows = False
        Me.dgvMsgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMsgData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMsgData.Name = "dgvMsgData"
        Me.dgvMsgData.ReadOnly = True
        Me.dgvMsgData.RowHeadersVisible = False
        Me.dgvMsgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMsgData.StandardTab = True
        Me.dgvMsgData.TabIndex = 0
        '
        'lblAttachments
        '
        Me.lblAttachments.AutoEllipsis = True
        Me.lblAttachments.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAttachments.Name = "lblAttachments"
        Me.lblAttachments.Size = New System.Drawing.Size(696, 20)
        Me.lblAttachments.TabIndex = 0
        '
        'rtbBody
        '
        Me.rtbBody.BackColor = System.Drawing.SystemColors.Window
        Me.rtbBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbBody.Name = "rtbBody"
        Me.rtbBody.ReadOnly = True
        Me.rtbBody.TabIndex = 1
        '
        'brwHTMLBody
        '
        Me.brwHTMLBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.brwHTMLBody.Name = "brwHTMLBody"
        Me.brwHTMLBody.TabIndex = 2
        Me.brwHTMLBody.Visible = False
        '
        'mi_MsgFile
        '
        Me.mi_MsgFile.DataPropertyName = "mi_MsgFile"
        Me.mi_MsgFile.HeaderText = "mi_MsgFile"
        Me.mi_MsgFile.Name = "mi_MsgFile"
        Me.mi_MsgFile.ReadOnly = True
        '
        'mi_MailID
        '
        Me.mi_MailID.DataPropertyName = "mi_MailID"
        Me.mi_MailID.HeaderText = "mi_MailID"
        Me.mi_MailID.Name = "mi_MailID"
        Me.mi_MailID.ReadOnly = True
        '
        'mi_Title
        '
        Me.mi_Title.DataPropertyName = "mi_Title"
        Me.mi_Title.HeaderText = "mi_Title"
        Me.mi_Title.Name = "mi_Title"
        Me.mi_Title.ReadOnly = True
        '
        'mi_Subject
        '
        Me.mi_Subject.DataPropertyName = "mi_Subject"
        Me.mi_Subject.HeaderText = "mi_Subject"
        Me.mi_Subject.Name = "mi_Subject"
        Me.mi_Subject.ReadOnly = True
        '
        'mi_From
        '
        Me.mi_From.DataPropertyName = "mi_From"
        Me.mi_From.HeaderText = "mi_From"
        Me.mi_From.Name = "mi_From"
        Me.mi_From.ReadOnly = True
        '
        'mi_To
        '
        Me.mi_To.DataPropertyName = "mi_To"
        Me.mi_To.HeaderText = "mi_To"
        Me.mi_To.Name = "mi_To"
        Me.mi_To.ReadOnly = True
        '
        'mi_CC
        '
        Me.mi_CC.DataPropertyName = "mi_CC"
        Me.mi_CC.HeaderText = "mi_CC"
        Me.mi_CC.Name = "mi_CC"
        Me.mi_CC.ReadOnly = True
        '
        'mi_BCC
        '
        Me.mi_BCC.DataPropertyName = "mi_BCC"
        Me.mi_BCC.HeaderText = "mi_BCC"
        Me.mi_BCC.Name = "mi_BCC"
        Me.mi_BCC.ReadOnly = True
        '
        'mi_MailToFile
        '
        Me.mi_MailToFile.DataPropertyName = "mi_MailToFile"
        Me.mi_MailToFile.HeaderText = "mi_MailToFile"
        Me.mi_MailToFile.Name = "mi_MailToFile"
        Me.mi_MailToFile.ReadOnly = True
        '
        'mi_InOut
        '
        Me.mi_InOut.DataPropertyName = "mi_InOut"
        Me.mi_InOut.HeaderText = "mi_InOut"
        Me.mi_InOut.Name = "mi_InOut"
        Me.mi_InOut.ReadOnly = True
        '
        'mi_OutlookVersion
        '
        Me.mi_OutlookVersion.DataPropertyName = "mi_OutlookVersion"
        Me.mi_OutlookVersion.HeaderText = "mi_OutlookVersion"
        Me.mi_OutlookVersion.Name = "mi_OutlookVersion"
        Me.mi_OutlookVersion.ReadOnly = True
        '
        'mi_WindowsVersion
        '
        Me.mi_WindowsVersion.DataPropertyName = "mi_WindowsVersion"
        Me.mi_WindowsVersion.HeaderText = "mi_WindowsVersion"
        Me.mi_WindowsVersion.Name = "mi_WindowsVersion"
        Me.mi_WindowsVersion.ReadOnly = True
        '
        'mi_Attachments
        '
        Me.mi_Attachments.DataPropertyName = "mi_Attachments"
        Me.mi_Attachments.HeaderText = "mi_Attachments"
        Me.mi_Attachments.Name = "mi_Attachments"
        Me.mi_Attachments.ReadOnly = True
        '
        'mi_DBRef
        '
        Me.mi_DBRef.DataPropertyName = "mi_DBRef"
        Me.mi_DBRef.HeaderText = "mi_DBRef"
        Me.mi_DBRef.Name = "mi_DBRef"
        Me.mi_DBRef.ReadOnly = True
        '
        'mi_Database
        '
        Me.mi_Database.DataPropertyName = "mi_Database"
        Me.mi_Database.HeaderText = "mi_Database"
        Me.mi_Database.Name = "mi_Database"
        Me.mi_Database.ReadOnly = True
        '
        'mi_Body
        '
        Me.mi_Body.DataPropertyName = "mi_Body"
        Me.mi_Body.HeaderText = "mi_Body"
        Me.mi_Body.Name = "mi_Body"
        Me.mi_Body.ReadOnly = True
        '
        'mi_Conversation
        '
        Me.mi_Conversation.DataPropertyName = "mi_Conversation"
        Me.mi_Conversation.HeaderText = "mi_Conversation"
        Me.mi_Conversation.Name = "mi_Conversation"
        Me.mi_Conversation.ReadOnly = True
        '
        'mi_Location
        '
        Me.mi_Location.DataPropertyName = "mi_Location"
        Me.mi_Location.HeaderText = "mi_Location"
        Me.mi_Location.Name = "mi_Location"
        Me.mi_Location.ReadOnly = True
        '
        'mi_MsgName
        '
        Me.mi_MsgName.DataPropertyName = "mi_MsgName"
        Me.mi_MsgName.HeaderText = "mi_MsgName"
        Me.mi_MsgName.Name = "mi_MsgName"
        Me.mi_MsgName.ReadOnly = True
        '
        'mi_HTMLBody
        '
        Me.mi_HTMLBody.DataPropertyName = "mi_HTMLBody"
        Me.mi_HTMLBody.HeaderText = "mi_HTMLBody"
        Me.mi_HTMLBody.Name = "mi_HTMLBody"
        Me.mi_HTMLBody.ReadOnly = True
        ' The columns are added once they carry their names, so ColumnAdded finds each by its name.
        Me.dgvMsgData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.mi_MsgFile, Me.mi_MailID, Me.mi_Title, Me.mi_Subject, Me.mi_From, Me.mi_To, Me.mi_CC, Me.mi_BCC, Me.mi_MailToFile, Me.mi_InOut, Me.mi_OutlookVersion, Me.mi_WindowsVersion, Me.mi_Attachments, Me.mi_DBRef, Me.mi_Database, Me.mi_Body, Me.mi_Conversation, Me.mi_Location, Me.mi_MsgName, Me.mi_HTMLBody})
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshContextMenuItem, Me.FindContextMenuItem, Me.OpenFolderContextMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.context2Info, Me.context2OpenFolder, Me.context2OpenMsgfile, Me.context2CopyMsgfile, Me.context2CopyPath, Me.ToolStripSeparator2, Me.context2EditMove, Me.context2EditCopy, Me.context2EditDelete, Me.context2EditRename})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MainScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainScreen"
        Me.Text = "FileOpen"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dgvMsgData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents context2OpenMsgfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mi_MsgFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_MailID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Title As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Subject As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_From As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_To As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_CC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_BCC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_MailToFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_InOut As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_OutlookVersion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_WindowsVersion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Attachments As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_DBRef As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Database As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Body As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Conversation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_Location As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_MsgName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents mi_HTMLBody As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
