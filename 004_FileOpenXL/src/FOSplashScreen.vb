Friend NotInheritable Class FOSplashScreen
    Friend AboutScreen As Boolean = False

    Friend Delegate Sub ClosedSS()

    Friend Event SSClosed As ClosedSS

    Private Sub FOSplashScreen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent SSClosed()
    End Sub

    Private Sub FOSplashScreen_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Hide()
        End If
    End Sub

    Private Sub FOSplashScreen_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With AboutScreen left False, every Load takes this early exit, so the other labels keep
        ' their designer text.
        If AboutScreen = False Then
            ' Initialize form to the application splash screen.
            lblVersion.Text = "Version " & Library.GetVersion()
            Exit Sub
        End If
        ' A Static local keeps its value between calls on the same instance, so the about labels
        ' are filled only on the first Load.
        Static initialized As Boolean
        Dim ver As String
        If Not initialized Then
            ' Initialize form to the application splash screen.
            If My.Application.Info.Title <> "" Then
                lblApplicationTitle.Text = My.Application.Info.Title
            Else
                lblApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If
            ver = "Version " & Library.GetVersion()
            ' The language is computed here and stored in the shared M2FLanguage, so calling Load
            ' also changes that value for other code that reads it.
            M2FLanguage = MyLanguage(False)
            lblVersion.Text = ver
            ' The range always ends at the current year, taken from the system clock each time the
            ' labels are first filled.
            lblCopyright.Text = "© 2002-" & Format(Now(), "yyyy")
            lblCompany.Text = "Brarano Performance bv"
            ' For any language other than en, de or fr, the company label gets no country suffix.
            Select Case M2FLanguage
                Case "en"
                    lblCompany.Text += ", The Netherlands"
                Case "de"
                    lblCompany.Text += ", Niederlande"
                Case "fr"
                    lblCompany.Text += ", Pays-Bas"
            End Select
            initialized = True
        End If
    End Sub

    Private Sub lnklblOnlineSupport_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblOnlineSupport.LinkClicked
        ShellExec(SupportSite(), "")
    End Sub

    Private Sub About_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick, MainLayoutPanel.MouseClick, lblApplicationTitle.MouseClick, lblCopyright.MouseClick, TableLayoutPanel1.MouseClick, lblCompany.MouseClick, lblVersion.MouseClick
        ' A visible exit label means only that label may hide the form; otherwise a click anywhere
        ' on these controls hides it.
        If lblExit.Visible = True Then
            'Do not close
        Else
            Me.Hide()
        End If
    End Sub
    Private Sub lblExit_Click(sender As System.Object, e As System.EventArgs) Handles lblExit.Click
        Me.Hide()
    End Sub

    Private Sub lblExit_MouseHover(sender As System.Object, e As System.EventArgs) Handles lblExit.MouseHover
        ' The colour and cursor set here are restored by the MouseLeave handler below.
        lblExit.ForeColor = Color.Red
        Cursor = Cursors.Hand
    End Sub

    Private Sub lblExit_MouseLeave(sender As System.Object, e As System.EventArgs) Handles lblExit.MouseLeave
        lblExit.ForeColor = Color.Blue
        Cursor = Cursors.Default
    End Sub

    Private Sub FOSplashScreen_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Logger.Log("FOSplashScreen_Shown wordt aangeroepen")
    End Sub

    Private Sub FOSplashScreen_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Logger.Log("FOSplashScreen_VisibleChanged wordt aangeroepen")
        ' Hiding the about window ends its dialog; Mono's dialog loop needs the result set for that.
        If Not Visible AndAlso Modal Then DialogResult = DialogResult.Cancel

    End Sub

End Class
