Imports InstallFinalizer
Imports InstallFinalizer.modRegistry
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' xUnit runs the tests of one collection one after another, so tests that share these registry
''' values and INI files never run in parallel.
''' </summary>
<Collection("Registry")>
Public Class InstallFinalizerTests
    Implements IDisposable

    Private ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' xUnit disposes the class after each test, so every test leaves the base directory without
    ''' either INI file and the registry without any of these five values in any of the three
    ''' settings types; File.Delete does not throw for a file that is absent.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each sFile As String In {"mailtofile.ini", "FileOpen.ini"}
            IO.File.Delete(IO.Path.Combine(BaseDir, sFile))
        Next
        For Each RegKey As M2FRegType In {M2FRegType.MailToFile_SETTINGS, M2FRegType.MailToFile_USER_SETTINGS, M2FRegType.FileOpen_USER_SETTINGS}
            For Each sKey As String In {"SaveXml", "Prefix", "LogManager", "Temp", "Extra"}
                DeleteM2FRegValue(RegKey, sKey)
            Next
        Next
    End Sub

    Private Function ReadIni(ByVal Text As String) As INIReader
        ' A "N" format GUID gives 32 hex digits with no hyphens, so every call writes to its own
        ' file and parallel readers cannot collide.
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        IO.File.WriteAllText(sFile, Text)
        Dim Ini As New INIReader(sFile)
        ' The test fails here if Read does not return True, before any lookup runs.
        Assert.True(Ini.Read())
        Return Ini
    End Function

    <Fact>
    Public Sub MainCarriesTheIniSettingsIntoTheRegistry()
        ' Main is expected to pick up mailtofile.ini and FileOpen.ini from the application's base
        ' directory.
        IO.File.WriteAllText(IO.Path.Combine(BaseDir, "mailtofile.ini"),
            "[SETTINGS]" & vbCrLf & "SaveXml=true" & vbCrLf & "Prefix=yyyyMMdd" & vbCrLf & "Temp=%TEMP%\m2f" & vbCrLf &
            "[USER_SETTINGS]" & vbCrLf & "LogManager=false" & vbCrLf)
        IO.File.WriteAllText(IO.Path.Combine(BaseDir, "FileOpen.ini"), "[USER_SETTINGS]" & vbCrLf & "Extra=true" & vbCrLf)

        Start.Main()

        ' [SETTINGS] and [USER_SETTINGS] of mailtofile.ini map to separate registry types, and
        ' FileOpen.ini's [USER_SETTINGS] maps to a third.
        Assert.Equal("true", GetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "SaveXml"))
        Assert.Equal("yyyyMMdd", GetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "Prefix"))
        Assert.Equal("false", GetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "LogManager"))
        Assert.Equal("true", GetM2FRegValue(M2FRegType.FileOpen_USER_SETTINGS, "Extra"))
        ' A value holding "%" is left to the registry.
        Assert.Equal("none", GetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "Temp", "none"))
    End Sub

    <Fact>
    Public Sub SectionHeadersAndCommentLines()
        Dim Ini As INIReader = ReadIni(
            "Before=header" & vbCrLf &
            "[SETTINGS] trailing text" & vbCrLf & "A=1" & vbCrLf & "rem B=2" & vbCrLf & "'C=3" & vbCrLf & "no pair" & vbCrLf &
            "[BROKEN" & vbCrLf & "D=4" & vbCrLf &
            "[]" & vbCrLf & "E=5" & vbCrLf &
            "[USER_SETTINGS]" & vbCrLf & "F=6" & vbCrLf)
        ' A key above the first header belongs to no section, not even the one named "".
        Assert.Equal("", Ini.GetKeyValue("", "Before"))
        ' Section and key lookups ignore case.
        Assert.Equal("1", Ini.GetKeyValue("settings", "a"))
        ' Lines starting with "rem" or "'" are not read as keys.
        Assert.Equal("", Ini.GetKeyValue("SETTINGS", "rem B"))
        Assert.Equal("", Ini.GetKeyValue("SETTINGS", "'C"))
        ' A header without "]" keeps the section before it; keys after "[]" are skipped.
        Assert.Equal("4", Ini.GetKeyValue("SETTINGS", "D"))
        ' The "E" key after "[]" does not land in the "" section either.
        Assert.Equal("", Ini.GetKeyValue("", "E"))
        ' Sections are joined by "=@", and each section is written as its name followed by its
        ' keys, all separated by "|"; text after "]" and a line with no "=" add nothing.
        Assert.Equal("SETTINGS|A|D=@USER_SETTINGS|F", Ini.GetS2MAllFieldValues())
    End Sub

    <Fact>
    Public Sub KeysSplitAtTheFirstEqualsAndTheFirstOfTwinsWins()
        ' "Url=a=b" splits at its first "=", so the value is "a=b"; the second "Url" line is
        ' ignored.
        Dim Ini As INIReader = ReadIni("[SETTINGS]" & vbCrLf & "Url=a=b" & vbCrLf & "Url=c" & vbCrLf & "Empty=" & vbCrLf & " Key = v" & vbCrLf)
        Assert.Equal("a=b", Ini.GetKeyValue("SETTINGS", "Url"))
        ' An empty value counts as missing, so the given default comes back.
        Assert.Equal("dflt", Ini.GetKeyValue("SETTINGS", "Empty", "dflt"))
        ' Spaces around the key and the value are kept, not trimmed.
        Assert.Equal(" v", Ini.GetKeyValue("SETTINGS", " Key "))
    End Sub

    <Fact>
    Public Sub APercentValueGivesWayToTheDefault()
        IO.File.WriteAllText(IO.Path.Combine(BaseDir, "mailtofile.ini"), "[SETTINGS]" & vbCrLf & "Temp=%TEMP%\out" & vbCrLf & "SaveXml=true" & vbCrLf)
        Assert.Equal("C:\out", GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "Temp", "C:\out"))
        ' Called without a default, this still returns "C:\out", so the earlier call is expected
        ' to have stored the default in the registry.
        Assert.Equal("C:\out", GetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "Temp"))
        ' Without "%" the INI value is only the fallback: the registry's value wins unless ReadIniFirst.
        SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "SaveXml", "false")
        Assert.Equal("false", GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SaveXml"))
        Assert.Equal("true", GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "SaveXml", "", True))
    End Sub
End Class
