' Hosts a drop target that saves the items selected in the active Outlook explorer to the folder
' or SharePoint link typed into cboSaveIn. The host sets the captions, tooltips, check states and
' status texts through the write-only properties and calls Initialize. It then shows the form,
' which places itself at the position shared through PublicValues. cboSaveIn_Validating decides
' m_Save, and DragEnter and DragDrop both check the path before ProcessRunDragDrop walks the
' selection, saves each item and may delete it from Outlook. On closing, the chosen path, check
' states and window position go back to DDData and PublicValues, and the next Load starts from
' that position.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.IO
Imports AlriTo.InteropForms
Imports AlriTo.AuxClasses

Public Class frmDragDrop

    ''' <summary>
    ''' Cancellation request for the save loop. It is reset to False just before the loop, set by
    ''' the cancel button, and also set when Phase2 reports a failed save. The loop reads it at the
    ''' top of each iteration.
    ''' </summary>
    Private m_Cancel As Boolean = False
    ''' <summary>
    ''' Gate for dropping: False after validation finds that cboSaveIn names no existing directory
    ''' and WillBePathNET rejects it. Initialize sets it back to True, and an empty path leaves the
    ''' previous value.
    ''' </summary>
    Private m_Save As Boolean = True

    ''' <summary>
    ''' Default status and error texts. The matching write-only properties replace them, so the host
    ''' can supply translated wording before the form is shown.
    ''' </summary>
    Private m_txtOneMoment As String = "One moment please..."
    Private m_txtEnterDirFirst As String = "Enter a directory first!"
    Private m_txtDirNotFound As String = "Directory not found"
    Private m_txtSelectValidItems As String = "Select valid Outlook item(s)"
    Private m_txtErrorFirstItem As String = "Error: first item not recognized"
    Private m_txtTooManyItems As String = "Too many emails selected"
    Private m_txtProcessingItem As String = "Processing item "
    Private m_txtCancelled As String = "x0495"
    Private m_txtReady As String = "Ready"

    Private m_BrowseFolderCaption As String = "Please select a directory"

    ''' <summary>
    ''' The font most recently created for lblProgress by ShowError or ShowText.
    ''' </summary>
    Private m_StatusFont As Font = Nothing

    ''' <summary>
    ''' Caller-supplied fallback position, used when the stored position cannot be applied in Load.
    ''' </summary>
    Private m_InitialX As Integer = 0
    Private m_InitialY As Integer = 0

    ''' <summary>
    ''' Stores the fallback position and seeds the shared position only when both stored coordinates
    ''' are zero or negative. For example, the first call with (200, 150) while the store is (0, 0)
    ''' places the form at (200, 150). After a close has saved (640, 300), later calls keep (640,
    ''' 300).
    ''' </summary>
    Public Sub Initialize(ByVal InitialX As Integer, ByVal InitialY As Integer)
        m_InitialX = InitialX
        m_InitialY = InitialY

        ' Both coordinates must be non-positive. A stored (0, 300) therefore stays as it is.
        If PublicValues.pDragDropX <= 0 And PublicValues.pDragDropY <= 0 Then
            PublicValues.pDragDropX = InitialX
            PublicValues.pDragDropY = InitialY
        End If

        cboSaveIn.Focus()
        m_Save = True
    End Sub

    ''' <summary>
    ''' Marks the form as open in PublicValues, which Closing clears again. It then fills the path
    ''' list from the most-recently-used folders and the shortcut list from the shortcut folder.
    ''' </summary>
    Private Sub frmDragDrop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        PublicValues.pDragDropOpen = True

        Try
            ' Setting Location can throw, for example on invalid coordinates, so the catch falls
            ' back to the position given to Initialize and logs the message.
            Dim p As New System.Drawing.Point(PublicValues.pDragDropX, PublicValues.pDragDropY)
            Me.Location = p
        Catch ex As Exception
            Me.Location = New System.Drawing.Point(m_InitialX, m_InitialY)
            PublicValues.LogError(ex.Message, "frmDragDrop_Load")
        End Try

        LoadCombo(cboSaveIn)
        M2FLib.LoadFavorites(drpShortcuts, M2FMetaCollect.GetShortcutFolder, False, M2FLib.FavType.FavTypeBoth)
    End Sub

    ''' <summary>
    ''' Each write-only property only replaces a text used later. Nothing is shown until the
    ''' matching message is needed.
    ''' </summary>
    Public WriteOnly Property txtOneMoment As String
        Set(ByVal value As String)
            m_txtOneMoment = value
        End Set
    End Property

    Public WriteOnly Property txtEnterDirFirst As String
        Set(ByVal value As String)
            m_txtEnterDirFirst = value
        End Set
    End Property

    Public WriteOnly Property txtDirNotFound As String
        Set(ByVal value As String)
            m_txtDirNotFound = value
        End Set
    End Property

    Public WriteOnly Property txtSelectValidItems As String
        Set(ByVal value As String)
            m_txtSelectValidItems = value
        End Set
    End Property

    Public WriteOnly Property txtErrorFirstItem As String
        Set(ByVal value As String)
            m_txtErrorFirstItem = value
        End Set
    End Property

    Public WriteOnly Property txtTooManyItems As String
        Set(ByVal value As String)
            m_txtTooManyItems = value
        End Set
    End Property

    Public WriteOnly Property txtProcessingItem As String
        Set(ByVal value As String)
            m_txtProcessingItem = value
        End Set
    End Property

    Public WriteOnly Property txtCancelled As String
        Set(ByVal value As String)
            m_txtCancelled = value
        End Set
    End Property

    Public WriteOnly Property txtReady As String
        Set(ByVal value As String)
            m_txtReady = value
        End Set
    End Property

    Public WriteOnly Property txtBrowseFolderCaption As String
        Set(ByVal value As String)
            m_BrowseFolderCaption = value
        End Set
    End Property

    ''' <summary>
    ''' Writing the text raises TextChanged, which clears the status line.
    ''' </summary>
    Public WriteOnly Property InitialPath As String
        Set(ByVal value As String)
            cboSaveIn.Text = value
        End Set
    End Property

    Public WriteOnly Property lblDirSaveIn As String
        Set(ByVal value As String)
            lblSaveIn.Text = value
        End Set
    End Property

    Public WriteOnly Property lblDirShortcuts As String
        Set(ByVal value As String)
            lblShortcuts.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the value at once in bold red in the status line and also writes it to the log through
    ''' ShowError.
    ''' </summary>
    Public WriteOnly Property ErrorMsg As String
        Set(ByVal value As String)
            ShowError(value)
        End Set
    End Property

    Public WriteOnly Property OutlookKeepLabel() As String
        Set(ByVal value As String)
            chkKeepInOL.Text = value
        End Set
    End Property

    Public WriteOnly Property OutlookKeepTooltip() As String
        Set(ByVal value As String)
            DragDropToolTips.SetToolTip(chkKeepInOL, value)
        End Set
    End Property

    Public WriteOnly Property OutlookKeep() As Boolean
        Set(ByVal value As Boolean)
            chkKeepInOL.Checked = value
        End Set
    End Property

    Public WriteOnly Property AttachmentsSaveTooltip() As String
        Set(ByVal value As String)
            DragDropToolTips.SetToolTip(chkSaveAtts, value)
        End Set
    End Property

    Public WriteOnly Property AttachmentsSaveCheckbox() As String
        Set(ByVal value As String)
            chkSaveAtts.Text = value
        End Set
    End Property

    Public WriteOnly Property AttachmentsSave() As Boolean
        Set(ByVal value As Boolean)
            chkSaveAtts.Checked = value
        End Set
    End Property

    Public WriteOnly Property DropBoxLabel() As String
        Set(ByVal value As String)
            gbxDrop.Text = value
        End Set
    End Property

    Public WriteOnly Property DragDropTooltip As String
        Set(ByVal value As String)
            DragDropToolTips.SetToolTip(lblDrop, value)
        End Set
    End Property

    Public WriteOnly Property CancelLabel As String
        Set(ByVal value As String)
            btnCancel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Bound to Click, KeyPress and KeyDown, so any key pressed while the button has focus also
    ''' requests cancellation. The loop only reacts at its next iteration.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnCancel.KeyPress, _
        btnCancel.KeyDown
        Try
            m_Cancel = True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnCancel_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the drag only when cboSaveIn has a target. An empty path, or an https link whose
    ''' list part is empty after DisassembleSPLink, shows an error and returns without granting a
    ''' drop effect.
    ''' </summary>
    Private Sub lblDrop_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblDrop.DragEnter

        ' Clears any status left from the previous run before the checks below can write a new
        ' error.
        ShowText("")

        If cboSaveIn.Text = "" Then
            ShowError(m_txtEnterDirFirst)
            cboSaveIn.Focus()
            Exit Sub
        End If

        ' Only links starting with "https" are split into site, list and query. Any other text
        ' passes here unchecked and is tested again on drop.
        If cboSaveIn.Text.StartsWith("https") Then
            Dim strSite As String = ""
            Dim strList As String = ""

            Dim strLink As String = cboSaveIn.Text
            Dim strQuery As String = ""
            SharepointManager.DisassembleSPLink(strLink, strSite, strList, strQuery)

            If strList = "" Then
                ' Resource caption 241 is the error shown for a link without a list.
                ShowError(LanReg.LAN.ResString(241, ILang.ResStringType.RSCaptions, Nothing))
                cboSaveIn.Focus()
                Exit Sub
            End If
        End If

        e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Runs the save only when validation left m_Save True, the dragged data offers a string
    ''' format, and WillBePathNET accepts the path. Whatever happens, the Finally block resets the
    ''' highlight that DragOver set.
    ''' </summary>
    Private Sub lblDrop_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblDrop.DragDrop
        Try
            If Not m_Save Then
                ShowError(m_txtDirNotFound)
                cboSaveIn.Focus()
                Exit Sub
            End If

            If e.Data.GetDataPresent(DataFormats.StringFormat) Then
                ' AndAlso means ProcessRunDragDrop runs only after the path check succeeds, and
                ' its result is not used further here.
                If InteropForms.WillBePathNET(cboSaveIn.Text, "", "") AndAlso ProcessRunDragDrop() Then
                End If
            Else
                ShowError(m_txtSelectValidItems)
            End If

        Catch ex As Exception
            ' Unlike the other handlers, an unexpected error here is shown to the user in a
            ' message box rather than only logged.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            lblDrop.BackColor = Color.FromKnownColor(KnownColor.GradientInactiveCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the folder dialog at the current path when it exists, and otherwise at the desktop.
    ''' That covers an empty or blank path as well as a SharePoint link. The dialog result replaces
    ''' the text only when a folder was chosen, meaning a non-empty string was returned.
    ''' </summary>
    Private Sub btnSaveInBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveInBrowse.Click
        Try
            Dim strInitialPath As String = ""

            If cboSaveIn.Text.Trim = "" Then
                strInitialPath = My.Computer.FileSystem.SpecialDirectories.Desktop
            Else
                If System.IO.Directory.Exists(cboSaveIn.Text) Then
                    strInitialPath = cboSaveIn.Text
                Else
                    strInitialPath = My.Computer.FileSystem.SpecialDirectories.Desktop
                End If
            End If
            Dim strFolder As String = M2FLib.BrowseFolder(Me, FolderBrowserDialog1, strInitialPath, m_BrowseFolderCaption)
            If strFolder <> "" Then
                cboSaveIn.Text = strFolder
            End If

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnSaveInBrowse_Click")
        End Try
    End Sub

    Private Sub cboSaveIn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSaveIn.TextChanged
        ShowText("")
    End Sub

    ''' <summary>
    ''' Decides m_Save for a non-empty path: an existing directory is accepted directly, and any
    ''' other text is left to WillBePathNET. It never cancels the event, so focus can always leave
    ''' the combo even when the path is rejected.
    ''' </summary>
    Private Sub cboSaveIn_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cboSaveIn.Validating
        Try
            Dim txtPath As String = cboSaveIn.Text

            If txtPath = "" Then Exit Sub

            If Not System.IO.Directory.Exists(txtPath) Then
                m_Save = InteropForms.WillBePathNET(txtPath, "", "")
            Else
                m_Save = True
            End If

            If m_Save Then
                ' txtPath is a copy of cboSaveIn.Text taken above, so this assignment happens only
                ' if the text changed during the checks.
                If txtPath <> cboSaveIn.Text Then
                    cboSaveIn.Text = txtPath
                End If
                ShowText("")
            End If

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "cboSaveIn_Validating")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the status font with a bold copy of the current one and turns the text red. The
    ''' label is switched to the new font before the previous status font is disposed, so the label
    ''' never refers to a disposed font. The message is also logged.
    ''' </summary>
    Private Sub ShowError(ByVal ErrorMsg As String)
        Try
            Dim fNormal As Font = New Font(lblProgress.Font, FontStyle.Bold)

            With lblProgress
                .Font = fNormal
                .ForeColor = Color.Red
                .Text = ErrorMsg
            End With
            If m_StatusFont IsNot Nothing Then m_StatusFont.Dispose()
            m_StatusFont = fNormal
            PublicValues.LogMessage("DragDrop: (Error) " + ErrorMsg, CLogger.LogCommandType.StandardLog_Command)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ShowError")
        End Try
    End Sub

    ''' <summary>
    ''' Same font swap as ShowError but with a regular style and black text, and without logging. An
    ''' empty message simply blanks the status line.
    ''' </summary>
    Private Sub ShowText(ByVal msg As String)
        Try
            Dim fNormal As Font = New Font(lblProgress.Font, FontStyle.Regular)

            With lblProgress
                .Font = fNormal
                .ForeColor = Color.Black
                .Text = msg
            End With
            If m_StatusFont IsNot Nothing Then m_StatusFont.Dispose()
            m_StatusFont = fNormal
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ShowText")
        End Try
    End Sub

    ''' <summary>
    ''' Hands the final path and check states to DDData, sets its Restore flag, and saves the window
    ''' position so the next Initialize and Load reuse it. Any error here is swallowed so closing is
    ''' never blocked.
    ''' </summary>
    Private Sub frmDragDrop_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            With DDData
                .DropPath = cboSaveIn.Text
                .KeepInOL = chkKeepInOL.Checked
                .SaveAtts = chkSaveAtts.Checked
                .Restore = True
            End With

            PublicValues.pDragDropX = Me.Location.X
            PublicValues.pDragDropY = Me.Location.Y
            PublicValues.pDragDropOpen = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Highlights the drop area while a drag is over it. DragLeave, Leave and the Finally block in
    ''' DragDrop set the inactive colour again.
    ''' </summary>
    Private Sub lblDrop_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblDrop.DragOver
        lblDrop.BackColor = Color.FromKnownColor(KnownColor.GradientActiveCaption)
    End Sub

    Private Sub lblDrop_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDrop.DragLeave
        lblDrop.BackColor = Color.FromKnownColor(KnownColor.GradientInactiveCaption)
    End Sub

    Private Sub lblDrop_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDrop.Leave
        lblDrop.BackColor = Color.FromKnownColor(KnownColor.GradientInactiveCaption)
    End Sub

    ''' <summary>
    ''' Saves every item in the active explorer's selection to cboSaveIn. It returns False when the
    ''' selection or licence checks stop the run, or when an unexpected error occurs. It returns
    ''' True once the loop has finished, including after a cancellation.
    ''' </summary>
    Private Function ProcessRunDragDrop() As Boolean
        Dim TestEmail As M2F_Mail = Nothing

        Try
            PublicValues.LogMethod("ProcessRunDragDrop", True)

            If Not m_Save Then Return False

            ' The handle of the active explorer is used as the key into the collection returned by
            ' GetOLActiveIExplorers to reach its Outlook Explorer object.
            Dim handle As Integer = PublicValues.AddIn.GetActiveExplorer
            Dim Explo As Microsoft.Office.Interop.Outlook.Explorer = PublicValues.AddIn.GetOLActiveIExplorers(False)(handle).ThisExplorer

            Dim oSelectedEmails As Object = Nothing
            Dim numItems As Integer = 1
            Dim oTestVar As Object = Nothing
            Dim strFilename As String = ""
            Dim TestFiles As New mcInterface.FCMeta
            Dim phase2Result As Boolean = False
            Dim secondError As Boolean = False
            Dim bFirstItem As Boolean = False
            Dim bSaveAtts As Boolean = Me.chkSaveAtts.Checked
            ' Keeping items in Outlook copies attachments, and not keeping them moves them. The
            ' value is passed to InitMeta for every item.
            Dim AttSeparate As PublicValues.CopyStyle = CType(IIf(chkKeepInOL.Checked, PublicValues.CopyStyle.Copy, PublicValues.CopyStyle.Move), PublicValues.CopyStyle)
            ' Item cap for the run. The value -1 means no cap, and the licence checks below may
            ' set it to 3 or 50.
            Dim strMaxMail As Integer = -1
            Dim intIndex As Integer = 1
            Dim intLastDeletedEmailNr As Integer = 0
            ' Items are deleted from Outlook only when the keep check box is cleared. The Deleted
            ' Items check below can still turn this off.
            Dim doDelete As Boolean = Not chkKeepInOL.Checked

            ShowText(m_txtOneMoment)

            oSelectedEmails = Explo.Selection

            Try
                ' Only the first item is type-checked before the run starts. If that lookup
                ' throws, the method returns with only a log entry, and the "one moment" text
                ' stays in the status line.
                oTestVar = oSelectedEmails.Item(intIndex)

                If Not (IsEmail(oTestVar) Or IsReport(oTestVar) Or IsMeetingItem(oTestVar)) Then
                    ShowError(m_txtSelectValidItems)
                    Return False
                End If
            Catch ex As Exception
                PublicValues.LogError(ex.Message, "No valid Selection.Item(1)")
                Return False
            End Try

            If oTestVar Is Nothing Then
                ' No items selected
                PublicValues.LogMessage("DragDrop: First object is Nothing. Clear statusscreen...", CLogger.LogCommandType.StandardLog_Command)
                ShowText(m_txtErrorFirstItem)
                Return False
            End If

            ' No cap applies when the licence status is x0417. Otherwise x0829 caps at 3, x0933 at
            ' 50, and x0932 at 50 or 3 depending on the LegacySaveAs setting. Any other status
            ' sets CheckOneMail and skips the cap test.
            If M2FLib.MailToFileLicense(False) <> PublicValues.M2FLicenseStatus.x0417 Then
                Dim strWarning As String = ""
                Dim CheckOneMail As Boolean = False
                If M2FLib.MailToFileLicense(False) = PublicValues.M2FLicenseStatus.x0829 Then
                    strMaxMail = 3
                    strWarning = LanReg.LAN.ResString(24, ILang.ResStringType.RSMsgBoxes, Nothing)
                ElseIf M2FLib.MailToFileLicense(False) = PublicValues.M2FLicenseStatus.x0932 Then
                    If INIRegistryLib.M2FRegSetting("LegacySaveAs", False) Then
                        strMaxMail = 50
                        strWarning = LanReg.LAN.ResString(25, ILang.ResStringType.RSMsgBoxes, Nothing)
                    Else
                        strMaxMail = 3
                        strWarning = LanReg.LAN.ResString(24, ILang.ResStringType.RSMsgBoxes, Nothing)
                    End If
                ElseIf M2FLib.MailToFileLicense(False) = PublicValues.M2FLicenseStatus.x0933 Then
                    strMaxMail = 50
                    strWarning = LanReg.LAN.ResString(25, ILang.ResStringType.RSMsgBoxes, Nothing)
                Else
                    CheckOneMail = True
                End If

                If Not CheckOneMail Then
                    Try
                        ' The cap is tested by probing one item past it. With a cap of 3, a
                        ' selection of four items finds Item(4), shows the too-many error and the
                        ' licence message, and nothing is saved. With three items the probe yields
                        ' no item, and the run continues.
                        oTestVar = oSelectedEmails.Item(strMaxMail + 1) 'Lowest should be first item (=1), so add 1
                    Catch ex As Exception
                        oTestVar = Nothing
                    End Try
                    If Not oTestVar Is Nothing Then
                        ShowError(m_txtTooManyItems)
                        MsgBox(strWarning, MsgBoxStyle.Information, "MailToFile")
                        Return False
                    End If
                End If
            End If

            Try
                ' Items viewed in the current store's Deleted Items folder are never deleted
                ' again. If the comparison itself fails, deletion is also switched off.
                If Explo.CurrentFolder.FolderPath = FolderManipulation.GetMAPIDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDeletedItems, Explo.CurrentFolder.StoreID, True).FolderPath Then
                    doDelete = False
                End If
            Catch ex As Exception
                PublicValues.LogError(ex.Message, "DragDrop: (FolderCheck)")
                doDelete = False
            End Try

            ' The cancel button is enabled only for the duration of the loop, and the Finally
            ' block disables it again.
            btnCancel.Enabled = True
            m_Cancel = False

            ' The count is read once, so the loop runs over the indexes that existed at this
            ' point. A lookup that yields no item ends the run early.
            numItems = oSelectedEmails.count
            For intIndex = 1 To numItems
                PublicValues.LogMessage("-------------------------------------", CLogger.LogCommandType.StandardLog_Command)
                ' The shown position is the number of indexes already handled plus one. With five
                ' items, the third pass shows "3/5...".
                ShowText(m_txtProcessingItem + (intLastDeletedEmailNr + 1).ToString + "/" + numItems.ToString + "...")

                If m_Cancel Then
                    btnCancel.Enabled = False
                    ShowText("x0495")
                    Exit For
                End If

                Try
                    oTestVar = oSelectedEmails.Item(intIndex)
                Catch ex As Exception
                    oTestVar = Nothing
                End Try

                If oTestVar Is Nothing Then
                    ' Nr of items changed -> exit
                    PublicValues.LogError("Object is Nothing", "")
                    Exit For
                End If

                PublicValues.LogValue("Item.Subject", oTestVar.Subject)
                ' bFirstItem is reset on every pass, and no shown line sets it to True.
                bFirstItem = False

                If IsEmail(oTestVar) Or IsReport(oTestVar) Or IsMeetingItem(oTestVar) Then
                    strFilename = ""

                    ' Make, then CheckDate, then Phase2. When Make or CheckDate fails,
                    ' phase2Result is forced True and secondError is set. The failed item is then
                    ' skipped without cancelling the run, and without the delete and the
                    ' saved-file check.
                    TestEmail = New M2F_Mail
                    If TestEmail.Make(oTestVar, False, False, "") Then
                        If ManyToFile.CheckDate(TestEmail) Then
                            ' Builds fresh save metadata for each item from the attachment options
                            ' and the target path, then adds the subject and the save flags before
                            ' Phase2 stores the item.
                            TestFiles = ManyToFile.InitMeta(bSaveAtts, AttSeparate, Me.cboSaveIn.Text)
                            TestFiles.FCCommon.OndwMail = TestEmail.MySubject(False)
                            TestFiles.FCCommon.SaveInOL = True
                            TestFiles.FCCommon.SaveMail = True

                            phase2Result = FCBewaar.Phase2(TestFiles, Nothing, TestEmail, Nothing, False, True, True)
                            secondError = False
                        Else
                            PublicValues.LogMessage("DragDrop: CheckDate(EMail) = False!", CLogger.LogCommandType.StandardLog_Command)
                            phase2Result = True
                            secondError = True
                        End If
                        PublicValues.LogValue("Phase2Result", phase2Result.ToString)
                    Else
                        PublicValues.LogError("EMail.Make error!!", "")
                        phase2Result = True
                        secondError = True
                    End If

                    ' The expected file name is the mail's FilePath plus the name from
                    ' GetFileName, passed through ApplyAllowedChars. It is also built after a
                    ' failed Make, but it is only used when secondError is False.
                    strFilename = TestEmail.FilePath + SaveProcedures.GetFileName(TestEmail, "")
                    strFilename = PublicValues.ApplyAllowedChars(strFilename)

                    PublicValues.LogValue("FileFound(" + strFilename + ")", EFLibrary.FileFound(strFilename, ""))

                    ' An item is deleted only when deletion is enabled, its save raised no
                    ' secondError and the expected file exists on disk. A failed Delete is logged
                    ' and the loop goes on.
                    If doDelete And Not secondError Then
                        If EFLibrary.FileFound(strFilename, "") Then
                            Try
                                PublicValues.LogMessage("DragDrop: try to delete Object", CLogger.LogCommandType.StandardLog_Command)
                                oTestVar.Delete()
                                PublicValues.LogMessage("DragDrop: Object deleted", CLogger.LogCommandType.StandardLog_Command)
                            Catch ex As Exception
                                PublicValues.LogError(ex.Message, "DragDrop: MailItem not deleted!")
                            End Try
                        Else
                            PublicValues.LogMessage("DragDrop: File not found. Could not delete", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    End If

                    AddInCode.LogMailSaved(TestEmail, "DD")
                    ' The reference is cleared once the item is finished, so the Finally block
                    ' only releases a mail left over when an exception interrupts an item.
                    TestEmail = Nothing

                    ' A False result from Phase2 turns into a cancel request, but an earlier
                    ' cancel is never undone.
                    If Not m_Cancel Then
                        m_Cancel = Not phase2Result
                    End If

                Else
                    PublicValues.LogMessage("Item " + (intLastDeletedEmailNr + 1).ToString + " is not a valid item", CLogger.LogCommandType.StandardLog_Command)
                End If

                ' After a successful pass, the file is checked once more so that a save that left
                ' no file is recorded in the log.
                If Not m_Cancel And strFilename <> "" AndAlso Not secondError Then
                    If Not EFLibrary.FileFound(strFilename, "") Then
                        PublicValues.LogError("The file '" + strFilename + "' could not be saved.", 0)
                    End If
                End If
                ' Counts every handled index, valid or not, and serves both as the progress number
                ' and as the counter tested against the cap.
                intLastDeletedEmailNr = intLastDeletedEmailNr + 1

                ' The loop stops as soon as the counter reaches the cap. With a cap of 3, the loop
                ' ends after the third item.
                If strMaxMail > 0 Then
                    If intLastDeletedEmailNr >= strMaxMail Then
                        Exit For
                    End If
                End If

                If doDelete Then
                    If bFirstItem Then
                        PublicValues.LogMessage("DragDrop: stop because selection does not have next item", CLogger.LogCommandType.StandardLog_Command)
                        Exit For
                    End If
                End If
            Next

            ' cboSaveIn is reloaded from MRUFolderList after AddToMruList runs with the trimmed path.
            AuxiliaryFunctions.AddToMruList(cboSaveIn.Text.Trim)
            LoadCombo(cboSaveIn)
            ' A run ended by cancel or by a failed Phase2 ends with the cancelled text, and any
            ' other run ends with the ready text.
            If m_Cancel Then
                ShowText(m_txtCancelled)
            Else
                ShowText(m_txtReady)
            End If

            Return True
        Catch ex As Exception
            ' Any unexpected error ends the run with a generic status line, and the details go
            ' only to the log.
            ShowText("Error occurred. See logfile for details.")
            PublicValues.LogError(ex.Message, "")
            Return False
        Finally
            ' Runs on every exit, including the early returns, so the cancel button never stays
            ' enabled and the method's exit is always logged.
            btnCancel.Enabled = False
            If TestEmail IsNot Nothing Then M2FMain.KillM2F_Mail(TestEmail)
            PublicValues.LogMethod("ProcessRunDragDrop", False)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the combo items from the "|"-separated MRUFolderList value, sorted when MRUSort
    ''' reads "true" in any letter case. Blank entries are skipped.
    ''' </summary>
    Private Sub LoadCombo(ByVal cboControl As ComboBox)
        Try
            Dim strFolders As List(Of String) = RegToList(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", "|", "")

            If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MRUSort", "").ToLower = "true" Then
                strFolders.Sort()
            End If

            Dim strFolder As String = ""

            With cboControl
                ' The drop-down is widened to the widest entry, measured in the combo's font, but
                ' is never made narrower than the combo itself. A failure to set the width is only
                ' logged.
                Dim NewWidth As Integer = .Width
                Dim AddWidth As Integer = 0
                .Items.Clear()
                For intFolder As Integer = 0 To strFolders.Count - 1
                    strFolder = strFolders(intFolder)
                    If strFolder.Trim <> "" Then
                        .Items.Add(strFolder)
                        AddWidth = TextRenderer.MeasureText(strFolder, .Font).Width
                        If AddWidth > NewWidth Then
                            NewWidth = AddWidth
                        End If
                    End If
                Next

                Try
                    .DropDownWidth = NewWidth
                Catch ex As Exception
                    PublicValues.LogError("Error assigning Drag n Drop Combo.DropDownWidth: " + ex.Message, "MRUFolderList")
                End Try
            End With
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "LoadCombo")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the chosen shortcut name to a target in a fixed order. The order is the .lnk file
    ''' in the shortcut folder, then the .lnk file in pAdditionalShortcuts, then the .splink file in
    ''' the shortcut folder, then the .splink file in pAdditionalShortcuts. The first file found
    ''' wins.
    ''' </summary>
    Private Sub drpShortcuts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drpShortcuts.SelectedIndexChanged
        Try
            ' An empty selection leaves the current path untouched instead of clearing it.
            If drpShortcuts.Text = "" Then Exit Sub

            Dim strAddOn As String = M2FMetaCollect.GetShortcutFolder

            ' For example, the entry "Projects" is first looked up as Projects.lnk in the shortcut
            ' folder, and its resolved target is written with a trailing backslash.
            Dim strShortcutFile As String = M2FLib.GoodPath(strAddOn, True, "\") + drpShortcuts.Text + ".lnk"
            If System.IO.File.Exists(strShortcutFile) Then
                cboSaveIn.Text = M2FLib.GoodPath(M2FLib.ResolveShortcutFolder(strShortcutFile), True, "\")
                Exit Sub
            End If

            strAddOn = PublicValues.pAdditionalShortcuts

            strShortcutFile = M2FLib.GoodPath(strAddOn, True, "\") + drpShortcuts.Text + ".lnk"
            If System.IO.File.Exists(strShortcutFile) Then
                cboSaveIn.Text = M2FLib.GoodPath(M2FLib.ResolveShortcutFolder(strShortcutFile), True, "\")
                Exit Sub
            End If

            strShortcutFile = M2FLib.GoodPath(M2FMetaCollect.GetShortcutFolder, True, "\") + drpShortcuts.Text + ".splink"
            If System.IO.File.Exists(strShortcutFile) Then
                ' A .splink file yields the stored SharePoint link as it is, without GoodPath.
                cboSaveIn.Text = M2FLib.ReadSPShortcut(strShortcutFile, "", "", "", "")
                Exit Sub
            End If

            strShortcutFile = M2FLib.GoodPath(strAddOn, True, "\") + drpShortcuts.Text + ".splink"
            If System.IO.File.Exists(strShortcutFile) Then
                cboSaveIn.Text = M2FLib.ReadSPShortcut(strShortcutFile, "", "", "", "")
                Exit Sub
            End If

            ' If no matching shortcut file exists in either folder, the path is cleared, which
            ' also blanks the status line through TextChanged.
            cboSaveIn.Text = ""
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "drpShortcuts_SelectedIndexChanged")
        End Try
    End Sub
End Class
