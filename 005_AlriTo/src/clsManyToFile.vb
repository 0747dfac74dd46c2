''' <summary>
''' Dialog that gathers the settings for copying mail from an Outlook folder into a Windows
''' directory. The caller sets captions, messages and starting values through the properties, calls
''' Initialize, shows the form, and then reads OK and the value properties. The Outlook folder is
''' chosen through Outlook's own folder picker and kept as a semicolon-joined text in
''' m_PickedFolderInfo; the directory comes from M2FLib.BrowseFolder or from typing, and Validating
''' copies typed text into m_WindowsFolderPath. OK checks the directory and folder before it sets
''' m_OK and closes. Errors are stored in m_ErrorMsg rather than thrown, and the range and period
''' checkboxes switch their own input controls on and off.
''' </summary>
Public Class clsManyToFile

    ''' <summary>
    ''' Used as the folder browser's caption until BrowseFolderCaption replaces it.
    ''' </summary>
    Dim m_BrowseFolderCaption As String = "Select a directory..."
    ''' <summary>
    ''' Either empty or "name;path;EntryID" as built by btnOutlookFolder_Click; the PickedFolderInfo
    ''' setter accepts the same layout from the caller.
    ''' </summary>
    Dim m_PickedFolderInfo As String = ""
    ''' <summary>
    ''' Kept in step with txtDirectory by the property setter, the browse button and
    ''' txtDirectory_Validating; btnOK_Click checks this value with isPath.
    ''' </summary>
    Dim m_WindowsFolderPath As String = ""
    ''' <summary>
    ''' Written by the date setters, the folder picker and btnOK_Click; the shown code never clears
    ''' it, so it holds the most recent error.
    ''' </summary>
    Dim m_ErrorMsg As String = ""
    Dim m_ExternalErrorMsg As String = ""
    Dim m_InvalidPathErrorMsg As String = ""
    Dim m_PathTooLongErrorMsg As String = ""
    Dim m_InvalidOutlookFolderMsg As String = ""
    Dim m_RangeVisible As Boolean = False
    Dim m_RangeStart As String = ""
    Dim m_RangeEnd As String = ""
    ''' <summary>
    ''' Becomes True only when btnOK_Click succeeds; Initialize and Cancel set it back to False.
    ''' </summary>
    Dim m_OK As Boolean = False

    ''' <summary>
    ''' Resets the per-show state. Set WindowsFolderPath before calling it so the directory box
    ''' shows that path. m_PickedFolderInfo is not cleared here.
    ''' </summary>
    Public Sub Initialize()

        txtOutlookFolder.Text = ""              'geselecteerde map
        txtDirectory.Text = m_WindowsFolderPath 'windows directory
        btnOutlookFolder.Focus()
        m_OK = False

    End Sub


    Public WriteOnly Property SimpleFolderBrowser As Boolean
        Set(bvalue As Boolean)
            ' The flag is stored on M2FLib rather than in this dialog.
            M2FLib.SimpleFldBrowser = bvalue
        End Set
    End Property

    Public ReadOnly Property OK As Boolean
        Get
            Return m_OK
        End Get
    End Property

    Public Property ErrorMsg As String
        Get
            Return m_ErrorMsg
        End Get
        Set(value As String)
            m_ErrorMsg = value
        End Set
    End Property
    Public Property ExternalErrorMsg As String
        Get
            Return m_ExternalErrorMsg
        End Get
        Set(value As String)
            m_ExternalErrorMsg = value
        End Set
    End Property

    Public Property InvalidPathErrorMsg As String
        Get
            Return m_InvalidPathErrorMsg
        End Get
        Set(value As String)
            m_InvalidPathErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property PathTooLongErrorMsg As String
        Set(value As String)
            m_PathTooLongErrorMsg = value
        End Set
    End Property


    Public Property InvalidOutlookFolderMsg As String
        Get
            Return m_InvalidOutlookFolderMsg
        End Get
        Set(value As String)
            m_InvalidOutlookFolderMsg = value
        End Set
    End Property


    Public WriteOnly Property FormTitle As String
        Set(value As String)
            ' A leading space is always put before the caption.
            Me.Text = " " & value
        End Set
    End Property

    Public WriteOnly Property OutlookFolderLabel As String
        Set(value As String)
            lblOutlookFolder.Text = value
        End Set
    End Property
    Public WriteOnly Property OutlookFolderButton As String
        Set(value As String)
            btnOutlookFolder.Text = value
        End Set
    End Property

    Public WriteOnly Property OutlookSubfoldersCheckbox As String
        Set(value As String)
            chkOutlookSubfolders.Text = value
        End Set
    End Property

    Public WriteOnly Property RangeFromLabel As String
        Set(value As String)
            lblRangeFrom.Text = value
        End Set
    End Property
    Public WriteOnly Property RangeTillLabel As String
        Set(value As String)
            lblRangeTill.Text = value
        End Set
    End Property

    Public Property RangeVisible As Boolean
        Get
            ' Returns the stored flag, not grpRange.Visible, so it keeps the set value even before
            ' the form is shown.
            Return (m_RangeVisible)
        End Get
        Set(value As Boolean)
            m_RangeVisible = value
            grpRange.Visible = value
        End Set
    End Property
    Public WriteOnly Property RangeLabel As String
        Set(value As String)
            chkRange.Text = value
        End Set
    End Property

    Public Property RangeChecked As Boolean
        Get
            ' Reads and writes the checkbox directly, with no backing field.
            Return chkRange.Checked
        End Get
        Set(bValue As Boolean)
            chkRange.Checked = bValue
        End Set
    End Property

    Public Property RangeStart As String
        Get
            Return m_RangeStart
        End Get
        Set(value As String)
            m_RangeStart = value
            ' Setting the text also raises txtFrom_TextChanged, which writes the same value into
            ' m_RangeStart again. The value stays as text and is never checked as a number.
            txtFrom.Text = value
        End Set
    End Property

    Public Property RangeEnd As String
        Get
            Return m_RangeEnd
        End Get
        Set(value As String)
            m_RangeEnd = value
            ' Writes the same value twice, as RangeStart does, through txtTill_TextChanged.
            txtTill.Text = value
        End Set
    End Property

    Public WriteOnly Property WindowsFolderLabel As String
        Set(value As String)
            lblDirectory.Text = value
        End Set
    End Property
    Public WriteOnly Property BrowseFolderCaption As String
        Set(value As String)
            m_BrowseFolderCaption = value
        End Set
    End Property

    Public WriteOnly Property PeriodCheckbox As String
        Set(value As String)
            chkPeriod.Text = value
        End Set
    End Property

    Public WriteOnly Property PeriodFromLabel As String
        Set(value As String)
            lblPeriodFrom.Text = value
        End Set
    End Property
    Public WriteOnly Property PeriodTillLabel As String
        Set(value As String)
            lblPeriodTill.Text = value
        End Set
    End Property

    Public WriteOnly Property AttachmentsSaveTooltip As String
        Set(value As String)
            ManyToFileTooltips.SetToolTip(chkAttachmentsSave, value)
        End Set
    End Property


    Public WriteOnly Property AttachmentsSaveCheckbox As String
        Set(value As String)
            chkAttachmentsSave.Text = value
        End Set
    End Property
    Public WriteOnly Property OKBtn As String
        Set(value As String)
            btnOK.Text = value
        End Set
    End Property
    Public WriteOnly Property CancelBtn As String
        Set(value As String)
            btnCancel.Text = value
        End Set
    End Property

    Public Property PickedFolderInfo As String
        Get
            Return m_PickedFolderInfo
        End Get
        Set(value As String)
            m_PickedFolderInfo = value
            ' An empty value clears the box. Otherwise only the first part, the folder name, is
            ' shown; for example "Inbox;\\Box\Inbox;ID" shows "Inbox". The folder picker shows the
            ' full FolderPath instead.
            If m_PickedFolderInfo = "" Then
                txtOutlookFolder.Text = ""
            Else
                Dim folderInfo As String() = m_PickedFolderInfo.Split(";"c)
                txtOutlookFolder.Text = folderInfo(0)   'folder name is in first position
            End If
        End Set
    End Property
    Public Property WindowsFolderPath As String
        Get
            Return (m_WindowsFolderPath)
        End Get
        Set(value As String)
            m_WindowsFolderPath = value
            txtDirectory.Text = m_WindowsFolderPath
        End Set
    End Property
    Public Property IncludeSubfolders As Boolean
        Get
            Return chkOutlookSubfolders.Checked
        End Get
        Set(bvalue As Boolean)
            chkOutlookSubfolders.Checked = bvalue
        End Set
    End Property

    Public Property PeriodChecked As String
        Get
            ' The value is passed as text: the getter gives Boolean.ToString ("True" or "False"),
            ' and the setter turns the text back into a Boolean with
            ' BasicFunctions.StringToBoolean.
            Return chkPeriod.Checked.ToString
        End Get
        Set(sValue As String)
            chkPeriod.Checked = BasicFunctions.StringToBoolean(sValue)
        End Set
    End Property


    Public Property PeriodDateFrom As String
        Get
            ' Gives eight digits: a four-digit year, then a two-digit month and a two-digit day.
            ' This is the same layout the setter parses.
            Return Format(dtpFrom.Value, "yyyyMMdd")
        End Get
        Set(sValue As String)
            Try
                ' An empty value leaves the picker unchanged. Text that does not match yyyyMMdd
                ' exactly makes ParseExact throw; the message goes into m_ErrorMsg and the picker
                ' keeps its old date.
                If sValue <> "" Then
                    dtpFrom.Value = DateTime.ParseExact(sValue, "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None)
                End If
            Catch ex As Exception
                m_ErrorMsg = ex.Message
            End Try

        End Set
    End Property

    Public Property PeriodDateTill As String
        Get
            Return Format(dtpTill.Value, "yyyyMMdd")
        End Get
        Set(sValue As String)
            Try
                If sValue <> "" Then
                    ' Follows the same rules as PeriodDateFrom: empty text is ignored, and a parse
                    ' failure is stored in m_ErrorMsg.
                    dtpTill.Value = DateTime.ParseExact(sValue, "yyyyMMdd", System.Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None)
                End If
            Catch ex As Exception
                m_ErrorMsg = ex.Message
            End Try

        End Set
    End Property

    Public Property AttachmentsSave As Boolean
        Get
            Return (chkAttachmentsSave.Checked)
        End Get
        Set(bValue As Boolean)
            chkAttachmentsSave.Checked = bValue
        End Set
    End Property

    ''' <summary>
    ''' Only enables or disables the controls. The period getters still return the picker values
    ''' when the box is unchecked.
    ''' </summary>
    Private Sub chkPeriod_CheckedChanged(sender As Object, e As EventArgs) Handles chkPeriod.CheckedChanged

        lblPeriodFrom.Enabled = chkPeriod.Checked
        dtpFrom.Enabled = chkPeriod.Checked
        lblPeriodTill.Enabled = chkPeriod.Checked
        dtpTill.Enabled = chkPeriod.Checked

    End Sub

    ''' <summary>
    ''' Starts or connects to Outlook through interop and opens its folder dialog. PickFolder
    ''' returns Nothing when the user cancels, and then the earlier selection and text stay as they
    ''' were.
    ''' </summary>
    Private Sub btnOutlookFolder_Click(sender As Object, e As EventArgs) Handles btnOutlookFolder.Click
        Dim oApp As Microsoft.Office.Interop.Outlook.Application = Nothing
        Dim oMapiNameSpace As Microsoft.Office.Interop.Outlook.NameSpace = Nothing
        Dim oFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim folderInfo As List(Of String)
        Dim i As Integer

        Try
            oApp = New Microsoft.Office.Interop.Outlook.Application
            oMapiNameSpace = oApp.GetNamespace("MAPI")
            'Now get the selected outlook folder
            oFolder = oMapiNameSpace.PickFolder()
            If Not (oFolder Is Nothing) Then
                ' Cleared before rebuilding so a new pick never adds to the old text.
                m_PickedFolderInfo = ""
                txtOutlookFolder.Text = oFolder.FolderPath
                folderInfo = New List(Of String)
                folderInfo.Add(oFolder.Name)
                folderInfo.Add(oFolder.FolderPath)
                folderInfo.Add(oFolder.EntryID)
                For i = 0 To folderInfo.Count - 1
                    m_PickedFolderInfo += folderInfo(i) + ";"
                Next
                If m_PickedFolderInfo <> "" Then m_PickedFolderInfo = m_PickedFolderInfo.Substring(0, m_PickedFolderInfo.Length - 1) 'last ; removed
            End If

        Catch ex As Exception
            ' Any failure while creating Outlook or picking a folder is only stored, not shown.
            ' The dialog stays open and keeps the old selection.
            m_ErrorMsg = ex.Message
        Finally
            ' Only the local references are dropped here.
            If Not (oMapiNameSpace Is Nothing) Then
                oMapiNameSpace = Nothing
            End If
            If Not (oApp Is Nothing) Then
                oApp = Nothing
            End If
        End Try

    End Sub

    Private Sub btnDirectory_Click(sender As Object, e As EventArgs) Handles btnDirectory.Click
        ' Opens the browser at the current path with the set caption. An empty result means the
        ' user cancelled, so the path is left unchanged.
        Dim sdir As String = M2FLib.BrowseFolder(Me, FolderBrowserDialog1, m_WindowsFolderPath, m_BrowseFolderCaption)
        If sdir <> "" Then
            m_WindowsFolderPath = sdir
            txtDirectory.Text = m_WindowsFolderPath
        End If

    End Sub

    ''' <summary>
    ''' Each step appends a letter to f, so the logged error shows how far the checks got; for
    ''' example "abcd" means the checks passed and the failure came from isPath. m_OK becomes True
    ''' only on the success branch, just before Close; any exception leaves it False, is stored in
    ''' ErrorMsg and shown.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim f As String = "a"

        Try
            f += "b"
            ' These two checks use the text box, while the later isPath check uses
            ' m_WindowsFolderPath. That field matches the box because txtDirectory_Validating
            ' normally runs when focus moves to the button.
            If txtDirectory.Text.Trim = "" Then
                MsgBox(m_InvalidPathErrorMsg, MsgBoxStyle.Critical, "MailToFile")
                txtDirectory.Focus()
                Exit Sub
            End If
            If Not FileSystemManipulation.CheckPathLen(txtDirectory.Text, False, False) Then
                MsgBox(m_PathTooLongErrorMsg, MsgBoxStyle.Critical, "MailToFile")
                txtDirectory.Focus()
                Exit Sub
            End If
            f += "c"
            ' Only checks that something is shown in the box; PickedFolderInfo itself is not
            ' checked.
            If txtOutlookFolder.Text = "" Then
                MsgBox(m_InvalidOutlookFolderMsg, MsgBoxStyle.Critical, "MailToFile")
                Exit Sub
            End If

            f += "d"

            ' When isPath fails, no message is shown here; focus goes back to the directory box
            ' and the dialog stays open.
            If FileSystemManipulation.isPath(m_WindowsFolderPath, True, True, False) Then

                f += "e"
                m_OK = True
                ' Closing with m_OK True is how the caller learns that the settings were accepted.
                Me.Close()
            Else

                f += "f"
                txtDirectory.Focus()
            End If
            f += "g"
        Catch ex As Exception
            m_ErrorMsg = "btnOK_Click (f=" & f & "): " & ex.Message
            MsgBox(m_ErrorMsg, MsgBoxStyle.Critical, "MailToFile")
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Makes sure OK reads False after Cancel, even after an earlier successful OK on the same
        ' instance.
        m_OK = False
        Me.Close()
    End Sub

    Private Sub txtDirectory_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDirectory.Validating
        ' This is the only place where a typed path reaches m_WindowsFolderPath; text that never
        ' loses focus is not copied.
        m_WindowsFolderPath = txtDirectory.Text
    End Sub

    ''' <summary>
    ''' Works like chkPeriod_CheckedChanged; RangeStart and RangeEnd keep their values while the
    ''' controls are disabled.
    ''' </summary>
    Private Sub chkRange_CheckedChanged(sender As Object, e As EventArgs) Handles chkRange.CheckedChanged
        lblRangeFrom.Enabled = chkRange.Checked
        lblRangeTill.Enabled = chkRange.Checked
        txtFrom.Enabled = chkRange.Checked
        txtTill.Enabled = chkRange.Checked

    End Sub

    Private Sub txtFrom_TextChanged(sender As Object, e As EventArgs) Handles txtFrom.TextChanged
        ' Copies each change so RangeStart returns what the user typed, not only what the caller
        ' set.
        m_RangeStart = txtFrom.Text

    End Sub

    Private Sub txtFrom_Enter(sender As Object, e As EventArgs) Handles txtFrom.Enter
        'select all text to avoid init nr to be changed e.g. 1 into 11
        txtFrom.SelectAll()
    End Sub
    Private Sub txtTill_TextChanged(sender As Object, e As EventArgs) Handles txtTill.TextChanged
        m_RangeEnd = txtTill.Text
    End Sub

    Private Sub txtTill_Enter(sender As Object, e As EventArgs) Handles txtTill.Enter
        'select all text to avoid init nr to be changed e.g. 1 into 11
        txtTill.SelectAll()
    End Sub
    Private Sub txtDirectory_Enter(sender As Object, e As EventArgs) Handles txtDirectory.Enter
        ' Selects all text so that typing replaces the whole path instead of adding to it.
        txtDirectory.SelectAll()
    End Sub
End Class
