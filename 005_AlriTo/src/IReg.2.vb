Partial Public Class IReg
    ''' <summary>
    ''' The root folder set for filing by the installation (setting FPERootFolder, resolved like
    ''' other paths); "" when none is set, and then My Documents is used.
    ''' </summary>
    Private Function GetFPERootFolder() As String
        Return M2FLib.ResolvePath(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "FPERootFolder", ""))
    End Function
End Class
