' A Windows Forms dialog that registers the program: the caller sets captions, AccountInfo and
' MailToFileVersion through write-only properties, then calls Initialize before showing it. The OK
' button passes those two values, together with the typed name and key, to EnterRegistration and
' shows the text it returns. The form closes with OK set to True only if the user confirms that
' message. Every text or checkbox change re-checks whether the OK button may be enabled, and a
' link opens the license screen.
Imports M2FRoutines
Imports System.Windows.Forms
Public Class clsRegistration

    ''' <summary>
    ''' Stays False unless the user accepts the message shown after a registration attempt, so
    ''' closing the form any other way reports failure.
    ''' </summary>
    Dim m_OK As Boolean = False
    Dim m_AccountInfo As String = ""
    Dim m_MailToFileVersion As String = ""
    ''' <summary>
    ''' Cleared at the start of each OK click and filled only when registration or its message box
    ''' throws; the form then stays open.
    ''' </summary>
    Dim m_ErrMsg As String = ""

    Public Sub Initialize()
        Me.txtName.Focus()
        m_OK = False
    End Sub
    Public Sub ClearInfo()
        Me.txtName.Text = ""
        Me.txtRegKey.Text = ""
    End Sub

    ReadOnly Property ErrMsg() As String
        Get
            ErrMsg = m_ErrMsg
        End Get
    End Property
    ReadOnly Property OK() As Boolean
        Get
            OK = m_OK
        End Get
    End Property
    WriteOnly Property FormTitle() As String
        Set(ByVal value As String)
            ' A leading space is always put before the caller's title.
            Me.Text = " " & value
        End Set
    End Property
    Public WriteOnly Property NameLabelCaption() As String
        Set(ByVal value As String)
            lblName.Text = value
        End Set
    End Property

    Public WriteOnly Property RegKeyLabelCaption() As String
        Set(ByVal value As String)
            lblRegKey.Text = value
        End Set
    End Property
    Public WriteOnly Property OKButtonLabel() As String
        Set(ByVal value As String)
            btnOK.Text = value
        End Set
    End Property
    Public WriteOnly Property CancelButtonLabel() As String
        Set(ByVal value As String)
            btnCancel.Text = value
        End Set
    End Property

    Public WriteOnly Property AccountInfo() As String


        Set(ByVal vAccountInfo As String)
            m_AccountInfo = vAccountInfo

        End Set

    End Property
    Public WriteOnly Property MailToFileVersion() As String


        Set(ByVal vMailToFileVersion As String)
            m_MailToFileVersion = vMailToFileVersion

        End Set

    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        m_OK = False
        Me.Close()

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'verify registration key and verify account info
        Dim lRes As String

        m_ErrMsg = ""

        Try

            ' AccountInfo and MailToFileVersion are empty strings here if the caller never set
            ' them.
            lRes = EnterRegistration(m_MailToFileVersion, m_AccountInfo, txtName.Text, txtRegKey.Text)

            ' Choosing Cancel in this box leaves m_OK False and the form open, so the user can
            ' edit the name or key and try again.
            If MsgBox(lRes, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, "MailToFile") = MsgBoxResult.Ok Then
                m_OK = True
                Me.Close()
            End If

        Catch ex As Exception
            m_ErrMsg = ex.Message
        End Try


    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        btnOK.Enabled = EnableOK()
    End Sub

    Private Sub txtName_Enter(sender As Object, e As EventArgs) Handles txtName.Enter
        txtName.SelectAll()
    End Sub
    Private Sub TxtRegKey_TextChanged(sender As Object, e As EventArgs) Handles txtRegKey.TextChanged
        btnOK.Enabled = EnableOK()

    End Sub
    Private Sub txtRegKey_Enter(sender As Object, e As EventArgs) Handles txtRegKey.Enter
        txtRegKey.SelectAll()
    End Sub

    Private Function EnableOK() As Boolean

        ' All three conditions must hold; for example, name "A" with an empty key gives False, so
        ' OK stays disabled until a key is typed.
        EnableOK = (txtName.Text <> "") And (txtRegKey.Text <> "") And chkLicense.Checked

    End Function

    Private Sub ChkLicense_CheckedChanged(sender As Object, e As EventArgs) Handles chkLicense.CheckedChanged
        btnOK.Enabled = EnableOK()

    End Sub

    Private Sub LnkLicense_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLicense.LinkClicked
        'show the license screen
        Dim strLicFile As String
        Dim licInfo As clsLicenseInfo

        Try
            strLicFile = theLicenseFile()
            licInfo = New clsLicenseInfo
            LogValue("theLicenseFile", strLicFile)   'for debugging license, do not remove
            ' If the license file is missing, a localized warning is shown and the license screen
            ' is not opened.
            If Not FileIO.FileSystem.FileExists(strLicFile) Then
                MsgBox(LanReg.LAN.ResString(48, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Exclamation, "MailToFile")
                Exit Sub
            End If

            RunLicenseScreenNET(strLicFile)

        Catch ex As Exception
            ' Failures here are only logged under this handler's name; the user sees no message.
            LogError(ex.Message, "LnkLicense_LinkClicked")
        End Try
    End Sub
End Class
