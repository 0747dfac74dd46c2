''' <summary>
''' The user's language for the screens: the Language setting of MailToFile (the user's, then the
''' machine default's), else the language of Windows. Kept in M2FLanguage once read.
''' </summary>
Module RegModule
    Friend M2FLanguage As String = ""

    ''' <summary>
    ''' Returns a two-letter code such as "en" or "nl". ReRead reads the settings again instead of
    ''' returning the kept value.
    ''' </summary>
    Friend Function MyLanguage(Optional ByVal ReRead As Boolean = False) As String
        If M2FLanguage <> "" AndAlso Not ReRead Then Return M2FLanguage
        Dim Lang As String = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.MailToFile_USER_SETTINGS, "Language", "", False)
        If Lang = "" Then Lang = INIRegistryLib.GetUsersLangValue("Language", "")
        If Lang = "" Then Lang = Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
        ' Only the language part is kept, so "nl-NL" gives "nl".
        M2FLanguage = Lang.Trim.ToLower.Split("-"c, "_"c)(0)
        Return M2FLanguage
    End Function
End Module
