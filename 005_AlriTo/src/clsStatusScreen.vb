Public Class clsStatusScreen
    Dim m_CancelSaving As Boolean = False

    Dim m_hWnd As IntPtr
    Dim m_hWndParent As IntPtr
    Dim m_StatusUpdatedDateTime As Date = Now()
    Dim m_Activated As Boolean = False

    Public Sub New()
        ' Dit aanroep is vereist voor Windows Form Designer.
        InitializeComponent()

        ' Voeg initialisatiecode toe na de aanroep van InitializeComponent
        m_Activated = False
        ' Places Cancel 12 pixels from the right and bottom of the client area.
        btnCancel.Location = New Point(Me.ClientSize.Width - btnCancel.Width - 12, Me.ClientSize.Height - btnCancel.Height - 12)

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_CancelSaving = True
    End Sub

    Friend Function Initialize() As Boolean
        Try
            ' Reading Handle creates the window if needed; StatusToForeground uses this stored
            ' value.
            m_hWnd = Handle
            PublicValues.LogValue("m_hWnd", m_hWnd.ToString())
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Friend Property CancelSaving() As Boolean
        Get
            Return m_CancelSaving
        End Get
        Set(ByVal value As Boolean)
            m_CancelSaving = value
            ' True shows the Cancel button, False hides it; ResetCancelSaving clears the flag
            ' without touching the button.
            btnCancel.Visible = m_CancelSaving
        End Set
    End Property

    Friend Property CancelSavingVisible() As Boolean
        Get
            ' Als CancelSaving able is, kan cancelled worden.
            Return btnCancel.Visible
        End Get
        Set(ByVal value As Boolean)
            btnCancel.Visible = value
        End Set
    End Property
    Friend Sub UpdateStatus(ByVal Status As String)
        Try
            If (Not Me.Visible) Then
                Exit Sub
            End If

            ' Zet Statusscherm voor grote vensters
            If (Not m_Activated) Then
                ' StatusToForeground sets m_Activated once it has brought the window forward.
                StatusToForeground()
            End If

            ' The ampersand is interpreted in the text.
            ' Therefore the & sign from filenames must be doubles as in www.google.com&&nog_eea_url.msg 
            SetMessageLblCaption(Status.Replace("&", "&&"))

            ' DoEvents lets a Cancel click set m_CancelSaving while the caller runs on the UI
            ' thread; other queued events can run here too.
            Me.Refresh()
            Application.DoEvents()

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "UpdateStatus")
        End Try

    End Sub
    Public Sub Verberg()
        If Me.Visible Then
            ' The label is cleared so the next show starts without stale text.
            SetMessageLblCaption("")
            Me.Hide()
        End If
    End Sub

    Public Function OnderbreekViaStatusScherm() As Boolean
        Return Me.m_CancelSaving
    End Function
    Private Sub SetMessageLblCaption(ByVal CaptionText As String)
        lblMessage.Text = CaptionText
    End Sub

    Public Sub ResetCancelSaving()
        m_CancelSaving = False
    End Sub
    Public Sub StatusToForeground()
        On Error Resume Next ' outside Windows the window call throws; the flag is set all the same
        ' CLng rounds, so about 1.5 seconds must pass since construction: 1.4 gives 1, 1.6 gives
        ' 2.
        If CLng((Now() - m_StatusUpdatedDateTime).TotalSeconds) > 1 Then
            If Not m_Activated Then
                ObvoTor.APIs.SetForegroundWindow(Me.m_hWnd)
                m_StatusUpdatedDateTime = Now()
                m_Activated = True
            End If
        End If
    End Sub

    Private Sub clsStatusScreen_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = LanReg.LAN().ResString(71, ILang.ResStringType.RSCaptions, Nothing) & IIf(PublicValues.m_scBeingRunByMacro, " [Auto Archive]", "")
            btnCancel.Text = LanReg.LAN().ResString(72, ILang.ResStringType.RSCaptions, Nothing)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "clsStatusScreen_Load")
        End Try

    End Sub
End Class
