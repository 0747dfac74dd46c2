Public Class clsOptions

    ''' <summary>
    ''' Default caption for the folder browser, replaced through BrowseFolderCaption and passed to
    ''' M2FLib.BrowseFolder in btnBrowse_Click.
    ''' </summary>
    Private m_BrowseFolderCaption As String = "Select a directory..."
    ''' <summary>
    ''' Filled by the DirsErrorMsgs setter, one entry per semicolon-separated part; the setter
    ''' clears it first, so repeated assignment does not accumulate entries.
    ''' </summary>
    Private m_DirsErrorMsgs As New List(Of String)
    ''' <summary>
    ''' Shown by CheckPrefix when the date prefix fails either of its checks, but only while
    ''' m_AllowMsg is True.
    ''' </summary>
    Private m_PrefixErrMsg As String = ""
    Private m_SharepointErrMsg As String = ""
    Private m_ShortcutTooltip As String = ""
    ''' <summary>
    ''' CheckValues clears this, SetErrorMsg appends exception messages joined by "; ", and
    ''' btnOK_Click replaces it with the result of Options.SaveOptions.
    ''' </summary>
    Private m_ErrorMsg As String = ""
    ''' <summary>
    ''' Gates the message boxes in CheckPrefix and CheckText only; the path messages in CheckValues
    ''' appear regardless, and with False the checks still fail, just silently.
    ''' </summary>
    Private m_AllowMsg As Boolean = False
    Private m_JustStarted As Boolean = True
    ''' <summary>
    ''' Text of a save-path box captured when it gets focus; one field serves all four boxes, so it
    ''' holds whichever box was entered last, and the TextChanged handlers restore it when CheckText
    ''' rejects new text.
    ''' </summary>
    Private m_txtPathPrevious As String = ""
    ''' <summary>
    ''' Per-box messages that CheckValues shows when the resolved path for that box fails
    ''' FileSystemManipulation.isPath.
    ''' </summary>
    Private m_saveDir1ErrorMsg As String = ""
    Private m_saveDir2ErrorMsg As String = ""
    Private m_saveDir3ErrorMsg As String = ""
    Private m_saveDirShortcutsErrorMsg As String = ""

    ''' <summary>
    ''' Evaluated once when the form is created: True when M2FLib.MailToFileLicense(False) returns 4
    ''' or 2, and then DisablePolicyControls and SetLicenseLimitations keep save paths 1 and 2 with
    ''' their browse buttons disabled; Or does not short-circuit, so the function runs twice.
    ''' </summary>
    Private m_LimitingLicense As Boolean = M2FLib.MailToFileLicense(False) = 4 Or
                                           M2FLib.MailToFileLicense(False) = 2

    Private Sub btnOK_Click(sender As System.Object,
                            e As System.EventArgs) Handles btnOK.Click
        Try
            ' CheckValues shows its own message and moves focus to the failing box, so on False
            ' the form simply stays open for correction.
            If CheckValues() Then
                ' SaveOptions returns error text that replaces any earlier message. The form
                ' closes only after a save attempt that did not throw. Every combo passes its
                ' SelectedIndex, so the order of each list must match what SaveOptions expects.
                Me.m_ErrorMsg = Options.SaveOptions(Me.cboSaveScreen.SelectedIndex, _
                                    Me.cboActionOnSend.SelectedIndex, Me.cboSaveInOL.SelectedIndex, Me.cboInitialSelection.SelectedIndex,
                                    Me.cboDateFirst.SelectedIndex, Me.cboJolietStorage.Enabled, Me.cboJolietStorage.SelectedIndex,
                                    Me.cboAttachSeparate.SelectedIndex, Me.cboRenameAttachments.SelectedIndex, Me.txtDatePrefix.Text, Me.cboLanguage.SelectedIndex,
                                    Me.txtSavePath1.Text, Me.txtSavePath2.Text, Me.txtSavePath3.Text, Me.txtSavePathShortcuts.Text)
                Me.Close()
            End If
        Catch ex As Exception
            ' The exception text is appended to whatever CheckValues left in m_ErrorMsg, and the
            ' form stays open.
            Me.SetErrorMsg("btnOK_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without calling SaveOptions; ErrorMsg keeps whatever the last OK attempt left there.
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object,
                                e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Sub Initialize()

        ' OK starts disabled, and only EnableOK sets it back to True, through the steps below or
        ' any change handler.
        Me.btnOK.Enabled = False
        ' Paths 1, 2 and Shortcuts may not hold an https address, so such a value is cleared here
        ' and OK is enabled so the cleared value can be saved; the Text assignment also raises
        ' that box's TextChanged handler.
        If Me.txtSavePath1.Text.StartsWith("https") Then
            Me.txtSavePath1.Text = ""
            EnableOK()
        End If
        If Me.txtSavePath2.Text.StartsWith("https") Then
            Me.txtSavePath2.Text = ""
            EnableOK()
        End If
        If Me.txtSavePathShortcuts.Text.StartsWith("https") Then
            Me.txtSavePathShortcuts.Text = ""
            EnableOK()
        End If
        ' An empty shortcut folder is filled from M2FMetaCollect.GetShortcutFolder(); this also
        ' applies right after the https case above has cleared the box.
        If Me.txtSavePathShortcuts.Text = "" Then
            Me.txtSavePathShortcuts.Text = M2FMetaCollect.GetShortcutFolder()
            EnableOK()
        End If

        ' With pMerkel set, the save screen combo and label are disabled; DisablePolicyControls
        ' sets the same two from policy, so the later call of the two wins.
        Me.lblSaveScreen.Enabled = Not (PublicValues.pMerkel)
        Me.cboSaveScreen.Enabled = Not (PublicValues.pMerkel)

    End Sub

    ''' <summary>
    ''' Locks each setting whose policy registry value is non-empty: the control and its label get
    ''' Enabled False, and an empty policy value enables them. Each pair is handled independently,
    ''' in the order shown.
    ''' </summary>
    Public Sub DisablePolicyControls()

        Try

            Dim RegKeyValue As String = ""
            Dim RegKey2Value As String = ""

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("Configkey")

            Me.cboSaveScreen.Enabled = (RegKeyValue = "")
            Me.lblSaveScreen.Enabled = Me.cboSaveScreen.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("ActieBijSend")
            Me.cboActionOnSend.Enabled = (RegKeyValue = "")
            Me.lblActionOnSend.Enabled = Me.cboActionOnSend.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("Emailbehoud")
            Me.cboSaveInOL.Enabled = (RegKeyValue = "")
            Me.lblSaveInOL.Enabled = Me.cboSaveInOL.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("InitialSelection")
            Me.cboInitialSelection.Enabled = (RegKeyValue = "")
            Me.lblInitialSelection.Enabled = Me.cboInitialSelection.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("DatumEerst")
            Me.cboDateFirst.Enabled = (RegKeyValue = "")
            Me.lblDateFirst.Enabled = Me.cboDateFirst.Enabled
            ' The prefix box needs both an empty DatumEerst policy and DateFirst index 2, the same
            ' index cboDateFirst_SelectedIndexChanged uses; index 0, or a set policy, leaves it
            ' disabled.
            Me.txtDatePrefix.Enabled = (Me.cboDateFirst.SelectedIndex = 2) And (RegKeyValue = "")
            Me.lblDatePrefix.Enabled = Me.txtDatePrefix.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("MaxLen")
            ' MaxLen is the one exception: the storage combo stays enabled when the policy is
            ' empty or when the application's own MaxLen setting is "64" or "100", whatever the
            ' policy holds; btnOK_Click passes this Enabled state to SaveOptions.
            RegKey2Value = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MaxLen", "", Nothing)
            Me.cboJolietStorage.Enabled = (RegKeyValue = "") Or (RegKey2Value = "64") Or (RegKey2Value = "100")
            Me.lblJolietStorage.Enabled = Me.cboJolietStorage.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("AttachmentsMeeOpslaan")
            Me.cboAttachSeparate.Enabled = (RegKeyValue = "")
            Me.lblAttachSeparate.Enabled = Me.cboAttachSeparate.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("HernoemAttachments")
            Me.cboRenameAttachments.Enabled = (RegKeyValue = "")
            Me.lblRenameAttachments.Enabled = Me.cboRenameAttachments.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("DefaultDirectory1")
            ' Paths 1 and 2 also need a non-limiting license; the shortcut folder and path 3 below
            ' depend on policy alone.
            Me.txtSavePath1.Enabled = (RegKeyValue = "") And (Not m_LimitingLicense)
            Me.lblSaveLocation1.Enabled = Me.txtSavePath1.Enabled
            Me.btnBrowse1.Enabled = Me.txtSavePath1.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("DefaultDirectory2")
            Me.txtSavePath2.Enabled = (RegKeyValue = "") And (Not m_LimitingLicense)
            Me.lblSaveLocation2.Enabled = Me.txtSavePath2.Enabled
            Me.btnBrowse2.Enabled = Me.txtSavePath2.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("ShortcutFolder")
            Me.txtSavePathShortcuts.Enabled = (RegKeyValue = "")
            Me.lblSaveLocationShortcuts.Enabled = Me.txtSavePathShortcuts.Enabled
            Me.btnBrowseShortcuts.Enabled = Me.txtSavePathShortcuts.Enabled

            RegKeyValue = INIRegistryLib.GetPolicyRegValue("DefaultDirectory3")
            Me.txtSavePath3.Enabled = (RegKeyValue = "")
            Me.lblSaveLocation3.Enabled = Me.txtSavePath3.Enabled
            Me.btnBrowse3.Enabled = Me.txtSavePath3.Enabled

        Catch ex As Exception
            ' If any read throws, the controls after it keep their previous Enabled state; the
            ' error is logged under the name "DisablePolicyINIControls".
            PublicValues.LogError(ex.Message, "DisablePolicyINIControls")
        End Try

    End Sub

    Public WriteOnly Property FormTitle As String
        Set(value As String)
            ' The form caption gets a leading space before the given text.
            Me.Text = " " & value
        End Set
    End Property

    Public WriteOnly Property SimpleFolderBrowser As Boolean
        Set(value As Boolean)
            ' Writes M2FLib.SimpleFldBrowser rather than a field of this form.
            M2FLib.SimpleFldBrowser = value
        End Set
    End Property

    Public WriteOnly Property gbxOLSettingsCaption As String
        Set(value As String)
            Me.gbxOLSettings.Text = value
        End Set
    End Property

    Public WriteOnly Property lblSaveScreenCaption As String
        Set(value As String)
            Me.lblSaveScreen.Text = value
        End Set
    End Property

    Public WriteOnly Property lblActionOnSendCaption As String
        Set(value As String)
            Me.lblActionOnSend.Text = value
        End Set
    End Property

    Public WriteOnly Property lblSaveInOLCaption As String
        Set(value As String)
            Me.lblSaveInOL.Text = value
        End Set
    End Property

    Public WriteOnly Property lblInitialSelectionCaption As String
        Set(value As String)
            Me.lblInitialSelection.Text = value
        End Set
    End Property

    Public WriteOnly Property gbxSaveSettingsCaption As String
        Set(value As String)
            Me.gbxSaveSettings.Text = value
        End Set
    End Property

    Public WriteOnly Property lblDateFirstCaption As String
        Set(value As String)
            Me.lblDateFirst.Text = value
        End Set
    End Property

    Public WriteOnly Property lblDatePrefixCaption As String
        Set(value As String)
            Me.lblDatePrefix.Text = value
        End Set
    End Property

    Public WriteOnly Property lblJolietStorageCaption As String
        Set(value As String)
            Me.lblJolietStorage.Text = value
        End Set
    End Property

    Public WriteOnly Property lblAttachSeparateCaption As String
        Set(value As String)
            Me.lblAttachSeparate.Text = value
        End Set
    End Property

    Public WriteOnly Property lblRenameAttachmentsCaption As String
        Set(value As String)
            Me.lblRenameAttachments.Text = value
        End Set
    End Property

    Public WriteOnly Property gbxSaveLocationsCaption As String
        Set(value As String)
            Me.gbxSaveLocations.Text = value
        End Set
    End Property

    Public WriteOnly Property lblSaveLocationCaption As String
        Set(value As String)
            ' Sets the same label as SaveDir1Label, so of the two the value assigned last is
            ' shown.
            Me.lblSaveLocation1.Text = value
        End Set
    End Property

    Public WriteOnly Property btnOKCaption As String
        Set(value As String)
            Me.btnOK.Text = value
        End Set
    End Property

    Public WriteOnly Property btnCancelCaption As String
        Set(value As String)
            Me.btnCancel.Text = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg As String
        Get
            ' Holds the text SaveOptions returned on the last OK, or the exception messages
            ' collected by SetErrorMsg when validation or saving threw.
            Return m_ErrorMsg
        End Get
    End Property

    Public WriteOnly Property AllowMsg As Boolean
        Set(value As Boolean)
            Me.m_AllowMsg = value
        End Set
    End Property

    Public WriteOnly Property cboSaveScreenValues As String
        Set(value As String)
            ' Each ...Values property replaces the combo's items through FillCombo, which drops
            ' the current selection, so set the list before the matching ...Index property.
            FillCombo(Me.cboSaveScreen, value)
        End Set
    End Property

    Public WriteOnly Property cboSaveScreenTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboSaveScreen, value)
        End Set
    End Property

    Public Property cboSaveScreenIndex As Integer
        Get
            ' Returns -1 when nothing is selected; the setter goes through SetComboValue, which
            ' falls back to index 0 for an out-of-range value.
            Return Me.cboSaveScreen.SelectedIndex
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboSaveScreen, value)
        End Set
    End Property

    Public WriteOnly Property BestandsNaamTaal As Boolean
        Set(value As Boolean)
            ' When shown, the save screen combo is sized to end 6 pixels left of cboLanguage, e.g.
            ' cboLanguage at X 300 and cboSaveScreen at X 120 give width 174; when hidden, it
            ' takes the width of cboActionOnSend.
            Me.cboLanguage.Visible = value
            If value = True Then
                Me.cboSaveScreen.Width = Me.cboLanguage.Location.X - 6 - Me.cboSaveScreen.Location.X
            Else
                Me.cboSaveScreen.Width = Me.cboActionOnSend.Width
            End If
        End Set
    End Property

    Public WriteOnly Property cboLanguageValues As String
        Set(value As String)
            FillCombo(Me.cboLanguage, value)
        End Set
    End Property

    Public Property cboLanguageIndex As Integer
        Get
            Return Me.cboLanguage.SelectedIndex
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboLanguage, value)
        End Set
    End Property

    Public WriteOnly Property cboActionOnSendValues As String
        Set(value As String)
            FillCombo(Me.cboActionOnSend, value)
        End Set
    End Property

    Public WriteOnly Property cboActionOnSendTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboActionOnSend, value)
        End Set
    End Property

    Public Property cboActionOnSendIndex As Integer
        Get
            Return Me.cboActionOnSend.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboActionOnSend, value)
        End Set
    End Property

    Public WriteOnly Property cboSaveInOLValues As String
        Set(value As String)
            FillCombo(Me.cboSaveInOL, value)
        End Set
    End Property

    Public WriteOnly Property cboSaveInOLTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboSaveInOL, value)
        End Set
    End Property

    Public Property cboSaveInOLIndex As Integer
        Get
            Return Me.cboSaveInOL.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboSaveInOL, value)
        End Set
    End Property

    Public WriteOnly Property cboInitialSelectionValues As String
        Set(value As String)
            FillCombo(Me.cboInitialSelection, value)
        End Set
    End Property

    Public Property cboInitialSelectionIndex As Integer
        Get
            Return Me.cboInitialSelection.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboInitialSelection, value)
        End Set
    End Property

    Public WriteOnly Property cboDateFirstValues As String
        Set(value As String)
            FillCombo(Me.cboDateFirst, value)
        End Set
    End Property

    Public WriteOnly Property cboDateFirstTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboDateFirst, value)
        End Set
    End Property

    Public Property cboDateFirstIndex As Integer
        Get
            Return Me.cboDateFirst.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboDateFirst, value)
        End Set
    End Property

    Public Property txtDatePrefixValue As String
        Get
            Return Me.txtDatePrefix.Text
        End Get
        Set(value As String)
            Me.txtDatePrefix.Text = value
        End Set
    End Property

    Public WriteOnly Property txtDatePrefixTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.txtDatePrefix, value)
        End Set
    End Property

    Public WriteOnly Property cboJolietStorageValues As String
        Set(value As String)
            FillCombo(Me.cboJolietStorage, value)
        End Set
    End Property

    Public WriteOnly Property cboJolietStorageTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboJolietStorage, value)
        End Set
    End Property

    Public Property cboJolietStorageIndex As Integer
        Get
            Return Me.cboJolietStorage.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboJolietStorage, value)
        End Set
    End Property

    Public WriteOnly Property cboAttachSeparateValues As String
        Set(value As String)
            FillCombo(Me.cboAttachSeparate, value)
        End Set
    End Property

    Public WriteOnly Property cboAttachSeparateTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboAttachSeparate, value)
        End Set
    End Property

    Public Property cboAttachSeparateIndex As Integer
        Get
            Return Me.cboAttachSeparate.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboAttachSeparate, value)
        End Set
    End Property

    Public WriteOnly Property cboRenameAttachmentsValues As String
        Set(value As String)
            FillCombo(Me.cboRenameAttachments, value)
        End Set
    End Property

    Public WriteOnly Property cboRenameAttachmentsTooltip As String
        Set(value As String)
            Me.OptionsToolTips.SetToolTip(Me.cboRenameAttachments, value)
        End Set
    End Property

    Public Property cboRenameAttachmentsIndex As Integer
        Get
            Return Me.cboRenameAttachments.SelectedIndex()
        End Get
        Set(value As Integer)
            SetComboValue(Me.cboRenameAttachments, value)
        End Set
    End Property

    Public WriteOnly Property SaveDir1Value As String
        Set(value As String)
            ' Setting any save path text raises that box's TextChanged handler, which may restore
            ' the previous text or enable OK.
            Me.txtSavePath1.Text = value
        End Set
    End Property

    Public WriteOnly Property SaveDir2Value As String
        Set(value As String)
            Me.txtSavePath2.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so value is Object and is converted to String when assigned to
    ''' Text.
    ''' </summary>
    Public WriteOnly Property SaveDirShortcutsValue
        Set(value)
            Me.txtSavePathShortcuts.Text = value
        End Set
    End Property

    Public WriteOnly Property SaveDir3Value As String
        Set(value As String)
            Me.txtSavePath3.Text = value
        End Set
    End Property

    Public WriteOnly Property SaveDir1Label As String
        Set(value As String)
            Me.lblSaveLocation1.Text = value
        End Set
    End Property

    Public WriteOnly Property SaveDir2Label As String
        Set(value As String)
            Me.lblSaveLocation2.Text = value
        End Set
    End Property

    Public WriteOnly Property SaveDirShortcutsLabel
        Set(value)
            Me.lblSaveLocationShortcuts.Text = value
        End Set
    End Property

    Public WriteOnly Property SaveDir3Label As String
        Set(value As String)
            Me.lblSaveLocation3.Text = value
        End Set
    End Property

    Public WriteOnly Property saveDir1ErrorMsg As String
        Set(value As String)
            Me.m_saveDir1ErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property saveDir2ErrorMsg As String
        Set(value As String)
            Me.m_saveDir2ErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property saveDirShortcutsErrorMsg As String
        Set(value As String)
            Me.m_saveDirShortcutsErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property saveDir3ErrorMsg As String
        Set(value As String)
            Me.m_saveDir3ErrorMsg = value
        End Set
    End Property

    Public Sub SetLicenseLimitations()

        ' Sets paths 1 and 2 with their labels and browse buttons from m_LimitingLicense alone, so
        ' called after DisablePolicyControls it can re-enable a path that policy had locked.
        Me.txtSavePath1.Enabled = Not m_LimitingLicense
        Me.txtSavePath2.Enabled = Not m_LimitingLicense
        Me.lblSaveLocation1.Enabled = Not m_LimitingLicense
        Me.lblSaveLocation2.Enabled = Not m_LimitingLicense
        Me.btnBrowse1.Enabled = Not m_LimitingLicense
        Me.btnBrowse2.Enabled = Not m_LimitingLicense

    End Sub

    Public Property txtPathValue As String
        Get
            ' Another accessor for save path 2, the same box SaveDir2Value writes.
            Return Me.txtSavePath2.Text
        End Get
        Set(value As String)
            Me.txtSavePath2.Text = value
        End Set
    End Property

#Region "Running options"

    Public WriteOnly Property BrowseFolderCaption As String
        Set(value As String)
            m_BrowseFolderCaption = value
        End Set
    End Property

    Public WriteOnly Property DirsErrorMsgs As String
        Set(value As String)
            m_DirsErrorMsgs.Clear()
            ' "a;b;" gives three entries, the last one empty; a Nothing value makes Split throw,
            ' and the setter does not catch that.
            Dim s() As String = value.Split(CType(";", Char))
            For Each r As String In s
                m_DirsErrorMsgs.Add(r)
            Next
        End Set
    End Property

    Public WriteOnly Property PrefixErrMsg As String
        Set(value As String)
            Me.m_PrefixErrMsg = value
        End Set
    End Property

    Public WriteOnly Property SharepointErrMsg As String
        Set(value As String)
            Me.m_SharepointErrMsg = value
        End Set
    End Property

    Public WriteOnly Property ShortcutTooltip As String
        Set(value As String)
            Me.m_ShortcutTooltip = value
        End Set
    End Property

    ''' <summary>
    ''' Items become the semicolon-separated parts in order, so a part's position is the
    ''' SelectedIndex SaveOptions later receives: "Yes;No" gives Yes at 0 and No at 1, and adjacent
    ''' or trailing semicolons add empty items.
    ''' </summary>
    Private Sub FillCombo(ByVal cboControl As ComboBox,
                          ByVal cboValues As String)
        With cboControl
            .Items.Clear()
            Dim s() As String = cboValues.Split(CType(";", Char))
            For Each r As String In s
                .Items.Add(r)
            Next
        End With
    End Sub

    ''' <summary>
    ''' An index outside -1 to Count-1 throws and is caught: with items present the first is
    ''' selected (asking for 5 in a three-item list selects 0), and with no items the selection
    ''' stays as it was; -1 is accepted and clears the selection.
    ''' </summary>
    Private Sub SetComboValue(ByVal cboControl As ComboBox,
                              ByVal SetIndex As Integer)
        With cboControl
            Try
                .SelectedIndex = SetIndex
            Catch ex As Exception
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Shared handler for the four browse buttons: GetSaveTextbox finds the box by name, its text
    ''' resolved through M2FLib.ResolvePath is the starting folder, and only a non-empty result
    ''' replaces the text.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As System.Object, 
                                e As System.EventArgs) Handles btnBrowse1.Click, btnBrowse2.Click,
                                                               btnBrowseShortcuts.Click, btnBrowse3.Click
        Try
            Dim tb As TextBox = Me.GetSaveTextbox(sender)
            ' If no box matched, tb is Nothing and reading tb.Text throws; the catch logs it and
            ' nothing changes.
            Dim InitialDirectory As String = M2FLib.ResolvePath(tb.Text)

            Dim SelectedDirectory As String = M2FLib.BrowseFolder(Me,
                                                                  Me.FolderBrowserDialog1,
                                                                  InitialDirectory,
                                                                  Me.m_BrowseFolderCaption)

            If SelectedDirectory <> "" Then
                ' Setting Text raises the box's TextChanged handler, so a browsed folder goes
                ' through the same CheckText and OK logic as typed text.
                tb.Text = SelectedDirectory
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnBrowse_Click")
        End Try
    End Sub

    Private Sub EnableOK()
        Me.btnOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancelling Validating keeps focus in the prefix box until CheckPrefix passes; with
    ''' m_AllowMsg False this happens without any message.
    ''' </summary>
    Private Sub txtDatePrefix_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDatePrefix.Validating
        If Not CheckPrefix() Then
            e.Cancel = True
        End If
    End Sub

    Private Sub cboDateFirst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboDateFirst.SelectedIndexChanged
        ' Index 2 is the only choice that enables the prefix box and its label, set here from the
        ' index alone, not from the DatumEerst policy.
        Me.lblDatePrefix.Enabled = (Me.cboDateFirst.SelectedIndex = 2)
        Me.txtDatePrefix.Enabled = (Me.cboDateFirst.SelectedIndex = 2)
        Me.EnableOK()
    End Sub

    Private Sub txtDatePrefix_TextChanged(sender As Object, e As System.EventArgs) Handles txtDatePrefix.TextChanged
        Me.EnableOK()
    End Sub

    Private Sub txtDatePrefix_Enter(sender As Object, e As System.EventArgs) Handles txtDatePrefix.Enter
        ' Selecting everything on entry lets typing replace the whole prefix.
        Me.txtDatePrefix.SelectAll()
    End Sub

    Private Sub cboInitialSelection_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboInitialSelection.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub cboSaveInOL_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSaveInOL.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub cboActionOnSend_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboActionOnSend.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub cboLanguage_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub cboSaveScreen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSaveScreen.SelectedIndexChanged
        Try
            ' Save screen index 2 disables Initial selection and Action on send and forces Action
            ' on send to index 1; any other index enables them again, decided by the index alone
            ' and not by policy.
            Me.lblInitialSelection.Enabled = (Me.cboSaveScreen.SelectedIndex <> 2)
            Me.cboInitialSelection.Enabled = Me.lblInitialSelection.Enabled
            If Me.cboSaveScreen.SelectedIndex = 2 Then
                ' Throws when cboActionOnSend has fewer than two items, and then the catch logs it
                ' and EnableOK below is skipped; when the index actually changes,
                ' cboActionOnSend_SelectedIndexChanged also runs.
                Me.cboActionOnSend.SelectedIndex = 1
            End If
            Me.cboActionOnSend.Enabled = Me.cboSaveScreen.SelectedIndex <> 2
            Me.lblActionOnSend.Enabled = Me.cboActionOnSend.Enabled
            Me.EnableOK()
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "cboSaveScreen_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub cboJolietStorage_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboJolietStorage.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub cboAttachSeparate_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAttachSeparate.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub cboRenameAttachments_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboRenameAttachments.SelectedIndexChanged
        Me.EnableOK()
    End Sub

    Private Sub txtPath_Enter(sender As Object, e As System.EventArgs) Handles txtSavePath1.Enter,
                                                                               txtSavePath2.Enter,
                                                                               txtSavePathShortcuts.Enter,
                                                                               txtSavePath3.Enter
        ' sender is late-bound, so Text is read through runtime binding; the value is kept so a
        ' rejected edit in this box can be undone.
        m_txtPathPrevious = sender.Text
    End Sub

#End Region

#Region "CheckValues"

    ''' <summary>
    ''' The prefix must pass Options.ValidDateFormat and then contain only characters found in
    ''' Options.ValidDateChars; the first failure returns False, with a message if allowed, and an
    ''' exception is recorded through SetErrorMsg and also counts as failure.
    ''' </summary>
    Private Function CheckPrefix() As Boolean
        Try
            If Not Options.ValidDateFormat(Me.txtDatePrefix.Text) Then
                If m_AllowMsg Then
                    MsgBox(m_PrefixErrMsg, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MailToFile")
                End If
                Return False
            End If
            Dim validChars As String = Options.ValidDateChars
            ' Each character is tested as a one-character substring; an empty prefix skips the
            ' loop, so its result rests on ValidDateFormat alone.
            For y As Integer = 0 To Me.txtDatePrefix.Text.Length - 1
                If Not validChars.Contains(Me.txtDatePrefix.Text.Substring(y, 1)) Then
                    If m_AllowMsg Then
                        MsgBox(m_PrefixErrMsg, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MailToFile")
                    End If
                    Return False
                End If
            Next
            Return True

        Catch ex As Exception
            SetErrorMsg("CheckPrefix: " & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Clears m_ErrorMsg, then checks the date prefix if enabled and each enabled, non-empty save
    ''' path in the order 1, 2, Shortcuts, 3. The first failure shows its message, focuses the box
    ''' and returns False, so later boxes are not checked.
    ''' </summary>
    Private Function CheckValues() As Boolean
        Me.m_ErrorMsg = ""
        Try
            If Me.txtDatePrefix.Enabled Then
                If Not CheckPrefix() Then
                    Me.txtDatePrefix.Focus()
                    Return False
                End If
            End If

            Dim csTempPath As String
            ' The three flags go to FileSystemManipulation.isPath; every path check resets all of
            ' them to False, so each path is tested with the same values.
            Dim bAllowNU As Boolean = False       ' no UNC allowed
            Dim bAllowSP As Boolean = False       ' no SP allowed
            Dim bCheckSECR As Boolean = False     ' no check on write rights
            If Me.txtSavePath1.Enabled Then
                If Me.txtSavePath1.Text <> "" Then
                    ' The check runs on the text after M2FLib.ResolvePath, not on the raw text in
                    ' the box.
                    csTempPath = M2FLib.ResolvePath(Me.txtSavePath1.Text)
                    If Not FileSystemManipulation.isPath(csTempPath, bAllowNU, bAllowSP, bCheckSECR) Then
                        ' Unlike the prefix message, this box appears even when m_AllowMsg is
                        ' False.
                        MsgBox(m_saveDir1ErrorMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "MailToFile")
                        Me.txtSavePath1.Focus()
                        Return False
                    End If
                End If
            End If

            If Me.txtSavePath2.Enabled Then
                If Me.txtSavePath2.Text <> "" Then
                    csTempPath = M2FLib.ResolvePath(Me.txtSavePath2.Text)
                    bCheckSECR = False
                    bAllowSP = False
                    bAllowNU = False
                    If Not FileSystemManipulation.isPath(csTempPath, bCheckSECR, bAllowSP, bAllowNU) Then
                        MsgBox(m_saveDir2ErrorMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "MailToFile")
                        Me.txtSavePath2.Focus()
                        Return False
                    End If
                End If
            End If

            If Me.txtSavePathShortcuts.Enabled Then
                If Me.txtSavePathShortcuts.Text <> "" Then
                    csTempPath = M2FLib.ResolvePath(Me.txtSavePathShortcuts.Text)
                    bAllowNU = False       ' no UNC allowed
                    bAllowSP = False       ' no SP allowed
                    bCheckSECR = False     ' no check on write rights
                    If Not FileSystemManipulation.isPath(csTempPath, bAllowNU, bAllowSP, bCheckSECR) Then
                        MsgBox(m_saveDirShortcutsErrorMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "MailToFile")
                        Me.txtSavePathShortcuts.Focus()
                        Return False
                    End If
                End If
            End If

            ' Path 3 is checked only when enabled. Text starting with "https" skips the path
            ' check.
            If Me.txtSavePath3.Enabled AndAlso Me.txtSavePath3.Text <> "" Then
                If Not Me.txtSavePath3.Text.StartsWith("https") Then
                    csTempPath = M2FLib.ResolvePath(Me.txtSavePath3.Text)
                    bCheckSECR = False
                    bAllowSP = False
                    bAllowNU = False
                    If Not FileSystemManipulation.isPath(csTempPath, bCheckSECR, bAllowSP, bAllowNU) Then
                        MsgBox(m_saveDir3ErrorMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "MailToFile")
                        Me.txtSavePath3.Focus()
                        Return False
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            ' An exception from any step ends up as "CheckValues: " plus its message in
            ' m_ErrorMsg, and btnOK_Click then keeps the form open.
            SetErrorMsg("CheckValues: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends rather than overwrites: "" then "A" gives "A", and a following "B" gives "A; B".
    ''' </summary>
    Private Sub SetErrorMsg(ByVal ErrMsg As String)
        If Me.m_ErrorMsg = "" Then
            Me.m_ErrorMsg = ErrMsg
        Else
            Me.m_ErrorMsg &= "; " & ErrMsg
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Maps a browse button to its box by name, e.g. "btnBrowse3" to "txtSavePath3" and
    ''' "btnBrowseShortcuts" to "txtSavePathShortcuts". Only direct children of gbxSaveLocations are
    ''' searched, so a box in another container is not found and Nothing is returned.
    ''' </summary>
    Private Function GetSaveTextbox(ByVal sender As Object) As TextBox
        Try
            Dim TbName As String = sender.Name
            TbName = TbName.Replace("btnBrowse", "txtSavePath")
            For Each ctrl As Control In Me.gbxSaveLocations.Controls
                If ctrl.Name = TbName Then
                    Return CType(ctrl, TextBox)
                End If
            Next
            Return Nothing
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetSaveTextbox")
            Return Nothing
        End Try
    End Function

    Private Sub txtSavePath1_TextChanged(sender As Object, e As EventArgs) Handles txtSavePath1.TextChanged
        If Not CheckText(Me.txtSavePath1.Text, True) Then
            Me.txtSavePath1.Text = m_txtPathPrevious
        Else
            If Me.txtSavePath1.Text <> LanReg.REG().RootKlPr Then
                EnableOK()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as path 1, compared against LanReg.REG().RootCorr.
    ''' </summary>
    Private Sub txtSavePath2_TextChanged(sender As Object, e As EventArgs) Handles txtSavePath2.TextChanged
        If Not CheckText(Me.txtSavePath2.Text, True) Then
            Me.txtSavePath2.Text = m_txtPathPrevious
        Else
            If Me.txtSavePath2.Text <> LanReg.REG().RootCorr Then
                EnableOK()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern; the comparison value is the shortcut folder from LanReg.REG() after
    ''' M2FLib.ResolvePath, so the resolved form counts as unchanged.
    ''' </summary>
    Private Sub txtSavePathShortcuts_TextChanged(sender As Object, e As EventArgs) Handles txtSavePathShortcuts.TextChanged
        If Not CheckText(Me.txtSavePathShortcuts.Text, True) Then
            Me.txtSavePathShortcuts.Text = m_txtPathPrevious
        Else
            If Me.txtSavePathShortcuts.Text <> M2FLib.ResolvePath(LanReg.REG().ShortcutFolder) Then
                EnableOK()
            End If
        End If
    End Sub

    Private Sub txtSavePath3_TextChanged(sender As Object, e As EventArgs) Handles txtSavePath3.TextChanged
        ' Path 3 passes False to CheckText, so https addresses are accepted here.
        If Not CheckText(Me.txtSavePath3.Text, False) Then
            Me.txtSavePath3.Text = m_txtPathPrevious
        Else
            If Me.txtSavePath3.Text <> LanReg.REG().RootFldr Then
                EnableOK()
            End If
            ' An https path also switches the save screen combo to the display string of
            ' ConfigKeyValue5; setting Text selects a matching item if one exists, which runs
            ' cboSaveScreen_SelectedIndexChanged.
            If Me.txtSavePath3.Text.StartsWith("https") Then
                Me.cboSaveScreen.Text = Options.ConfigKey2DisplayString(LanReg.REG().ConfigKeyValue5)
            End If
        End If
    End Sub

    Private Function CheckText(ByVal EnteredText As String, Optional CheckSharepoint As Boolean = False) As Boolean
        Try
            If CheckSharepoint AndAlso EnteredText.StartsWith("https://") Then
                If m_AllowMsg Then
                    MsgBox(m_SharepointErrMsg, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MailToFile")
                End If
                Return False
            End If

            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CheckText")
            Return False
        End Try
    End Function

End Class
