' A dialog that collects a target folder and a few option switches, with every caption, label and
' error text supplied by the caller through write-only properties. A caller sets the texts and
' WindowsFolderPath, calls Initialize, shows the form, then reads OK, WindowsFolderPath and the
' option properties. The path field is kept in step with the text box on validation, on browse and
' on OK. The Fast switch decides which other switches can be used, so Fast must be set before
' Files for a Files value to take effect.
Imports System.ComponentModel

Public Class clsLecagy
    Dim m_OK As Boolean = False
    Dim m_ExternalErrorMsg As String = ""
    Dim m_WindowsFolderPath As String = ""
    Dim m_BrowseFolderCaption As String = "Select a directory..."
    Dim m_InvalidPathErrorMsg As String = ""
    Dim m_NotFoundErrorMsg As String = ""

    ''' <summary>
    ''' Run before each showing so that an OK left from an earlier use is cleared and the text box
    ''' shows the current path.
    ''' </summary>
    Public Sub Initialize()
        txtDirectory.Text = m_WindowsFolderPath
        txtDirectory.Focus()
        m_OK = False
    End Sub

    Public WriteOnly Property SimpleFolderBrowser() As Boolean
        Set(ByVal value As Boolean)
            M2FLib.SimpleFldBrowser = value
        End Set
    End Property

    Public ReadOnly Property OK() As Boolean
        Get
            Return m_OK
        End Get
    End Property

    Public WriteOnly Property ExternalErrorMsg() As String
        Set(ByVal value As String)
            m_ExternalErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property InvalidPathErrorMsg() As String
        Set(ByVal value As String)
            m_InvalidPathErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property NotFoundErrorMsg() As String
        Set(ByVal value As String)
            m_NotFoundErrorMsg = value
        End Set
    End Property

    Public WriteOnly Property BrowseFolderCaption() As String
        Set(ByVal value As String)
            m_BrowseFolderCaption = value
        End Set
    End Property

    Public WriteOnly Property FormTitle() As String
        Set(ByVal value As String)
            Me.Text = " " & value
        End Set
    End Property

    Public Property WindowsFolderPath() As String
        Get
            Return m_WindowsFolderPath
        End Get
        Set(ByVal value As String)
            m_WindowsFolderPath = value
        End Set
    End Property

    Public WriteOnly Property WindowsFolderLabel() As String
        Set(ByVal value As String)
            lblDirectory.Text = value
        End Set
    End Property

    Public Property Fast() As Boolean
        Get
            Return chkFast.Checked
        End Get
        Set(ByVal value As Boolean)
            chkFast.Checked = value
            ' Setting Checked to its current value raises no CheckedChanged event, so the handler
            ' is called directly to bring the enabled state of the dependent switches in line
            ' either way.
            chkFast_CheckedChanged(Nothing, Nothing)
        End Set
    End Property

    Public WriteOnly Property FastLabel() As String
        Set(ByVal value As String)
            chkFast.Text = value
        End Set
    End Property

    Public Property Files() As Boolean
        Get
            Return chkFiles.Checked
        End Get
        Set(ByVal value As Boolean)
            ' The value is dropped unless both switches are enabled, and the Fast handler enables
            ' Files only while Fast is checked; e.g. setting Files to True while Fast is unchecked
            ' leaves it as it was.
            If chkFast.Enabled And chkFiles.Enabled Then
                chkFiles.Checked = value
            End If
        End Set
    End Property

    Public WriteOnly Property FilesLabel() As String
        Set(ByVal value As String)
            chkFiles.Text = value
        End Set
    End Property


    Public Property Subdirs() As Boolean
        Get
            Return chkSubdirs.Checked
        End Get
        Set(ByVal value As Boolean)
            chkSubdirs.Checked = value
        End Set
    End Property

    Public WriteOnly Property SubdirsLabel() As String
        Set(ByVal value As String)
            chkSubdirs.Text = value
        End Set
    End Property

    Public Property AttachmentsSave() As Boolean
        Get
            Return chkAttachmentsSave.Checked
        End Get
        Set(ByVal value As Boolean)
            chkAttachmentsSave.Checked = value
        End Set
    End Property

    Public WriteOnly Property AttachmentsSaveLabel() As String
        Set(ByVal value As String)
            chkAttachmentsSave.Text = value
        End Set
    End Property

    Public WriteOnly Property AttachmentsSaveTooltip() As String
        Set(ByVal value As String)
            LegacyToolTips.SetToolTip(chkAttachmentsSave, value)
        End Set
    End Property

    Public WriteOnly Property OKBtn() As String
        Set(ByVal value As String)
            btnOK.Text = value
        End Set
    End Property

    Public WriteOnly Property CancelBtn() As String
        Set(ByVal value As String)
            btnCancel.Text = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles btnOK.Click
        ' The path is stored before the checks, so WindowsFolderPath holds the typed text even
        ' when a check fails and the dialog stays open.
        m_WindowsFolderPath = txtDirectory.Text
        ' Trimming serves only the blank test; a whitespace-only entry shows the invalid-path text
        ' alone, while the stored path keeps any spaces.
        If txtDirectory.Text.Trim = "" Then
            MsgBox(m_InvalidPathErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
            txtDirectory.Focus()
        ElseIf Not System.IO.Directory.Exists(m_WindowsFolderPath) Then
            ' A non-blank entry that is not an existing directory shows both texts, joined by a
            ' line break.
            MsgBox(m_InvalidPathErrorMsg & vbNewLine & m_NotFoundErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "MailToFile")
            txtDirectory.Focus()
        Else
            ' OK becomes True only here, after a non-blank entry names an existing directory.
            m_OK = True
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles btnCancel.Click
        m_OK = False
        Me.Close()
    End Sub

    Private Sub btnDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles btnDirectory.Click
        Dim result As String = M2FLib.BrowseFolder(Me, FolderBrowserDialog1, m_WindowsFolderPath, m_BrowseFolderCaption)
        ' An empty result leaves both the stored path and the text box unchanged.
        If result <> "" Then
            m_WindowsFolderPath = result
            txtDirectory.Text = m_WindowsFolderPath
        End If

    End Sub

    Private Sub txtDirectory_Validating(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles txtDirectory.Validating
        ' Runs when focus leaves the box and never cancels, so whatever is typed is taken into the
        ' field.
        m_WindowsFolderPath = txtDirectory.Text
    End Sub

    Private Sub txtDirectory_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDirectory.Enter
        txtDirectory.SelectAll()
    End Sub

    Private Sub chkFast_CheckedChanged(sender As Object, e As EventArgs) Handles chkFast.CheckedChanged
        ' Attachment saving is usable only without Fast, and Files only with it; the checked state
        ' of a box that becomes disabled is left as it is.
        chkAttachmentsSave.Enabled = Not chkFast.Checked
        chkFiles.Enabled = chkFast.Checked
    End Sub

End Class
