Imports Microsoft.Win32

''' <summary>
''' Finds the user's OneDrive folder, which the add-in keeps (PublicValues.pOneDriveFolder) to recognise
''' filing targets inside it. Setting x0340 chooses which one: 0 none, 1 the personal OneDrive,
''' 2 the work or school OneDrive, 3 (default) the work or school one, else the personal one.
''' </summary>
Friend Class ReadFolder
    Private Const AccountsKey As String = "Software\Microsoft\OneDrive\Accounts\"

    Friend Function getOneDriveFolderPath(ByVal Setting As Integer) As String
        Select Case Setting
            Case 0
                Return ""
            Case 1
                Return FirstFound(AccountFolder("Personal"), Environment.GetEnvironmentVariable("OneDriveConsumer"))
            Case 2
                Return FirstFound(AccountFolder("Business1"), Environment.GetEnvironmentVariable("OneDriveCommercial"))
            Case Else
                Return FirstFound(AccountFolder("Business1"), Environment.GetEnvironmentVariable("OneDriveCommercial"),
                                  AccountFolder("Personal"), Environment.GetEnvironmentVariable("OneDriveConsumer"),
                                  Environment.GetEnvironmentVariable("OneDrive"))
        End Select
    End Function

    ''' <summary>The UserFolder that OneDrive registers for the account, "" when there is none.</summary>
    Private Function AccountFolder(ByVal Account As String) As String
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(AccountsKey & Account)
            If key Is Nothing Then Return ""
            Return CStr(key.GetValue("UserFolder", ""))
        End Using
    End Function

    Private Function FirstFound(ByVal ParamArray Folders() As String) As String
        For Each folder As String In Folders
            If Not String.IsNullOrEmpty(folder) AndAlso IO.Directory.Exists(folder) Then Return folder
        Next
        Return ""
    End Function
End Class
