' Backs a dialog where the user picks an Outlook folder and a target directory, the directory
' being either a Windows path or a SharePoint link. The caller sets captions, messages and
' starting values through the properties, then calls Initialize before showing the form. After it
' closes, the caller reads OK and the chosen values. Several fields shadow controls and are kept
' current by TextChanged handlers, so the properties and the OK check see what the user typed.
' Three favorites combo boxes form a cascade (folder, first level, second level), and each choice
' rewrites the directory text box.
Imports System.Globalization
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class clsManyToFileSP
    ''' <summary>
    ''' Default caption for the folder browser; BrowseFolderCaption can replace it before
    ''' btnDirectory is clicked.
    ''' </summary>
    Dim m_BrowseFolderCaption As String = "Select a directory..."
    Dim m_PickedFolderInfo As String = ""
    Dim m_WindowsFolderPath As String = ""
    Dim m_ErrorMsg As String = ""
    Dim m_ExternalErrorMsg As String = ""
    Dim m_InvalidPathErrorMsg As String = ""
    Dim m_PathTooLongErrorMsg As String = ""
    Dim m_InvalidOutlookFolderMsg As String = ""
    Dim m_RangeVisible As Boolean = False
    Dim m_RangeStart As String = ""
    Dim m_RangeEnd As String = ""
    Dim m_OK As Boolean = False
    ''' <summary>
    ''' Resolved once when the form object is built; the favorites handlers below pass this value to
    ''' GetShortcuts and GetFavoritePath.
    ''' </summary>
    Dim m_FolderFavs As String = M2FMetaCollect.GetShortcutFolder()

    ''' <summary>
    ''' Call this after setting the properties and before showing the form. It clears the Outlook
    ''' folder text, so a PickedFolderInfo set earlier no longer shows. It also resets m_OK so that
    ''' a reused instance does not report an earlier OK.
    ''' </summary>
    Sub Initialize()
        txtOutlookFolder.Text = ""
        txtDirectory.Text = m_WindowsFolderPath
        btnOutlookFolder.Focus()
        LoadFavorites(cboFavsFolder, M2FMetaCollect.GetShortcutFolder(), True, M2FLib.FavType.FavTypeBoth)
        m_OK = False
    End Sub
    WriteOnly Property SimpleFolderBrowser As Boolean
        Set(value As Boolean)
            SimpleFldBrowser = value
        End Set
    End Property
    ReadOnly Property OK As Boolean
        Get
            Return m_OK
        End Get
    End Property
    Property ErrorMsg As String
        Get
            Return m_ErrorMsg
        End Get
        Set(value As String)
            m_ErrorMsg = value
        End Set
    End Property
    Property ExternalErrorMsg As String
        Get
            Return m_ExternalErrorMsg
        End Get
        Set(value As String)
            m_ExternalErrorMsg = value
        End Set
    End Property
    Property InvalidPathErrorMsg() As String
        Get
            Return m_InvalidPathErrorMsg
        End Get
        Set(value As String)
            m_InvalidPathErrorMsg = value
        End Set
    End Property
    WriteOnly Property PathTooLongErrorMsg() As String
        Set(value As String)
            m_PathTooLongErrorMsg = value
        End Set
    End Property
    Property InvalidOutlookFolderMsg() As String
        Get
            Return m_InvalidOutlookFolderMsg
        End Get
        Set(value As String)
            m_InvalidOutlookFolderMsg = value
        End Set
    End Property
    WriteOnly Property FormTitle As String
        Set(value As String)
            Me.Text = " " & value
        End Set
    End Property
    WriteOnly Property OutlookFolderLabel As String
        Set(value As String)
            lblOutlookFolder.Text = value
        End Set
    End Property
    WriteOnly Property OutlookFolderButton As String
        Set(value As String)
            btnOutlookFolder.Text = value
        End Set
    End Property
    WriteOnly Property OutlookSubfoldersCheckbox As String
        Set(value As String)
            chkOutlookSubfolders.Text = value
        End Set
    End Property
    WriteOnly Property RangeFromLabel As String
        Set(value As String)
            lblRangeFrom.Text = value
        End Set
    End Property
    WriteOnly Property RangeTillLabel As String
        Set(value As String)
            lblRangeTill.Text = value
        End Set
    End Property
    Property RangeVisible As Boolean
        Get
            Return m_RangeVisible
        End Get
        Set(value As Boolean)
            ' Stores the flag and shows or hides the range group box, so the getter reports the
            ' last value set, not the control's state.
            m_RangeVisible = value
            grpRange.Visible = value
        End Set
    End Property
    WriteOnly Property RangeLabel As String
        Set(value As String)
            chkRange.Text = value
        End Set
    End Property
    Property RangeChecked As Boolean
        Get
            Return chkRange.Checked
        End Get
        Set(value As Boolean)
            chkRange.Checked = value
        End Set
    End Property
    Property RangeStart As String
        Get
            Return m_RangeStart
        End Get
        Set(value As String)
            ' Setting txtFrom.Text also raises txtFrom_TextChanged, which writes the same value
            ' back to m_RangeStart; after that, the field follows whatever the user types.
            m_RangeStart = value
            txtFrom.Text = value
        End Set
    End Property
    Property RangeEnd As String
        Get
            Return m_RangeEnd
        End Get
        Set(value As String)
            m_RangeEnd = value
            txtTill.Text = value
        End Set
    End Property
    WriteOnly Property WindowsFolderLabel As String
        Set(value As String)
            lblDirectory.Text = value
        End Set
    End Property
    WriteOnly Property BrowseFolderCaption() As String
        Set(value As String)
            m_BrowseFolderCaption = value
        End Set
    End Property
 
    WriteOnly Property PeriodCheckbox As String
        Set(value As String)
            chkPeriod.Text = value
        End Set
    End Property
    WriteOnly Property PeriodFromLabel As String
        Set(value As String)
            lblPeriodFrom.Text = value
        End Set
    End Property
    WriteOnly Property PeriodTillLabel As String
        Set(value As String)
            lblPeriodTill.Text = value
        End Set
    End Property
    WriteOnly Property AttachmentsSaveTooltip As String
        Set(value As String)
            ManyToFileTooltips.SetToolTip(chkAttachmentsSave, value)
        End Set
    End Property
    WriteOnly Property AttachmentsSaveCheckbox As String
        Set(value As String)
            chkAttachmentsSave.Text = value
        End Set
    End Property
    WriteOnly Property OKBtn As String
        Set(value As String)
            btnOK.Text = value
        End Set
    End Property
    WriteOnly Property CancelBtn As String
        Set(value As String)
            btnCancel.Text = value
        End Set
    End Property
    Property PickedFolderInfo As String
        Get
            Return m_PickedFolderInfo
        End Get
        Set(value As String)
            'OutlookFolderName;OutlookFolderPath;OutlookFolderID;
            m_PickedFolderInfo = value
            ' The value is expected as "name;path;id". Only the part before the first semicolon is
            ' shown, and an empty value blanks the text box.
            If m_PickedFolderInfo = "" Then
                txtOutlookFolder.Text = ""
            Else
                txtOutlookFolder.Text = m_PickedFolderInfo.Split(CChar(";"))(0)
            End If
        End Set
    End Property
    Property WindowsFolderPath As String
        Get
            Return m_WindowsFolderPath
        End Get
        Set(value As String)
            ' The text box assignment raises txtDirectory_TextChanged, which stores the same text
            ' back in the field.
            m_WindowsFolderPath = value
            txtDirectory.Text = m_WindowsFolderPath
        End Set
    End Property
    Property IncludeSubfolders As Boolean
        Get
            Return chkOutlookSubfolders.Checked
        End Get
        Set(value As Boolean)
            chkOutlookSubfolders.Checked = value
        End Set
    End Property

    Property PeriodChecked As String
        Get
            ' Exposed as a string: the getter gives Boolean.ToString, which is "True" or "False",
            ' and the setter converts back through StringToBoolean.
            Return chkPeriod.Checked.ToString()
        End Get
        Set(value As String)
            chkPeriod.Checked = StringToBoolean(value)
        End Set
    End Property
    Property PeriodDateFrom As String
        Get
            ' The date is written as a four-digit year, two-digit month and two-digit day, so
            ' these strings sort in date order.
            Return Format(dtpFrom.Value, "yyyyMMdd")
        End Get
        Set(value As String)
            Try
                ' An empty string leaves the picker unchanged. A string that does not parse as
                ' yyyyMMdd keeps the old date and stores the exception text in m_ErrorMsg instead
                ' of throwing.
                If value <> "" Then dtpFrom.Value = DateTime.ParseExact(value, "yyyyMMdd", CultureInfo.CurrentCulture, DateTimeStyles.None)
            Catch ex As Exception
                m_ErrorMsg = ex.Message
            End Try
        End Set
    End Property
    Property PeriodDateTill As String
        Get
            Return Format(dtpTill.Value, "yyyyMMdd")
        End Get
        Set(value As String)
            Try
                If value <> "" Then dtpTill.Value = DateTime.ParseExact(value, "yyyyMMdd", CultureInfo.CurrentCulture, DateTimeStyles.None)
            Catch ex As Exception
                m_ErrorMsg = ex.Message
            End Try
        End Set
    End Property
    Property AttachmentsSave As Boolean
        Get
            Return chkAttachmentsSave.Checked
        End Get
        Set(value As Boolean)
            chkAttachmentsSave.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The period labels and date pickers are usable only while the period checkbox is ticked.
    ''' </summary>
    Private Sub chkPeriod_CheckedChanged(sender As Object, e As EventArgs) Handles chkPeriod.CheckedChanged
        lblPeriodFrom.Enabled = chkPeriod.Checked
        dtpFrom.Enabled = chkPeriod.Checked
        lblPeriodTill.Enabled = chkPeriod.Checked
        dtpTill.Enabled = chkPeriod.Checked
    End Sub

    ''' <summary>
    ''' Opens Outlook's own folder picker through the MAPI namespace. If the user cancels,
    ''' PickFolder returns Nothing and the earlier selection stays as it was.
    ''' </summary>
    Private Sub btnOutlookFolder_Click(sender As Object, e As EventArgs) Handles btnOutlookFolder.Click
        Dim appFolder As Outlook.Application = Nothing
        Dim nspFolder As Outlook.NameSpace = Nothing

        Try
            appFolder = New Outlook.Application
            nspFolder = appFolder.GetNamespace("MAPI")
            Dim objFolder As Outlook.MAPIFolder = nspFolder.PickFolder()

            If Not objFolder Is Nothing Then
                m_PickedFolderInfo = ""
                ' The button shows the folder's full path here, whereas the PickedFolderInfo
                ' setter shows the name field.
                txtOutlookFolder.Text = objFolder.FolderPath
                Dim buffer As New List(Of String)
                buffer.Add(objFolder.Name)
                buffer.Add(objFolder.FolderPath)
                buffer.Add(objFolder.EntryID)
                ' The values are joined as name;path;EntryID with a semicolon after each. The
                ' trailing semicolon is then cut, so "Inbox;", "\\Box\Inbox;", "ID;" becomes
                ' "Inbox;\\Box\Inbox;ID".
                For i As Integer = 0 To buffer.Count - 1
                    m_PickedFolderInfo &= buffer(i) & ";"
                Next
                If m_PickedFolderInfo <> "" Then m_PickedFolderInfo = m_PickedFolderInfo.Substring(0, m_PickedFolderInfo.Length - 1)
            End If
        Catch ex As Exception
            ' Errors from Outlook, including failure to start it, are kept in ErrorMsg instead of
            ' being shown.
            m_ErrorMsg = ex.Message
        Finally
            If nspFolder IsNot Nothing Then nspFolder = Nothing
            If appFolder IsNot Nothing Then appFolder = Nothing
        End Try
    End Sub

    Private Sub btnDirectory_Click(sender As Object, e As EventArgs) Handles btnDirectory.Click
        'Pick a folder
        Dim pickedFolder As String
        pickedFolder = BrowseFolder(Me, FolderBrowserDialog1, m_WindowsFolderPath, m_BrowseFolderCaption)
        ' An empty result from BrowseFolder leaves the current directory untouched.
        If pickedFolder <> "" Then
            m_WindowsFolderPath = pickedFolder
            txtDirectory.Text = m_WindowsFolderPath
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' f gains one letter at each checkpoint, so the error message shows how far the method
        ' got. For example, an exception inside isPath reports "f=abcd".
        Dim f As String = "a"
        Try
            f &= "b"
            'Directory exists, is not empty, with length < MAX_PATH?
            If txtDirectory.Text.Trim() = "" Then
                MsgBox(m_InvalidPathErrorMsg, MsgBoxStyle.Critical, "MailToFile")
                txtDirectory.Focus()
                Exit Sub
            Else
                Dim spURL As String = ""
                Dim spFile As String = ""
                Dim relURL As String = txtDirectory.Text
                Dim spRecursive As String = ""
                ' A non-empty return from DisassembleSPLink means the text was read as a
                ' SharePoint link. Such a link must also give a file or library part, and if it
                ' does not, focus moves to the first favorites subfolder box.
                If SharepointManager.DisassembleSPLink(relURL, spURL, spFile, spRecursive) <> "" Then
                    'SharePoint connection string
                    'Check
                    If spFile = "" Then
                        MsgBox(PublicValues.Captions.RecDocLibMess, MsgBoxStyle.Exclamation, "MailToFile")
                        cboFavsSub1.Focus()
                        Exit Sub
                    End If
                End If

                ' The length check applies to SharePoint links and plain paths alike.
                If Not CheckPathLen(txtDirectory.Text) Then
                    MsgBox(m_PathTooLongErrorMsg, MsgBoxStyle.Critical, "MailToFile")
                    txtDirectory.Focus()
                    Exit Sub
                End If
            End If
            f &= "c"
            If txtOutlookFolder.Text = "" Then
                MsgBox(m_InvalidOutlookFolderMsg, MsgBoxStyle.Critical, "MailToFile")
                Exit Sub
            End If
            f &= "d"
            ' m_WindowsFolderPath equals txtDirectory.Text here because of
            ' txtDirectory_TextChanged. This is the only place m_OK becomes True, and only
            ' immediately before the form closes.
            If isPath(m_WindowsFolderPath, True) Then
                f &= "e"
                m_OK = True
                Me.Close()
            Else
                f &= "f"
                ' When isPath rejects the path, no message is shown here; the dialog just stays
                ' open with focus on the directory.
                txtDirectory.Focus()
            End If
            f &= "g"
        Catch ex As Exception
            m_ErrorMsg = "btnOK_Click (f=" & f & "): " & ex.Message
            MsgBox(m_ErrorMsg, MsgBoxStyle.Critical, "MailToFile")
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing through Cancel always leaves OK False for the caller.
        m_OK = False
        Me.Close()
    End Sub

    Private Sub txtDirectory_TextChanged(sender As Object, e As EventArgs) Handles txtDirectory.TextChanged
        ' Keeps the path field in step with every change to the text box, whether it comes from
        ' typing, browsing, favorites or the property.
        m_WindowsFolderPath = txtDirectory.Text
    End Sub

    Private Sub chkRange_CheckedChanged(sender As Object, e As EventArgs) Handles chkRange.CheckedChanged
        lblRangeFrom.Enabled = chkRange.Checked
        lblRangeTill.Enabled = chkRange.Checked
        txtFrom.Enabled = chkRange.Checked
        txtTill.Enabled = chkRange.Checked
    End Sub

    Private Sub txtFrom_TextChanged(sender As Object, e As EventArgs) Handles txtFrom.TextChanged
        ' The range properties return these fields, so they reflect the text boxes at the moment
        ' the dialog closes.
        m_RangeStart = txtFrom.Text
    End Sub

    Private Sub txtFrom_Enter(sender As Object, e As EventArgs) Handles txtFrom.Enter
        txtFrom.SelectAll()
    End Sub

    Private Sub txtTill_TextChanged(sender As Object, e As EventArgs) Handles txtTill.TextChanged
        m_RangeEnd = txtTill.Text
    End Sub

    Private Sub txtTill_Enter(sender As Object, e As EventArgs) Handles txtTill.Enter
        txtTill.SelectAll()
    End Sub

    Private Sub txtDirectory_Enter(sender As Object, e As EventArgs) Handles txtDirectory.Enter
        txtDirectory.SelectAll()
    End Sub


    '******************************************************
    '**************** HERE ADD FAV BTNS *******************
    '******************************************************
    Private Sub cboFavsFolder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFavsFolder.SelectedIndexChanged
        'Change of Shortcut 
        Try
            ' Choosing a new top-level favorite empties both sub-level lists so their Enter
            ' handlers reload them. Each list is cleared in its own Try, so a failure with the
            ' first still lets the second be cleared.
            cboFavsSub1.IntegralHeight = False
            cboFavsSub1.Items.Clear()
            cboFavsSub1.Text = ""
            cboFavsSub1.IntegralHeight = True
        Catch ex As Exception
        End Try
        Try
            cboFavsSub2.IntegralHeight = False
            cboFavsSub2.Items.Clear()
            cboFavsSub2.Text = ""
            cboFavsSub2.IntegralHeight = True
        Catch ex As Exception
        End Try
        ' Passing True makes GetFavoritePath reread the favorites, and writing the result to
        ' txtDirectory replaces any path typed by hand.
        FillTextbox(True)
    End Sub

    Private Sub cboFavsSub1_Changed(sender As Object, e As EventArgs) Handles cboFavsSub1.SelectedIndexChanged, cboFavsSub1.TextChanged
        Try
            ' The directory is refilled first, then the second level is emptied, because it
            ' depends on the first-level choice.
            FillTextbox()
            cboFavsSub2.IntegralHeight = False
            cboFavsSub2.Items.Clear()
            cboFavsSub2.Text = ""
            cboFavsSub2.IntegralHeight = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cboFavsSub1_Enter(sender As Object, e As EventArgs) Handles cboFavsSub1.Enter
        Try
            ' With one item or fewer in the top-level list, the first level is blanked instead of
            ' loaded.
            If cboFavsFolder.Items.Count <= 1 Then
                cboFavsSub1.Text = ""
                Exit Sub
            End If
            ' The list loads only while it is empty and a top-level favorite is chosen. Since
            ' changing the top level clears it, each top-level choice loads it once.
            If cboFavsSub1.Items.Count <> 0 OrElse cboFavsFolder.Text = "" Then Exit Sub
            ' The empty fourth argument asks for entries directly under the chosen favorite, while
            ' cboFavsSub2_Enter passes the first-level choice there.
            Dim buffer As List(Of String) = GetShortcuts(m_FolderFavs, cboFavsFolder.Text, False, "")
            cboFavsSub1.Items.Clear()
            If buffer IsNot Nothing Then
                With cboFavsSub1
                    For i As Integer = 0 To buffer.Count - 1
                        .Items.Add(buffer(i))
                    Next
                End With
            End If
        Catch ex As Exception
            LogError(ex.Message, "FavsSub1")
        End Try
    End Sub

    Private Sub cboFavsSub2_Enter(sender As Object, e As EventArgs) Handles cboFavsSub2.Enter
        Try
            ' The second level needs a loaded first level with text in it; otherwise it is
            ' blanked.
            If cboFavsSub1.Items.Count = 0 Then
                cboFavsSub2.Text = ""
                Exit Sub
            End If
            If cboFavsSub1.Text = "" Then
                cboFavsSub2.Text = ""
                Exit Sub
            End If
            ' Unlike cboFavsSub1_Enter, this handler has no check for an already filled list, so
            ' it reloads on every entry.
            Dim buffer As List(Of String) = GetShortcuts(m_FolderFavs, cboFavsFolder.Text, False, cboFavsSub1.Text)
            cboFavsSub2.Items.Clear()
            If buffer IsNot Nothing Then
                With cboFavsSub2
                    For i As Integer = 0 To buffer.Count - 1
                        .Items.Add(buffer(i))
                    Next
                End With
            End If
        Catch ex As Exception
            LogError(ex.Message, "FavsSub2")
        End Try
    End Sub

    Private Sub cboFavsSub2_TextChanged(sender As Object, e As EventArgs) Handles cboFavsSub2.TextChanged
        Try
            FillTextbox()
        Catch ex As Exception
            LogError(ex.Message, "favsSub2")
        End Try

    End Sub

    Private Sub FillTextbox(Optional ByVal RereadFavs As Boolean = False)
        Try
            ' Combines all three combo texts into one path; any errors are logged, and the
            ' directory text box keeps its previous value.
            Dim favoritePath = GetFavoritePath(m_FolderFavs, cboFavsFolder.Text, cboFavsSub1.Text, cboFavsSub2.Text, RereadFavs)
            txtDirectory.Text = favoritePath
        Catch ex As Exception
            LogError(ex.Message, "FillTextbox")
        End Try
    End Sub

End Class
