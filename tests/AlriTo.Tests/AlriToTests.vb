Imports System.IO
Imports AlriTo
Imports Xunit

''' <summary>
''' Tests in classes of one xUnit collection never run in parallel with each other. All three test
''' classes here name "Registry" because they read and write the same settings and environment
''' variables.
''' </summary>
<Collection("Registry")>
Public Class AlriToTests

    ''' <summary>
    ''' Makes a fresh folder under the temp path on each call, unique through a GUID in "N" form (32
    ''' hex digits, no hyphens). The caller deletes it.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alrito-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub TheLogGetsErrorsTracesMessagesAndValuesInTheLogFolder()
        PublicValues.StartLogging()
        ' The file name is taken before StopLogging, which sets Logger to Nothing, so the file can
        ' still be read afterwards.
        Dim logFile As String = PublicValues.Logger.FileName
        Assert.StartsWith(MailToFilePad.GetLogDir(), logFile)

        ' These four calls, in this order, give the four lines that the pattern below needs back
        ' to back: START, VALUE, ERROR and END. LogMethod with False writes the END line.
        PublicValues.LogMethod("SaveXml")
        PublicValues.LogValue("Subject", "Offer")
        PublicValues.LogError("disk full", "SaveXml")
        PublicValues.LogMethod("SaveXml", False)
        ' The reason passed here is printed in the closing line, which ends up as "Closing
        ' logfile, this time inside test".
        PublicValues.StopLogging("test")
        Assert.Null(PublicValues.Logger)

        Dim text As String = File.ReadAllText(logFile)
        Assert.Contains("Logger switched on!", text)
        ' \r?\n accepts either line ending, and .* skips whatever each line carries before its
        ' keyword.
        Assert.Matches("START SaveXml\r?\n.*VALUE\s+Subject = 'Offer'\r?\n.*ERROR\s+\[SaveXml\] disk full\r?\n.*END\s+SaveXml", text)
        Assert.Contains("Closing logfile, this time inside test", text)
        File.Delete(logFile)
    End Sub

    <Fact>
    Public Sub NothingIsLoggedWhileMutedOrWithoutALogger()
        ' There is no logger yet, so this call must do nothing and must not fail.
        PublicValues.LogMessage("no logger yet")
        PublicValues.StartLogging()
        Dim logFile As String = PublicValues.Logger.FileName
        PublicValues.LogMuted = True
        PublicValues.LogError("while muted")
        ' LogMuted is shared state, so it is switched back before anything else logs.
        PublicValues.LogMuted = False
        PublicValues.LogMessage("after muting")
        PublicValues.StopLogging("test")

        Dim text As String = File.ReadAllText(logFile)
        Assert.DoesNotContain("while muted", text)
        Assert.Contains("after muting", text)
        File.Delete(logFile)
    End Sub

    <Fact>
    Public Sub LicenceNamesStandForTheNumbersOfTheLicenceComponent()
        For Each number As Global.M2FRoutines.M2FLicense.TMailToFileLicense In [Enum].GetValues(GetType(Global.M2FRoutines.M2FLicense.TMailToFileLicense))
            ' "TMailToFile".Length is 11, so each enum name loses its first 11 characters before
            ' the compare.
            Dim name As String = number.ToString().Substring("TMailToFile".Length)
            ' The cast goes through the underlying number. Each number of the licence component's
            ' enum must therefore name the same licence in the add-in's own enum.
            Assert.Equal(name, LanReg.REG.LicenseString(CType(number, AlriTo.M2FRoutines.M2FLicense.TMailToFileLicense)))
        Next
    End Sub

    <Fact>
    Public Sub TheLicenceStaysRefused()
        Assert.Equal(-1, M2FLib.MailToFileLicense(True))
        Assert.Equal("<Unknown>", LanReg.REG.LicenseString(AlriTo.M2FRoutines.M2FLicense.TMailToFileLicense.NotSet))
        Assert.False(PublicValues.IsTrialVersion())
    End Sub

    ''' <summary>
    ''' This is a bare object with only a MessageClass property. The kind checks read that property
    ''' from any object they are given, not only from Outlook items.
    ''' </summary>
    Private Class Item
        Public ReadOnly Property MessageClass As String
        Public Sub New(ByVal MessageClass As String)
            Me.MessageClass = MessageClass
        End Sub
    End Class

    <Fact>
    Public Sub ItemKindsFollowTheMessageClass()
        Assert.True(ControleModule.IsEmail(New Item("IPM.Note")))
        ' Case is ignored, and a class that continues after IPM.Note still counts as a mail.
        Assert.True(ControleModule.IsEmail(New Item("ipm.note.SMIME")))
        ' The class must start with IPM.Note. A report class that holds it further on is a report,
        ' not a mail.
        Assert.False(ControleModule.IsEmail(New Item("REPORT.IPM.Note.NDR")))
        Assert.True(ControleModule.IsReport(New Item("REPORT.IPM.Note.NDR")))
        Assert.True(ControleModule.IsMeetingItem(New Item("IPM.Schedule.Meeting.Request")))
        Assert.False(ControleModule.IsMeetingItem(New Item("IPM.Appointment")))
        Assert.True(ControleModule.IsPostItem(New Item("IPM.Post")))
        ' Anything that can't be read is no item of any kind.
        Assert.False(ControleModule.IsEmail(Nothing))
        Assert.False(ControleModule.IsEmail(New Object))
        Assert.False(ControleModule.IsReport(New Item(Nothing)))
    End Sub

    <Fact>
    Public Sub PathsEndWithOrWithoutTheirSeparator()
        Assert.Equal("C:\Data\", M2FLib.GoodPath("C:\Data", True, "\"))
        ' The surrounding spaces are trimmed and the trailing separator is removed.
        Assert.Equal("C:\Data", M2FLib.GoodPath(" C:\Data\ ", False, "\"))
        ' A web path gets "/" even though "\" is passed as the separator.
        Assert.Equal("https://host/site/", M2FLib.GoodPath("https://host/site", True, "\"))
        ' The folder part comes back without its trailing separator. A bare file name has no
        ' folder part, so the result is "".
        Assert.Equal("C:\Data\Shortcuts", M2FLib.GetFilePart("C:\Data\Shortcuts\Offer.lnk"))
        Assert.Equal("", M2FLib.GetFilePart("Offer.lnk"))
        ' The shortened path keeps the drive and the last folders.
        Assert.Equal("C:\...\Deep\file.msg", StringManipulations.GetShortenedPath("C:\Data\Sub\Deep\file.msg", 2))
        ' A link of another scheme than https is shown whole.
        Assert.Equal("http://intranet/a/b/c/d", StringManipulations.GetShortenedPath("http://intranet/a/b/c/d", 4))
    End Sub

    <Fact>
    Public Sub AMailLeftInTheTempFolderIsMovedLater()
        ' The current value is kept so that Finally can put it back. An absent value reads as "".
        Dim before As String = INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", Nothing)
        Dim dir As String = TempDir()
        Try
            Dim source As String = Path.Combine(dir, "tmp", "Offer.msg")
            Dim target As String = Path.Combine(dir, "Clients", "Offer.msg")
            Directory.CreateDirectory(Path.GetDirectoryName(source))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.WriteAllText(source, "mail")
            ' The list is emptied so that only this test's entry is in it.
            INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "")

            SaveProcedures.AddTempMsgToReg(source, target)
            ' Each entry is the source, "*", the target, and a closing "|".
            Assert.Equal(source & "*" & target & "|", INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", Nothing))
            ' Moves each listed file to its target and empties the list.
            SaveProcedures.MoveAllFromTempToDestination()

            Assert.False(File.Exists(source))
            Assert.Equal("mail", File.ReadAllText(target))
            Assert.Equal("", INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", Nothing))
        Finally
            ' An empty former value is deleted rather than written back, so the setting is absent
            ' again.
            If before = "" Then
                INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles")
            Else
                INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", before)
            End If
            ' Directory.Delete throws on a read-only file, so attributes are cleared first,
            ' whatever the move left on them.
            For Each f As String In Directory.GetFiles(dir, "*", SearchOption.AllDirectories)
                File.SetAttributes(f, FileAttributes.Normal)
            Next
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub TheAttachmentPageLinksEverySavedAttachment()
        Dim page As String = SaveProcedures.CreateHtmlFileForAttachments(New List(Of String) From {"C:\Clients\report.pdf", "C:\Clients\a&b.xlsx"}, "C:\Clients\")
        Try
            Assert.Equal(SaveProcedures.M2FAttHtml, Path.GetFileName(page))
            Dim html As String = File.ReadAllText(page)
            ' The link is a file URL with forward slashes. The shown text keeps the backslashes
            ' and escapes "&" as "&amp;".
            Assert.Contains("href=""file:///C:/Clients/report.pdf""", html)
            Assert.Contains(">C:\Clients\a&amp;b.xlsx</a>", html)
        Finally
            File.Delete(page)
        End Try
    End Sub

    <Fact>
    Public Sub TheOneDriveFolderFollowsTheSetting()
        Dim dir As String = TempDir()
        ' The old value is restored in Finally. Setting Nothing there removes the variable again.
        Dim before As String = Environment.GetEnvironmentVariable("OneDriveConsumer")
        Try
            Environment.SetEnvironmentVariable("OneDriveConsumer", dir)
            Dim reader As New ReadFolder
            ' Setting 1 gives the folder from OneDriveConsumer and 0 gives "". A folder that does
            ' not exist also gives "".
            Assert.Equal(dir, reader.getOneDriveFolderPath(1))
            Assert.Equal("", reader.getOneDriveFolderPath(0))
            Environment.SetEnvironmentVariable("OneDriveConsumer", Path.Combine(dir, "missing"))
            Assert.Equal("", reader.getOneDriveFolderPath(1))
        Finally
            Environment.SetEnvironmentVariable("OneDriveConsumer", before)
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
