''' <summary>
''' Dialog that creates and deletes shortcut files in a favourites folder and records what changed
''' for its caller. The caller sets the write-only properties for captions, the folder and the
''' target path. Setting scFolderFavs fills the combobox, and setting scFullPath enables or disables
''' adding. Add and Delete update the Changed flag and the AddedShortcuts and DeletedShortcuts
''' lists, which the caller can read after the form closes.
''' </summary>
Friend Class frmShortcuts
#Region "Testing Variables - Properties"
    ''' <summary>
    ''' Starts False and is only set to True, by a successful add or delete.
    ''' </summary>
    Friend Changed As Boolean = False
#End Region

#Region "Global Variables"
    ' Property variables
    Private m_scCaption As String = ""
    Private m_scFullPath As String = ""

    ' String variables
    Private m_scFolderFavs As String = ""
    Private m_scDeleteQuestion As String = ""

    Private m_DeletedShortcuts As New List(Of String)
    Private m_AddedShortcuts As New List(Of String)
#End Region

#Region "Frm Shortcuts Form Code"
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            ' The folder is fetched again on each add and overwrites m_scFolderFavs, so later
            ' deletes and reloads use this folder even if scFolderFavs was set to another one.
            Dim sFolderFavs As String = M2FMetaCollect.GetShortcutFolder()
            m_scFolderFavs = sFolderFavs

            ' Only when MakeShortcut reports success is the list reloaded with the new name shown
            ' and the name recorded in AddedShortcuts.
            If M2FLib.MakeShortcut(sFolderFavs, txtName.Text, m_scFullPath, True) Then
                LoadDropdown(txtName.Text)
                Changed = True
                AddedShortcuts.Add(txtName.Text)
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnAdd_Click")
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim strShortcut As String = cboShortcuts.Text
        If strShortcut = "" Then
            Exit Sub
        End If

        ' The prompt is scDeleteQuestion followed by the quoted shortcut name and a question mark;
        ' only the answer No stops the delete.
        If MsgBox(m_scDeleteQuestion & " '" & strShortcut & "'?", vbQuestion Or vbYesNo, m_scCaption) = vbNo Then
            Exit Sub
        End If

        ' The name carries no extension yet; .lnk is tried before .SPLink, so when both files
        ' exist only the .lnk file is deleted.
        strShortcut = M2FLib.GoodPath(m_scFolderFavs, True, "\") & strShortcut
        Try
            ' Delete shortcut: .lnk is outlook, .SPLink is Sharepoint
            If Not IO.File.Exists(strShortcut & ".lnk") Then
                If Not IO.File.Exists(strShortcut & ".SPLink") Then
                    ' Neither file exists: the user sees the path, and the list is reloaded with
                    ' its first item selected.
                    MsgBox(LanReg.LAN().ResString(35, ILang.ResStringType.RSMsgBoxes, Nothing) & vbCrLf & vbCrLf & strShortcut, MsgBoxStyle.Exclamation, m_scCaption)
                    LoadDropdown()
                    Exit Sub
                Else
                    strShortcut = strShortcut & ".SPLink"
                End If
            Else
                strShortcut = strShortcut & ".lnk"
            End If
            Try
                IO.File.Delete(strShortcut)
                ' The name is taken from SelectedItem before RemoveAt drops that item from the
                ' combobox.
                m_DeletedShortcuts.Add(cboShortcuts.SelectedItem.ToString())
                cboShortcuts.Items.RemoveAt(cboShortcuts.SelectedIndex)
                LoadDropdown()
                Changed = True
            Catch ex3 As Exception
                PublicValues.LogError(ex3.Message, "Trying to delete shortcut (" & cboShortcuts.Items(cboShortcuts.SelectedIndex) & ")")
            End Try
        Catch ex2 As Exception
            MsgBox(ex2.Message, MsgBoxStyle.Critical, m_scCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Refills cboShortcuts from m_scFolderFavs, then selects index 0 when no text is given or an
    ''' empty item was asked for, and otherwise sets the given text; any exception is swallowed.
    ''' </summary>
    Private Sub LoadDropdown(Optional ByVal ShowText As String = "", Optional ByVal AddEmptyItem As Boolean = False)
        Try
            ' Load shortcut names in combobox.
            M2FLib.LoadFavorites(cboShortcuts, m_scFolderFavs, AddEmptyItem, M2FLib.FavType.FavTypeBoth)
            If ShowText = "" Or AddEmptyItem = True Then
                cboShortcuts.SelectedIndex = 0
            Else
                cboShortcuts.Text = ShowText
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub txtName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Enter
        txtName.SelectAll()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Stores the folder and reloads the list with an empty item requested, so index 0 is selected.
    ''' </summary>
    Friend WriteOnly Property scFolderFavs() As Object
        Set(ByVal value As Object)
            m_scFolderFavs = value
            LoadDropdown(, True)
        End Set
    End Property
    Friend WriteOnly Property scCaption() As String
        Set(ByVal value As String)
            m_scCaption = value
            Me.Text = m_scCaption
        End Set
    End Property
    Friend WriteOnly Property scFolderCaption() As String
        Set(ByVal value As String)
            lblShortcutFolder.Text = value
        End Set
    End Property
    Friend WriteOnly Property scGroupboxCaption() As String
        Set(ByVal value As String)
            grpShortcuts.Text = value
        End Set
    End Property
    Friend WriteOnly Property scAddCaption() As String
        Set(ByVal value As String)
            btnAdd.Text = value
        End Set
    End Property
    Friend WriteOnly Property scDeleteCaption() As String
        Set(ByVal value As String)
            btnDelete.Text = value
        End Set
    End Property
    Friend WriteOnly Property scCloseCaption() As String
        Set(ByVal value As String)
            btnClose.Text = value
        End Set
    End Property
    Friend WriteOnly Property scPrompt() As String
        Set(ByVal value As String)
            lblPrompt.Text = value
        End Set
    End Property
    Friend WriteOnly Property scDeleteQuestion() As String
        Set(ByVal value As String)
            m_scDeleteQuestion = value
        End Set
    End Property
    Friend WriteOnly Property scInitialText() As String
        Set(ByVal value As String)
            txtName.Text = value
        End Set
    End Property
    ''' <summary>
    ''' An empty path disables adding and its prompt, since a new shortcut would have no target.
    ''' </summary>
    Friend WriteOnly Property scFullPath() As String
        Set(ByVal value As String)
            m_scFullPath = value
            btnAdd.Enabled = (m_scFullPath <> "")
            txtName.Enabled = (m_scFullPath <> "")
            lblPrompt.Enabled = (m_scFullPath <> "")
            lblFolder.Text = M2FLib.GoodPath(m_scFullPath, True, "\")
        End Set
    End Property
    ''' <summary>
    ''' The same list object is returned to the caller, so the caller sees every name added to it
    ''' here.
    ''' </summary>
    Friend Property DeletedShortcuts As List(Of String)
        Get
            Return m_DeletedShortcuts
        End Get
        Set(ByVal value As List(Of String))
            m_DeletedShortcuts = value
        End Set
    End Property
    Friend Property AddedShortcuts As List(Of String)
        Get
            Return m_AddedShortcuts
        End Get
        Set(ByVal value As List(Of String))
            m_AddedShortcuts = value
        End Set
    End Property
#End Region

End Class
