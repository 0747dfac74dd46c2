Partial Module MailToFilePad
    ''' <summary>
    ''' The folder set as the SendDir setting, the base of the add-in's own folders (shortcuts,
    ''' temp, saved files) and the fallback root for filing; "" when none is set.
    ''' </summary>
    Friend Function GetSendDirValue() As String
        Return M2FLib.ResolvePath(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SendDir", ""))
    End Function
End Module
