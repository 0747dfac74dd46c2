<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Find
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.cboCondition = New System.Windows.Forms.ComboBox()
        Me.rbAllFields = New System.Windows.Forms.RadioButton()
        Me.rbSubject = New System.Windows.Forms.RadioButton()
        Me.rbBody = New System.Windows.Forms.RadioButton()
        Me.rbSubjectBody = New System.Windows.Forms.RadioButton()
        Me.chkSent = New System.Windows.Forms.CheckBox()
        Me.chkRcvd = New System.Windows.Forms.CheckBox()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.chkAny = New System.Windows.Forms.CheckBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.lblCC = New System.Windows.Forms.Label()
        Me.txtCC = New System.Windows.Forms.TextBox()
        Me.lblBCC = New System.Windows.Forms.Label()
        Me.txtBCC = New System.Windows.Forms.TextBox()
        Me.lblAttachments = New System.Windows.Forms.Label()
        Me.pnlAttachments = New System.Windows.Forms.Panel()
        Me.rbAttAll = New System.Windows.Forms.RadioButton()
        Me.rbAttWith = New System.Windows.Forms.RadioButton()
        Me.rbAttWithout = New System.Windows.Forms.RadioButton()
        Me.txtAttachNames = New System.Windows.Forms.TextBox()
        Me.chkBetween = New System.Windows.Forms.CheckBox()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTill = New System.Windows.Forms.DateTimePicker()
        Me.lblDirectory = New System.Windows.Forms.Label()
        Me.txtDirectory = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkSubdirs = New System.Windows.Forms.CheckBox()
        Me.chkReread = New System.Windows.Forms.CheckBox()
        Me.chkExcel = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFind
        '
        Me.lblFind.Location = New System.Drawing.Point(12, 15)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(90, 20)
        Me.lblFind.TabIndex = 0
        Me.lblFind.Text = "Text:"
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(110, 12)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(330, 22)
        Me.txtFind.TabIndex = 1
        '
        'cboCondition
        '
        Me.cboCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCondition.Location = New System.Drawing.Point(450, 12)
        Me.cboCondition.Name = "cboCondition"
        Me.cboCondition.Size = New System.Drawing.Size(150, 22)
        Me.cboCondition.TabIndex = 2
        '
        'rbAllFields
        '
        Me.rbAllFields.AutoSize = True
        Me.rbAllFields.Location = New System.Drawing.Point(110, 42)
        Me.rbAllFields.Name = "rbAllFields"
        Me.rbAllFields.Size = New System.Drawing.Size(110, 22)
        Me.rbAllFields.TabIndex = 3
        Me.rbAllFields.Text = "All fields"
        '
        'rbSubject
        '
        Me.rbSubject.AutoSize = True
        Me.rbSubject.Location = New System.Drawing.Point(225, 42)
        Me.rbSubject.Name = "rbSubject"
        Me.rbSubject.Size = New System.Drawing.Size(90, 22)
        Me.rbSubject.TabIndex = 4
        Me.rbSubject.Text = "Subject"
        '
        'rbBody
        '
        Me.rbBody.AutoSize = True
        Me.rbBody.Location = New System.Drawing.Point(320, 42)
        Me.rbBody.Name = "rbBody"
        Me.rbBody.Size = New System.Drawing.Size(70, 22)
        Me.rbBody.TabIndex = 5
        Me.rbBody.Text = "Body"
        '
        'rbSubjectBody
        '
        Me.rbSubjectBody.AutoSize = True
        Me.rbSubjectBody.Location = New System.Drawing.Point(395, 42)
        Me.rbSubjectBody.Name = "rbSubjectBody"
        Me.rbSubjectBody.Size = New System.Drawing.Size(150, 22)
        Me.rbSubjectBody.TabIndex = 6
        Me.rbSubjectBody.Text = "Subject and body"
        '
        'chkSent
        '
        Me.chkSent.AutoSize = True
        Me.chkSent.Location = New System.Drawing.Point(110, 70)
        Me.chkSent.Name = "chkSent"
        Me.chkSent.Size = New System.Drawing.Size(90, 22)
        Me.chkSent.TabIndex = 7
        Me.chkSent.Text = "Sent"
        '
        'chkRcvd
        '
        Me.chkRcvd.AutoSize = True
        Me.chkRcvd.Location = New System.Drawing.Point(225, 70)
        Me.chkRcvd.Name = "chkRcvd"
        Me.chkRcvd.Size = New System.Drawing.Size(110, 22)
        Me.chkRcvd.TabIndex = 8
        Me.chkRcvd.Text = "Received"
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(12, 101)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 20)
        Me.lblFrom.TabIndex = 9
        Me.lblFrom.Text = "From:"
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(110, 98)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(200, 22)
        Me.txtFrom.TabIndex = 10
        '
        'chkAny
        '
        Me.chkAny.AutoSize = True
        Me.chkAny.Location = New System.Drawing.Point(325, 98)
        Me.chkAny.Name = "chkAny"
        Me.chkAny.Size = New System.Drawing.Size(180, 22)
        Me.chkAny.TabIndex = 11
        Me.chkAny.Text = "Any address field"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(12, 129)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(90, 20)
        Me.lblTo.TabIndex = 12
        Me.lblTo.Text = "To:"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(110, 126)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(200, 22)
        Me.txtTo.TabIndex = 13
        '
        'lblCC
        '
        Me.lblCC.Location = New System.Drawing.Point(12, 157)
        Me.lblCC.Name = "lblCC"
        Me.lblCC.Size = New System.Drawing.Size(90, 20)
        Me.lblCC.TabIndex = 14
        Me.lblCC.Text = "CC:"
        '
        'txtCC
        '
        Me.txtCC.Location = New System.Drawing.Point(110, 154)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(200, 22)
        Me.txtCC.TabIndex = 15
        '
        'lblBCC
        '
        Me.lblBCC.Location = New System.Drawing.Point(12, 185)
        Me.lblBCC.Name = "lblBCC"
        Me.lblBCC.Size = New System.Drawing.Size(90, 20)
        Me.lblBCC.TabIndex = 16
        Me.lblBCC.Text = "BCC:"
        '
        'txtBCC
        '
        Me.txtBCC.Location = New System.Drawing.Point(110, 182)
        Me.txtBCC.Name = "txtBCC"
        Me.txtBCC.Size = New System.Drawing.Size(200, 22)
        Me.txtBCC.TabIndex = 17
        '
        'lblAttachments
        '
        Me.lblAttachments.Location = New System.Drawing.Point(12, 213)
        Me.lblAttachments.Name = "lblAttachments"
        Me.lblAttachments.Size = New System.Drawing.Size(90, 20)
        Me.lblAttachments.TabIndex = 18
        Me.lblAttachments.Text = "Attachments:"
        '
        'pnlAttachments
        '
        Me.pnlAttachments.Location = New System.Drawing.Point(110, 208)
        Me.pnlAttachments.Name = "pnlAttachments"
        Me.pnlAttachments.Size = New System.Drawing.Size(232, 26)
        Me.pnlAttachments.TabIndex = 19
        '
        'rbAttAll
        '
        Me.rbAttAll.AutoSize = True
        Me.rbAttAll.Location = New System.Drawing.Point(0, 2)
        Me.rbAttAll.Name = "rbAttAll"
        Me.rbAttAll.Size = New System.Drawing.Size(60, 22)
        Me.rbAttAll.TabIndex = 20
        Me.rbAttAll.Text = "All"
        '
        'rbAttWith
        '
        Me.rbAttWith.AutoSize = True
        Me.rbAttWith.Location = New System.Drawing.Point(65, 2)
        Me.rbAttWith.Name = "rbAttWith"
        Me.rbAttWith.Size = New System.Drawing.Size(70, 22)
        Me.rbAttWith.TabIndex = 21
        Me.rbAttWith.Text = "With"
        '
        'rbAttWithout
        '
        Me.rbAttWithout.AutoSize = True
        Me.rbAttWithout.Location = New System.Drawing.Point(140, 2)
        Me.rbAttWithout.Name = "rbAttWithout"
        Me.rbAttWithout.Size = New System.Drawing.Size(90, 22)
        Me.rbAttWithout.TabIndex = 22
        Me.rbAttWithout.Text = "Without"
        '
        'txtAttachNames
        '
        Me.txtAttachNames.Location = New System.Drawing.Point(345, 210)
        Me.txtAttachNames.Name = "txtAttachNames"
        Me.txtAttachNames.Size = New System.Drawing.Size(255, 22)
        Me.txtAttachNames.TabIndex = 23
        '
        'chkBetween
        '
        Me.chkBetween.AutoSize = True
        Me.chkBetween.Location = New System.Drawing.Point(12, 240)
        Me.chkBetween.Name = "chkBetween"
        Me.chkBetween.Size = New System.Drawing.Size(95, 22)
        Me.chkBetween.TabIndex = 24
        Me.chkBetween.Text = "Between"
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpFrom.Location = New System.Drawing.Point(110, 240)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(200, 22)
        Me.dtpFrom.TabIndex = 25
        '
        'dtpTill
        '
        Me.dtpTill.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpTill.Location = New System.Drawing.Point(325, 240)
        Me.dtpTill.Name = "dtpTill"
        Me.dtpTill.Size = New System.Drawing.Size(200, 22)
        Me.dtpTill.TabIndex = 26
        '
        'lblDirectory
        '
        Me.lblDirectory.Location = New System.Drawing.Point(12, 271)
        Me.lblDirectory.Name = "lblDirectory"
        Me.lblDirectory.Size = New System.Drawing.Size(90, 20)
        Me.lblDirectory.TabIndex = 27
        Me.lblDirectory.Text = "Folder:"
        '
        'txtDirectory
        '
        Me.txtDirectory.Location = New System.Drawing.Point(110, 268)
        Me.txtDirectory.Name = "txtDirectory"
        Me.txtDirectory.Size = New System.Drawing.Size(400, 22)
        Me.txtDirectory.TabIndex = 28
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(515, 267)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(40, 24)
        Me.btnBrowse.TabIndex = 29
        Me.btnBrowse.Text = "..."
        '
        'chkSubdirs
        '
        Me.chkSubdirs.AutoSize = True
        Me.chkSubdirs.Location = New System.Drawing.Point(110, 296)
        Me.chkSubdirs.Name = "chkSubdirs"
        Me.chkSubdirs.Size = New System.Drawing.Size(120, 22)
        Me.chkSubdirs.TabIndex = 30
        Me.chkSubdirs.Text = "Subfolders"
        '
        'chkReread
        '
        Me.chkReread.AutoSize = True
        Me.chkReread.Location = New System.Drawing.Point(235, 296)
        Me.chkReread.Name = "chkReread"
        Me.chkReread.Size = New System.Drawing.Size(180, 22)
        Me.chkReread.TabIndex = 31
        Me.chkReread.Text = "Read again from disk"
        '
        'chkExcel
        '
        Me.chkExcel.AutoSize = True
        Me.chkExcel.Location = New System.Drawing.Point(420, 296)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(100, 22)
        Me.chkExcel.TabIndex = 32
        Me.chkExcel.Text = "Excel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(440, 332)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 26)
        Me.btnOK.TabIndex = 33
        Me.btnOK.Text = "OK"
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(525, 332)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 26)
        Me.btnCancel.TabIndex = 34
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'Find
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(614, 370)
        Me.Controls.Add(Me.lblFind)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.cboCondition)
        Me.Controls.Add(Me.rbAllFields)
        Me.Controls.Add(Me.rbSubject)
        Me.Controls.Add(Me.rbBody)
        Me.Controls.Add(Me.rbSubjectBody)
        Me.Controls.Add(Me.chkSent)
        Me.Controls.Add(Me.chkRcvd)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.chkAny)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.lblCC)
        Me.Controls.Add(Me.txtCC)
        Me.Controls.Add(Me.lblBCC)
        Me.Controls.Add(Me.txtBCC)
        Me.Controls.Add(Me.lblAttachments)
        Me.Controls.Add(Me.pnlAttachments)
        Me.pnlAttachments.Controls.Add(Me.rbAttAll)
        Me.pnlAttachments.Controls.Add(Me.rbAttWith)
        Me.pnlAttachments.Controls.Add(Me.rbAttWithout)
        Me.Controls.Add(Me.txtAttachNames)
        Me.Controls.Add(Me.chkBetween)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.dtpTill)
        Me.Controls.Add(Me.lblDirectory)
        Me.Controls.Add(Me.txtDirectory)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.chkSubdirs)
        Me.Controls.Add(Me.chkReread)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Find"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents cboCondition As System.Windows.Forms.ComboBox
    Friend WithEvents rbAllFields As System.Windows.Forms.RadioButton
    Friend WithEvents rbSubject As System.Windows.Forms.RadioButton
    Friend WithEvents rbBody As System.Windows.Forms.RadioButton
    Friend WithEvents rbSubjectBody As System.Windows.Forms.RadioButton
    Friend WithEvents chkSent As System.Windows.Forms.CheckBox
    Friend WithEvents chkRcvd As System.Windows.Forms.CheckBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents chkAny As System.Windows.Forms.CheckBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents lblCC As System.Windows.Forms.Label
    Friend WithEvents txtCC As System.Windows.Forms.TextBox
    Friend WithEvents lblBCC As System.Windows.Forms.Label
    Friend WithEvents txtBCC As System.Windows.Forms.TextBox
    Friend WithEvents lblAttachments As System.Windows.Forms.Label
    Friend WithEvents pnlAttachments As System.Windows.Forms.Panel
    Friend WithEvents rbAttAll As System.Windows.Forms.RadioButton
    Friend WithEvents rbAttWith As System.Windows.Forms.RadioButton
    Friend WithEvents rbAttWithout As System.Windows.Forms.RadioButton
    Friend WithEvents txtAttachNames As System.Windows.Forms.TextBox
    Friend WithEvents chkBetween As System.Windows.Forms.CheckBox
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTill As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDirectory As System.Windows.Forms.Label
    Friend WithEvents txtDirectory As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents chkSubdirs As System.Windows.Forms.CheckBox
    Friend WithEvents chkReread As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcel As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
