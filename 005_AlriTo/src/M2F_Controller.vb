''' <summary>
''' Queries the installed Outlook and records a result in the user's registry settings. The Outlook
''' version comes from the shared Redemption session. The bitness is read from the Office registry
''' key for that version. A separate routine stores a text value under the MailToFile user settings.
''' </summary>
Friend Module M2F_Controller
    Private m_RDO As Redemption.RDOSession
	Private m2f As M2F_Mail
    Enum OutlookBitness
		OB_Unknown
		OB_32bit
		OB_64bit
    End Enum
    Friend Function OLVersion() As String
        Return FolderManipulation.RDO_S().OutlookVersion
    End Function
    Friend Function OLBitness_Registry() As OutlookBitness
        Try
            Dim hkey As Integer = &H80000001 'HKEY_CURRENT_USER
            ' The version segment comes from PublicValues.GetOLVersion4Reg, so the path follows
            ' whichever Office version that call reports.
            Dim keypath As String = "SOFTWARE\Microsoft\Office\" & PublicValues.GetOLVersion4Reg() & "\Outlook"
            Dim valuename As String = "Bitness"

            Dim BD As String = modRegistryNew.GetRegistryValue(hkey, keypath, valuename, Nothing, Microsoft.Win32.RegistryValueKind.Unknown)
            PublicValues.Add2Log("Bitness", BD)
            ' Only the exact, case-sensitive value x64 means 64-bit. The values x86, empty or
            ' missing all fall back to 32-bit, and Unknown is returned only when reading throws.
            If BD = "x64" Then
                Return OutlookBitness.OB_64bit
            Else
                Return OutlookBitness.OB_32bit
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "OLBitness_Registry")
            Return OutlookBitness.OB_Unknown
        End Try
    End Function
    Friend Function SetM2FErrorMsg(ByVal ErrorMsg As String) As Boolean
        Dim RegistryKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' The key is opened for writing first and created only if it is absent; either way the
            ' text lands in the OLBitnessResult value.
            RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\MailToFile\\USER_SETTINGS",
                                                                          Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            If RegistryKey Is Nothing Then
                RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\MailToFile\\USER_SETTINGS",
                                                                                Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If
            If Not RegistryKey Is Nothing Then RegistryKey.SetValue("OLBitnessResult", ErrorMsg)
            ' Returns True whenever no exception is raised, including when neither call yields a
            ' key.
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Closing the key in Finally releases it on both the success path and the failure
            ' path.
            If Not RegistryKey Is Nothing Then RegistryKey.Close()
            RegistryKey = Nothing
        End Try
    End Function
End Module
