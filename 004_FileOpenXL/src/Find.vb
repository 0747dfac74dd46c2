''' <summary>
''' The search dialog: what to look for, where, and in which folder. MainScreen.FindMsgs shows it
''' and Search.SetCriteria reads it.
''' </summary>
Public Class Find
    ''' <summary>Set before each showing: the text box then gets focus with its text selected.</summary>
    Friend NewSession As Boolean

    Private Sub Find_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = My.Resources.FindCaption
        If cboCondition.Items.Count = 0 Then
            cboCondition.Items.AddRange({My.Resources.FindCond1 & "", My.Resources.FindCond2 & "", My.Resources.FindCond3 & ""})
            cboCondition.SelectedIndex = 0
            rbAllFields.Checked = True
            rbAttAll.Checked = True
            chkSent.Checked = True
            chkRcvd.Checked = True
        End If
    End Sub

    Private Sub Find_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not NewSession Then Exit Sub
        NewSession = False
        txtFind.Focus()
        txtFind.SelectAll()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using Dlg As New FolderBrowserDialog
            Dim Folder As String = Library.BrowseFolder(Me, Dlg, txtDirectory.Text, My.Resources.SelectFolder)
            If Folder <> "" Then txtDirectory.Text = Folder
        End Using
    End Sub
End Class
