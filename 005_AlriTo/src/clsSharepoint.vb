' A Windows Forms dialog that lets the user pick a destination through CFBrowser, starting from a
' path the caller supplies in InitialPath. Initialize resets IsOK and focuses the Browse button.
' One Browse click opens the browser, stores the chosen path in Destination and sets IsOK, then
' always closes the form. Cancel closes the form with IsOK False. ErrMsg and ErrorMsg both return
' the same field.
Imports System.Windows.Forms
Imports M2FRoutines

Public Class clsSharepoint

    Dim m_OK As Boolean = False
    Dim m_ErrMsg As String = ""
    Dim m_Destination As String = ""
    Dim m_InitialPath As String = ""
    Dim m_DialogCaption As String = ""

    Public Sub Initialize()
        Me.btnBrowse.Focus()
        m_OK = False
    End Sub
    ReadOnly Property ErrMsg() As String
        Get
            ErrMsg = m_ErrMsg
        End Get
    End Property
    ReadOnly Property IsOK() As Boolean
        Get
            IsOK = m_OK
        End Get
    End Property
    WriteOnly Property FormTitle() As String
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property
    WriteOnly Property MessageLine1() As String
        Set(ByVal value As String)
            Me.lblMessage1.Text = value
        End Set
    End Property
    WriteOnly Property MessageLine2() As String
        Set(ByVal value As String)
            Me.lblMessage2.Text = value
        End Set
    End Property
    WriteOnly Property BrowseButtonCaption() As String
        Set(ByVal value As String)
            Me.btnBrowse.Text = value
        End Set
    End Property
    WriteOnly Property CancelButtonCaption() As String
        Set(ByVal value As String)
            Me.btnCancel.Text = value
        End Set
    End Property
    ReadOnly Property ErrorMsg() As String
        Get
            ErrorMsg = m_ErrMsg
        End Get
    End Property
    WriteOnly Property InitialPath() As String
        Set(ByVal value As String)

            m_InitialPath = value

        End Set
    End Property

    ReadOnly Property Destination() As String
        Get
            Return m_Destination
        End Get

    End Property

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim lFileBrowser As CFBrowser

        Dim lIsOK As Boolean


        Try
            LogMethod("btnBrowse_Click", True)
            If m_InitialPath.StartsWith("https") And Not m_InitialPath.EndsWith("/") Then
                m_InitialPath &= "/"
            End If
            lFileBrowser = New CFBrowser(Me.Handle.ToInt32, m_InitialPath, m_DialogCaption)
            lIsOK = lFileBrowser.ShowDialog
            If lIsOK Then
                m_Destination = lFileBrowser.SelectedPath
                m_OK = True
            Else
                ' Clearing the path on a cancelled browse stops a selection from an earlier click
                ' from being reported.
                m_Destination = ""
                m_OK = False
            End If
        Catch ex As Exception
            ' An exception is only logged, so m_OK and m_Destination keep whatever values they
            ' held before this click.
            LogError(ex.Message)
        Finally
            LogMethod("btnBrowse_Click", False)
            ' Runs in every case, so a single Browse click always ends the dialog, whether a path
            ' was chosen, the browser was cancelled or an error occurred.
            Me.Close()

        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        m_OK = False
        Me.Close()

    End Sub
End Class
