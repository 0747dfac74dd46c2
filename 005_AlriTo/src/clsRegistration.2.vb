Partial Class clsRegistration
    ''' <summary>
    ''' Registers Name with Key through the licence component and reads the licence again. The
    ''' name is kept (RegINaamW) for the next time the dialog opens. Returns the text shown to the
    ''' user: the licence now in force and, if the component gave one, its message.
    ''' </summary>
    Private Function EnterRegistration(ByVal MailToFileVersion As String, ByVal AccountInfo As String, ByVal Name As String, ByVal Key As String) As String
        LogValue("Registration", MailToFileVersion & " / " & AccountInfo)
        INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RegINaamW", Name, Microsoft.Win32.RegistryValueKind.String)
        LanReg.REG.Register(Name, Key)
        M2FLib.MailToFileLicense(True)
        Dim result As String = LanReg.REG.LicenseString()
        If M2FLib.ExtLicense.ErrorMsg() <> "" Then result &= vbCrLf & vbCrLf & M2FLib.ExtLicense.ErrorMsg()
        Return result
    End Function
End Class
