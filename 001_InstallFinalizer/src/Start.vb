''' <summary>
''' Finishes an install: carries the settings of mailtofile.ini and FileOpen.ini, found beside the
''' program, into the user's registry.
''' </summary>
Module Start
    Public Sub Main()
        CopyIniToRegistry(GetDir(AppDomain.CurrentDomain.BaseDirectory) & "mailtofile.ini", "MailToFile_")
        CopyIniToRegistry(GetDir(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)) & "FileOpen.ini", "FileOpen_")
    End Sub

    ''' <summary>
    ''' Each section|key pair of the file whose section names an M2FRegType (TypePrefix &amp; section)
    ''' is written to the registry. A value holding "%" is left to the registry, as in
    ''' GetM2FRegINIValue; an empty one counts as absent.
    ''' </summary>
    Friend Sub CopyIniToRegistry(ByVal IniFile As String, ByVal TypePrefix As String)
        Dim Ini As New INIReader(IniFile)
        For Each sSection As String In Split(Ini.GetS2MAllFieldValues(), Ini.ListItemSeparator())
            Dim sParts() As String = Split(sSection, Ini.ItemSeparator())
            Dim RegKey As M2FRegType
            If Not [Enum].TryParse(TypePrefix & sParts(0), True, RegKey) Then Continue For
            For i As Integer = 1 To sParts.Length - 1
                Dim sValue As String = GetM2FINIValue(RegKey, sParts(i))
                If sValue <> "" AndAlso Not sValue.Contains("%") Then SetM2FRegValue(RegKey, sParts(i), sValue)
            Next
        Next
    End Sub
End Module
