' A dialog that shows the text of a license file, with its title and button caption set by the
' caller; setting LicenseTextFile loads the file and ErrMsg reports a failure.
Imports System.IO
Imports System.Text

Public Class clsLicenseInfo
    Dim m_ErrMsg As String = ""

    Public WriteOnly Property FormTitle() As String
        Set(ByVal value As String)
            Me.Text = " " & value
        End Set
    End Property

    Public WriteOnly Property ExitBtn() As String
        Set(ByVal value As String)
            btnExit.Text = value
        End Set
    End Property

    Public ReadOnly Property ErrMsg() As String
        Get
            Return m_ErrMsg
        End Get
    End Property

    Public WriteOnly Property LicenseTextFile() As String
        Set(ByVal value As String)
            Try
                Dim sb As StringBuilder = New StringBuilder
                ' The whole file is read at once and shown with the caret at the start.
                Using sr As StreamReader = New StreamReader(value)
                    sb.Append(sr.ReadToEnd())
                End Using
                txtLicense.Text = sb.ToString()
                txtLicense.Focus()
                txtLicense.Select(0, 0)
            Catch ex As Exception
                ' The box keeps its earlier text, and ErrMsg keeps this message until another
                ' failure replaces it.
                m_ErrMsg = ex.Message
            End Try
        End Set
    End Property

End Class
