' Shared helper routines for an Outlook add-in: folder browsing, path normalising, shortcut and
' SharePoint-link favourites, license lookup and caching, registry tweaks and small file
' utilities. Most state lives in module-level fields that are built or read lazily on first use
' and then reused. These include the WScript.Shell object, the license objects, the license code,
' the two registry strings, the SharePoint link parts and the stopwatches. Favourite files (.lnk
' or .SPLink) are turned into target paths by ResolveShortcutFolder or ReadSPShortcut and
' normalised by GoodPath, then feed LoadFavorites, GetShortcuts and GetFavoritePath.
' MailToFileLicense must have run before the expiry accessors and pSharepoint carry license
' values, unless those accessors were set directly. Most routines catch their own exceptions, log
' them and return an empty or fallback value instead of throwing.
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports System.IO
Imports M2FRoutines

Module M2FLib
    Public Const MsgboxHeader As String = "MailToFile"
#Region "Variables"
    Public SimpleFldBrowser As Boolean = False

    ''' <summary>
    ''' Filled only by the successful branch of MailToFileLicense, or by the setter forms of
    ''' LicenseExpiryYear and LicenseExpiryDate; until then they hold the type defaults (0, the
    ''' minimum Date, False).
    ''' </summary>
    Private m_LicenseExpiryYear As Short
    Private m_LicenseExpiryDate As Date
    Private m_LicenseIsExpired As Boolean
    Private m_LicenseHasEndDate As Boolean

    ''' <summary>
    ''' Cached late-bound WScript.Shell COM object, shared by every caller of WshShell until
    ''' Dispose_oShell clears it.
    ''' </summary>
    Private oShell As Object = Nothing
    ''' <summary>
    ''' Creates the shell object on the first call and returns the same instance afterwards; if
    ''' CreateObject fails the error is logged and Nothing is returned, so callers that use the
    ''' result directly will fail inside their own Try blocks.
    ''' </summary>
    Friend Function WshShell() As Object
        Try
            If oShell Is Nothing Then
                oShell = CreateObject("WScript.Shell")
            End If
            Return oShell
        Catch ex As System.Exception
            PublicValues.LogError(ex.Message, "x0226")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Only drops the reference; the next WshShell call builds a fresh shell object.
    ''' </summary>
    Public Sub Dispose_oShell()
        Try
            oShell = Nothing
        Catch ex As Exception
            'ignored
        End Try
    End Sub
    ''' <summary>
    ''' Picks a folder through the custom CFBrowser dialog when the Outlook version is 6 or higher,
    ''' otherwise through the standard FolderBrowserDialog passed in; returns the chosen path, or ""
    ''' on cancel or error.
    ''' </summary>
    Friend Function BrowseFolder(ByVal ParentObject As Form, ByVal BrowserObject As FolderBrowserDialog, ByVal InitialPath As String, ByVal DialogCaption As String) As String
        Try

            ' Older Outlook versions go straight to the standard WinForms dialog, which
            ' BrowserObject must already be for this call to work.
            If PublicValues.GetOLVersionShort() < 6 Then
                'Execute old FolderBrowserDialog
                Return OldBrowser(ParentObject, BrowserObject, InitialPath, DialogCaption)
            End If

            If InitialPath.StartsWith("https") And Not InitialPath.EndsWith("/") Then InitialPath &= "/"
            'Execute the new FolderBrowserDialog
            Dim ParentHandle As IntPtr = CType(0, IntPtr)
            ' Without a parent form the dialog is owned by the active Outlook explorer window, so
            ' it stays in front of Outlook.
            If ParentObject Is Nothing Then
                ParentHandle = CType(InteropForms.GetSafeExplorerHandle(PublicValues.AddIn.Application.ActiveExplorer()), System.IntPtr)
            Else
                ParentHandle = ParentObject.Handle
            End If

            Dim dlg As New CFBrowser(ParentHandle, InitialPath, DialogCaption)
            ' A False result from the custom dialog, whether cancelled or failed, still opens the
            ' standard dialog, so the user gets a second chance with the same initial path.
            If dlg.ShowDialog() Then
                Return dlg.SelectedPath
            Else
                'fall back on old browser
                Return OldBrowser(ParentObject, BrowserObject, InitialPath, DialogCaption)
            End If

        Catch ex As Exception
            ' Errors are shown to the user, not logged, and the caller receives "" just as for a
            ' cancel.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Fills in caption, start path and new-folder button on the caller's dialog object, so those
    ''' settings remain on that object after the call.
    ''' </summary>
    Private Function OldBrowser(ByVal ParentObject As Form, ByVal BrowserObject As FolderBrowserDialog, ByVal InitialPath As String, ByVal DialogCaption As String) As String
        Try
            With BrowserObject
                .Description = DialogCaption
                .SelectedPath = InitialPath
                .ShowNewFolderButton = True
            End With
            'Display the dialog using the parent window as owner. This makes
            'sure the dialog is always displayed in front of the parent window.
            If BrowserObject.ShowDialog(ParentObject) = DialogResult.OK Then
                Return BrowserObject.SelectedPath
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function

    Friend Function GoodPath(ByVal InputPath As String, Optional ByVal EndWithSlash As Boolean = True, Optional SlashChar As String = "\") As String
        Try
            Dim tmpPath As String = InputPath.Trim()
            If tmpPath = "" Then Return ""

            ' The separator is chosen from the untrimmed input, so a leading "https" or "//"
            ' forces "/" whatever SlashChar was passed.
            If InputPath.StartsWith("https") Then SlashChar = "/"
            If InputPath.StartsWith("//") Then SlashChar = "/"

            If EndWithSlash = True Then
                'Pad moet eindigen op backslash
                If Not tmpPath.EndsWith(SlashChar) Then
                    tmpPath = tmpPath & SlashChar
                End If
            Else
                'Pad mag niet eindigen op backslash
                If tmpPath.EndsWith(SlashChar) Then
                    ' Only one trailing separator is removed, so "C:\Data\\" becomes "C:\Data\".
                    tmpPath = tmpPath.Substring(0, tmpPath.Length - 1)
                End If
            End If
            Return tmpPath
        Catch
            ' On error, such as Nothing input failing at Trim, the original value is returned
            ' unchanged.
            Return InputPath
        End Try
    End Function

    Friend Function Is64BitWindows() As Boolean
        Try
            Return Environment.Is64BitOperatingSystem
        Catch ex As Exception
            LogError("Is64BitWindows: " & ex.Message, ex.HResult)
            Return False 'Standard
        End Try
    End Function
#End Region

    'LICENSE STUFF
#Region "License functions"
    ''' <summary>
    ''' Private license cache and error text used by oLicense; m_Extra and m_ExtraDetermined are
    ''' declared alongside it.
    ''' </summary>
    Private m_License As M2FLicense = Nothing
    Private m_ErrorMsg As String = ""
    Private m_Extra As Boolean = False
    Private m_ExtraDetermined As Boolean = False
    ''' <summary>
    ''' Builds the license object on the first call; if construction throws, the HResult and message
    ''' are kept in m_ErrorMsg and Nothing is returned.
    ''' </summary>
    Private Function oLicense() As M2FLicense
        Try
            If m_License Is Nothing Then m_License = New M2FLicense
            Return m_License
        Catch ex As Exception
            m_ErrorMsg = ex.HResult.ToString() & ": " & ex.Message
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a log-friendly label from the cached license code, for example 4 gives "lic=Easy",
    ''' then adds " [SP]" when pSharepoint is set, giving "lic=Easy [SP]".
    ''' </summary>
    Friend Function M2FLicenseString() As String
        Dim sResult As String = "lic="
        Try
            Select Case MailToFileLicense()
                Case &H20000
                    sResult &= "Full"
                Case &H1000
                    Dim sItem As String = "CopyPST"
                    ' The demo code is split by the CopyPST setting (default False) into
                    ' "Demo-PST-save" or plain "Demo".
                    If INIRegistryLib.M2FRegSetting(sItem, False) Then
                        sResult &= "Demo-PST-save"
                    Else
                        sResult &= "Demo"
                    End If
                Case 4
                    sResult &= "Easy"
                Case 2
                    sResult &= "SaveAs"
                Case Else
                    ' Codes without a label keep their number, e.g. 7 gives "lic=<Unknown> (7)".
                    sResult &= "<Unknown> (" & MailToFileLicense().ToString & ")"
            End Select

            If PublicValues.pSharepoint Then sResult &= " [SP]"
            Return sResult
        Catch ex As System.Exception
            PublicValues.LogError(ex.Message, "M2FLicenseString")
            ' Even after an error the string still ends with the raw code; this calls
            ' MailToFileLicense again, which normally returns its cached value.
            sResult &= "<Unknown/error> (" & MailToFileLicense().ToString & ")"
            Return sResult
        End Try
    End Function
    Private m_ExtLicense As M2FLicense = Nothing
    ''' <summary>
    ''' Lazily created license object shared by MailToFileLicense; every call returns the same
    ''' instance until DestroyExtLicense is called.
    ''' </summary>
    Friend Function ExtLicense() As M2FLicense
        Try
            If m_ExtLicense Is Nothing Then m_ExtLicense = New M2FLicense
            Return m_ExtLicense
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Dropping the reference makes the next ExtLicense call construct and initialise a fresh
    ''' object.
    ''' </summary>
    Friend Sub DestroyExtLicense()
        Try
            If Not m_ExtLicense Is Nothing Then
                m_ExtLicense = Nothing
            End If
        Catch ex As Exception
            'ignore
        End Try
    End Sub
    Private m_ExtShell As ShortcutShell = Nothing
    ''' <summary>
    ''' Lazily created helper used by ResolveShortcutFolder on Windows 10 and later; DestroyExtShell
    ''' drops it so the next call creates a new one.
    ''' </summary>
    Friend Function ExtShell() As ShortcutShell
        Try
            If m_ExtShell Is Nothing Then m_ExtShell = New ShortcutShell
            Return m_ExtShell
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Friend Sub DestroyExtShell()
        Try
            If Not m_ExtShell Is Nothing Then
                m_ExtShell = Nothing
            End If
        Catch ex As Exception
            'ignore
        End Try
    End Sub


    ''' <summary>
    ''' -2 means "not determined yet"; any value of -1 or higher counts as a cached result, because
    ''' -1 is the default license key read from settings.
    ''' </summary>
    Private m_MailToFileLicense As Integer = -2
    ''' <summary>
    ''' Returns the license code, working it out once and caching it. ReadFromReg True forces a new
    ''' evaluation through ExtLicense.Init and IGetMailToFileLicense.
    ''' </summary>
    Friend Function MailToFileLicense(Optional ByVal ReadFromReg As Boolean = False) As Integer
        Try
            ' Cached path: with a stored value of -1 or more and no forced reread, no registry or
            ' license work is done.
            If Not ReadFromReg AndAlso m_MailToFileLicense >= -1 Then Return m_MailToFileLicense
            Dim lRCode As String = RegRCode()
            Dim lINaam As String = RegINaam()
            ' lPatched starts as a copy of the stored code string and is passed to the license
            ' object together with the name string.
            Dim lPatched As String = lRCode
            ' When Init fails, the license object is not asked for a code; the value comes from
            ' the plain LicKey setting instead.
            If Not (ExtLicense.Init()) Then
                'License error due to illegal registry update or demo expired
                If ExtLicense.ErrorMsg() <> "" Then PublicValues.LogError(ExtLicense.ErrorMsg(), -554)
                Dim sLogString As String = "> COULD NOT RETRIEVE LICENSE <"
                PublicValues.LogMessage(sLogString, CLogger.LogCommandType.StandardLog_Command)

                ' Falls back to the LicKey setting with default "-1", so a missing key leaves the
                ' code at -1, which the cache check then treats as determined.
                Dim lLic As String = GetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "LicKey", "-1", Nothing)
                ' A non-numeric LicKey makes CInt throw; the catch then returns whatever
                ' m_MailToFileLicense held before, -2 on a first run.
                m_MailToFileLicense = CInt(lLic)
                Dim sValueString As String = "License key set to: " & lLic
                PublicValues.LogMessage(sValueString, CLogger.LogCommandType.StandardLog_Command)
            Else
                ' On success the license object supplies the code from the name and code strings,
                ' and its error text is logged separately at each stage (-555 and -556).
                m_MailToFileLicense = ExtLicense.IGetMailToFileLicense(lINaam, lPatched)
                If ExtLicense.ErrorMsg() <> "" Then PublicValues.LogError(ExtLicense.ErrorMsg(), -555)

                ' Expiry data and the SharePoint flag are copied only on this branch, so after a
                ' failed Init they keep their earlier values.
                m_LicenseExpiryYear = ExtLicense.ExpiryYear()
                m_LicenseExpiryDate = ExtLicense.ExpiryDate()
                m_LicenseHasEndDate = ExtLicense.HasEndDate()
                m_LicenseIsExpired = ExtLicense.HasExpired()
                PublicValues.pSharepoint = ExtLicense.IsSharepoint()

                If ExtLicense.ErrorMsg() <> "" Then PublicValues.LogError(ExtLicense.ErrorMsg(), -556)
            End If
            Return m_MailToFileLicense
        Catch ex As System.Exception
            PublicValues.LogError(ex.Message, "MailToFileLicense")
            ' Returns the last known value, which may still be the -2 sentinel.
            Return m_MailToFileLicense
        End Try
    End Function
    Private m_RegINaam As String = ""
    ''' <summary>
    ''' 'These two settings can either be read from the registry or from the INI file. 
    ''' 'We start with reading the startup values from the SETUP.INI file, but we have to store them
    ''' 'in the registry as they will be changed by the user in the User interface.
    ''' </summary>
    Friend Function RegINaam(Optional ByVal SetValue As String = "") As String
        'Deze instelling kan uit de registry of het INI-bestand worden gelezen. 
        'In eerste instantie worden de STARTWAARDEN uit het SETUP.INI-bestand gelezen;
        'we slaan de waarden in de registry op, omdat ze later nog kunnen veranderen.
        Try
            ' A non-empty SetValue is written straight to the settings store and echoed back;
            ' reading happens only when SetValue is empty.
            If SetValue <> "" Then
                'SET the value, for example from import function
                LanReg.REG.UpdateSetting(LanReg.REG.RegINaamIDString, LanReg.REG.RegINaamIDString, SetValue)
                Return SetValue
            End If
            ' Once the cached field is non-empty it is returned without touching the registry or
            ' INI again.
            If m_RegINaam <> "" Then Return m_RegINaam
            ' Reads the value through GetOverridingUserSetting with RegINaamValueDefault as
            ' default; an empty result leaves the cache empty, so the lookup repeats on the next
            ' call.
            m_RegINaam = LanReg.REG.GetOverridingUserSetting(LanReg.REG.StrRegAppName, LanReg.REG.StrRegSection, LanReg.REG.RegINaamIDString, LanReg.REG.RegINaamValueDefault)
            Return m_RegINaam
        Catch ex As System.Exception
            PublicValues.LogError(ex.Message, "RegINaam")
            Return m_RegINaam
        End Try
    End Function
    Private m_RegRCode As String = ""
    ''' <summary>
    ''' Same pattern as RegINaam for the RegRCode setting: write and return when SetValue is given,
    ''' otherwise read once and cache.
    ''' </summary>
    Friend Function RegRCode(Optional ByVal SetValue As String = "") As String
        'Deze instelling kan uit de registry of het INI-bestand worden gelezen. 
        'In eerste instantie worden de STARTWAARDEN uit het SETUP.INI-bestand gelezen;
        'we slaan de waarden in de registry op, omdat ze later nog kunnen veranderen.
        Try
            If SetValue <> "" Then
                'SET the value, for example from import function
                LanReg.REG.UpdateSetting(LanReg.REG.RegRCodeIDString, LanReg.REG.RegRCodeValueDefault, SetValue)
                Return SetValue
            End If
            ' An empty stored value is never cached, so each call reads the store again until a
            ' non-empty value appears.
            If m_RegRCode <> "" Then Return m_RegRCode
            m_RegRCode = LanReg.REG.GetOverridingUserSetting(LanReg.REG.StrRegAppName, LanReg.REG.StrRegSection, LanReg.REG.RegRCodeIDString, LanReg.REG.RegRCodeValueDefault)
            Return m_RegRCode
        Catch ex As System.Exception
            PublicValues.LogError(ex.Message, "RegRCode")
            Return m_RegRCode
        End Try
    End Function
    ''' <summary>
    ''' Combined getter and setter: a positive SetValue replaces the stored year; 0 or a negative
    ''' value only reads it.
    ''' </summary>
    Friend Function LicenseExpiryYear(Optional ByVal SetValue As Short = 0) As Short
        If SetValue > 0 Then m_LicenseExpiryYear = SetValue
        Return m_LicenseExpiryYear
    End Function
    ''' <summary>
    ''' The default parameter date acts as a "no value given" marker; any other date passed in
    ''' overwrites the stored expiry date.
    ''' </summary>
    Friend Function LicenseExpiryDate(Optional ByVal SetValue As Date = #1/1/0313#) As Date
        If SetValue <> #1/1/0313# Then m_LicenseExpiryDate = SetValue
        Return m_LicenseExpiryDate
    End Function

    ''' <summary>
    ''' Reflects the license object's end-date flag from the last successful MailToFileLicense
    ''' evaluation.
    ''' </summary>
    Friend Function LicenseHasEndDate() As Boolean
        Return m_LicenseHasEndDate
    End Function

    ''' <summary>
    ''' Maps the OS major.minor pair to a short label, e.g. "6.1" to "Win7"; unmapped pairs get a
    ''' "W" prefix, so "11.0" would give "W11.0".
    ''' </summary>
    Public Function GetOSVersion() As String
        Try
            Dim tmp As System.Version = System.Environment.OSVersion.Version
            Dim sMajor As String = tmp.Major & "." & tmp.Minor
            tmp = Nothing

            Select Case sMajor
                Case "5.0"
                    sMajor = "2000"
                Case "5.1"
                    sMajor = "XP32"
                Case "5.2"
                    sMajor = "XP64"
                Case "6.0"
                    sMajor = "Vist"
                Case "6.1"
                    sMajor = "Win7"
                Case "6.2"
                    sMajor = "W8.0"
                Case "6.3"
                    sMajor = "W8.1"
                Case "10.0"
                    ' 10.0 covers both Windows 10 and 11, so the build number decides: 22000 or
                    ' higher gives "W-11", anything lower "W-10".
                    If System.Environment.OSVersion.Version.Build >= 22000 Then sMajor = "W-11" Else sMajor = "W-10"
                Case Else
                    sMajor = "W" & sMajor
            End Select
            Return sMajor
        Catch ex As Exception
            LogError("x0197: " & ex.Message, ex.HResult)
            Return "??.??"
        End Try
    End Function
    ''' <summary>
    ''' Returns "Major.Minor.Build" from Environment.OSVersion, or a placeholder containing
    ''' "[Error]" if reading it fails.
    ''' </summary>
    Public Function GetWindowsVersion() As String
        Try
            Dim tmp As System.Version = System.Environment.OSVersion.Version
            Dim sVersion As String = tmp.Major & "." & tmp.Minor & "." & tmp.Build
            tmp = Nothing
            Return sVersion
        Catch ex As Exception
            LogError("GetWindowsVersion: " & ex.Message, ex.HResult)
            Return "?.?.? [Error]"
        End Try
    End Function

#End Region

#Region "Find Outlook-window"
    ''' <summary>
    ''' Case-sensitive search for a main window title that contains "Outlook" and is longer than
    ''' that word.
    ''' </summary>
    Friend Function OutlookExplorerWindowCaption() As String
        Return SearchForWindow("Outlook", True)
    End Function
    ''' <summary>
    ''' Returns the first process main window title that contains searchWildCard, case-insensitive
    ''' unless MatchCase is set, or "" when none matches.
    ''' </summary>
    Friend Function SearchForWindow(ByVal searchWildCard As String, Optional ByVal MatchCase As Boolean = False) As String
        Dim excel As New Process
        For Each excel In Process.GetProcesses()
            Dim excels As String = excel.MainWindowTitle
            ' Titles must be strictly longer than the search text, so a window titled exactly
            ' "Outlook" is skipped, as are processes with no window title.
            If (excels.Length > searchWildCard.Length) Then
                If MatchCase Then
                    If excels.Contains(searchWildCard) Then
                        Return excel.MainWindowTitle
                    End If
                Else
                    If excels.ToLower.Contains(searchWildCard.ToLower) Then
                        Return excel.MainWindowTitle
                    End If
                End If
            End If
        Next
        Return ""
    End Function
#End Region

    'BASIC ROUTINES
#Region "Basic Routines"
    ''' <summary>
    ''' Returns the folder's last-write time; on failure it logs and returns a far-future fallback
    ''' date that callers can test for.
    ''' </summary>
    Public Function GetFolderDate(ByRef FolderPath As String) As Date
        Try
            Dim folderInfo As DirectoryInfo = New DirectoryInfo(FolderPath)
            Return folderInfo.LastWriteTime
        Catch ex As Exception
            LogError("GetFolderDate: " & ex.Message, ex.HResult)
            ' For a path that does not exist, DirectoryInfo usually reports a fixed placeholder
            ' time instead of throwing, so this fallback applies mainly to invalid path strings.
            Return #12/31/2222#
        Finally
            'ignored
        End Try
    End Function
    ''' <summary>
    ''' Sets the folder's last-write time and returns True, or False after logging if the path is
    ''' invalid, missing or not writable.
    ''' </summary>
    Public Function SetFolderDate(ByRef FolderPath As String, ByRef FolderDate As Date) As Boolean
        Try
            Dim folderInfo As DirectoryInfo = New DirectoryInfo(FolderPath)
            folderInfo.LastWriteTime = FolderDate
            folderInfo.Refresh()
            Return True
        Catch ex As Exception
            LogError("SetFolderDate: " & ex.Message, ex.HResult)
            Return False
        Finally
            'ignored
        End Try
    End Function
    ''' <summary>
    ''' Formats the folder time as a 14-digit YYYYMMDDHHMMSS string; each part is zero-padded by the
    ''' "0000" or "00" format, so month 3 becomes "03".
    ''' </summary>
    Public Function GetFolderDateGeneral(ByRef FolderPath As String) As String
        Try
            ' GetFolderDate does not throw, so its fallback date is formatted like a real one; ""
            ' comes back only if formatting itself fails.
            Dim folderInfo As Date = GetFolderDate(FolderPath)
            'Om-en-nabij ISO8601, maar we gebruiken de vorm YYYYMMDDHHMMSS
            GetFolderDateGeneral = Year(folderInfo).ToString(New String("0", 4)) &
                                    Month(folderInfo).ToString(New String("0", 2)) &
                                    DateAndTime.Day(folderInfo).ToString(New String("0", 2)) &
                                    Hour(folderInfo).ToString(New String("0", 2)) &
                                    Minute(folderInfo).ToString(New String("0", 2)) &
                                    Second(folderInfo).ToString(New String("0", 2))
        Catch ex As Exception
            LogError("GetFolderDateGeneral: " & ex.Message, ex.HResult)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the target of a .lnk file, or "" for other extensions or on failure. On Windows 10
    ''' and later the ExtShell helper is tried first, with WScript.Shell as the fallback.
    ''' </summary>
    Friend Function ResolveShortcutFolder(ByVal ShortcutFullName As String) As String
        LogValue("ShortcutFullName", ShortcutFullName)

        ' The extension check is case-insensitive because the name is lowered first, so
        ' "Clients.LNK" is accepted.
        If Not LCase(ShortcutFullName).EndsWith(".lnk") Then Return ""

        ' An empty result or an exception from the helper is logged and the code falls through to
        ' the WScript.Shell path below instead of returning.
        If System.Environment.OSVersion.Version.Major >= 10 Then
            'Then check using the new hack as it is faster
            Try
                Dim tmpLnk As String = ExtShell.ResolveShortcutFolder(ShortcutFullName)
                If tmpLnk <> "" Then
                    Return tmpLnk
                Else
                    LogError("New shortcut function: " & ExtShell.ErrorMsg, -65655)
                End If
            Catch ex As Exception
                'ignore and use plan B
                LogError(ex.Message, "x0225 using New shortcut function")
            End Try
        End If
        'Apparently not win10 or second try failed
        Try
            ' Late-bound call: CreateShortcut opens the existing .lnk without changing it, and
            ' TargetPath is read from it.
            Dim wsh As Object = WshShell()
            Dim shortcut As Object = wsh.CreateShortcut(ShortcutFullName)
            ResolveShortcutFolder = shortcut.TargetPath
        Catch ex As System.Exception
            LogError(ex.Message, "x0225")
            ResolveShortcutFolder = ""
        Finally
            'ignore
        End Try
    End Function
    ''' <summary>
    ''' Returns the link text parsed by DisassembleSPLink from the first line of an .SPLink file,
    ''' and fills SiteURL, ListName and FolderNames through ByRef. A non-empty TestLink is parsed in
    ''' place of any file.
    ''' </summary>
    Friend Function ReadSPShortcut(ByVal SPSCFile As String,
                                   Optional ByRef SiteURL As String = "",
                                   Optional ByRef ListName As String = "",
                                   Optional ByRef FolderNames As String = "",
                                   Optional ByVal TestLink As String = ""
                                   ) As String
        ' File lookup runs only without TestLink; a missing file is retried under the same file
        ' name in pAdditionalShortcuts before giving up with "".
        If TestLink = "" Then
            If SPSCFile = "" Then Return ""
            If Not FileIO.FileSystem.FileExists(SPSCFile) Then
                SPSCFile = GoodPath(PublicValues.pAdditionalShortcuts) & Path.GetFileName(SPSCFile)
                If Not FileIO.FileSystem.FileExists(SPSCFile) Then Return ""
            End If
        End If

        Dim LinkStream As StreamReader = Nothing
        Try
            If TestLink = "" Then LinkStream = New StreamReader(SPSCFile)
            Dim tmp As String = ""
            If TestLink = "" Then
                ' Only the first line is read, which matches the single URL that MakeShortcut
                ' writes.
                tmp = LinkStream.ReadLine()
            Else
                tmp = TestLink
            End If
            ' DisassembleSPLink both returns the link and splits it into the ByRef parts handed
            ' over by the caller.
            tmp = SharepointManager.DisassembleSPLink(tmp, SiteURL, ListName, FolderNames)
            ReadSPShortcut = tmp
        Catch ex As System.Exception
            LogError(ex.Message, "ReadSPShortcut")
            ReadSPShortcut = ""
        Finally
            If LinkStream IsNot Nothing Then
                LinkStream.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Module-wide SharePoint parts and resolved favourite path, shared between GetShortcuts and
    ''' GetFavoritePath; each call that rereads a link overwrites them.
    ''' </summary>
    Private m_SPUrl As String = ""
    Private m_SPListname As String = ""
    Private m_SPFolders As String = ""
    Private m_FavPath As String = ""

    ''' <summary>
    ''' Lists subfolder names below a named favourite. Names from the .lnk in FolderFavs come first,
    ''' then from the same-named .lnk in pAdditionalShortcuts, then SharePoint lists or folders from
    ''' a .splink in FolderFavs. Returns Nothing on error.
    ''' </summary>
    Friend Function GetShortcuts(ByVal FolderFavs As String, ByVal ShortcutName As String, Optional ByVal SkipLnkFiles As Boolean = False, Optional ByVal SubFolder As String = "") As List(Of String)
        Try
            Dim lResult As New List(Of String)
            Dim sFavourites As String = ""
            Dim sFavPath As String = ""
            Dim arFolders As String()
            ' SkipLnkFiles skips both .lnk lookups but still runs the SharePoint part below.
            If Not SkipLnkFiles Then
                sFavPath = GoodPath(FolderFavs) & ShortcutName & ".lnk"
                Dim ImportPath As String = ""
                If File.Exists(sFavPath) Then
                    ImportPath = ResolveShortcutFolder(sFavPath)
                    If SubFolder <> "" Then ImportPath = GoodPath(ImportPath) & SubFolder
                    If ImportPath <> "" Then
                        If Directory.Exists(ImportPath) Then
                            arFolders = Directory.GetDirectories(ImportPath)
                            For Each str As String In arFolders
                                ' Keeps only the last path segment, so "D:\Arch\Clients\Acme" adds
                                ' "Acme"; a name found in both folders is added twice.
                                lResult.Add(str.Substring(str.LastIndexOf("\") + 1))
                            Next
                        End If
                    End If
                End If
                'Additional folder favourites
                sFavourites = PublicValues.pAdditionalShortcuts
                ' The extra shortcut folder is searched with the same name and SubFolder, and its
                ' results are appended after the first folder's.
                If sFavourites <> "" Then
                    sFavPath = GoodPath(sFavourites) & ShortcutName & ".lnk"
                    If File.Exists(sFavPath) Then
                        ImportPath = ResolveShortcutFolder(sFavPath)
                        If SubFolder <> "" Then ImportPath = GoodPath(ImportPath) & SubFolder
                        If ImportPath <> "" Then
                            If Directory.Exists(ImportPath) Then
                                arFolders = Directory.GetDirectories(ImportPath)
                                For Each str As String In arFolders
                                    lResult.Add(str.Substring(str.LastIndexOf("\") + 1))
                                Next
                            End If
                        End If
                    End If
                End If
            End If
            Dim lstFoldernames As List(Of String) = Nothing
            Dim SPPath As String = ""
            'Now check for SP Link
            sFavPath = GoodPath(FolderFavs) & ShortcutName & ".splink"
            If Not File.Exists(sFavPath) Then Return lResult
            ' The site URL is read from the link only while m_SPUrl is empty; later calls reuse
            ' the cached URL and only re-read the path.
            If m_SPUrl = "" Then
                'Not known yet -- setting should be (again) read!
                SPPath = ReadSPShortcut(sFavPath, m_SPUrl)
            Else
                SPPath = ReadSPShortcut(sFavPath)
            End If
            ' The subfolder is appended with GoodPath's default "\" unless SPPath starts with
            ' "https" or "//", in which case "/" is used.
            If SubFolder <> "" Then SPPath = GoodPath(SPPath) & SubFolder
            SharepointManager.DisassembleSPLink(SPPath, m_SPUrl, m_SPListname, m_SPFolders)

            ' Without a list name the site's lists are returned; otherwise the subfolders of that
            ' list under the stored folder path.
            If m_SPListname = "" Then
                lstFoldernames = SharepointManager.LoadSPLists(SharepointManager.GetClientContext(m_SPUrl))
            Else
                lstFoldernames = SharepointManager.LoadSPSubfolders(SharepointManager.GetClientContext(m_SPUrl), m_SPListname, m_SPFolders)
            End If
            If lstFoldernames IsNot Nothing Then
                'add to results
                For i As Integer = 0 To lstFoldernames.Count - 1
                    lResult.Add(lstFoldernames(i))
                Next
            End If
            Return lResult

        Catch ex As Exception
            LogError(ex.Message, "GetShortcuts")
            ' Callers must handle Nothing here, unlike the empty list returned when no .splink
            ' exists.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Hex of the 32-bit value with a "0x" prefix, e.g. 255 gives "0xFF" and -1 gives "0xFFFFFFFF".
    ''' </summary>
    Friend Function LongToHex(ByVal lValue As Integer) As String
        LongToHex = "0x" & Hex(lValue)
    End Function
    ''' <summary>
    ''' Reads the CompanyDomainNames setting with "" as default; errors also yield "".
    ''' </summary>
    Friend Function GetBedrijfsExtensie() As String
        Try
            GetBedrijfsExtensie = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "CompanyDomainNames", "")
        Catch ex As System.Exception
            LogError(ex.Message, "GetBedrijfsExtensie")
            GetBedrijfsExtensie = ""
        End Try
    End Function
    ''' <summary>
    ''' Opens the subkey for writing, creating it if missing, and writes one value. It returns True
    ''' on success, or False on any error, including an unsupported hive, for which
    ''' GetRegistryBaseKey returns Nothing.
    ''' </summary>
    Public Function SetRegistryKeyValue(ByVal Hive As RegistryHive, ByVal SubKeyName As String, ByVal ValueName As String, ByVal KeyValue As Object, Optional ByVal ValueKind As RegistryValueKind = RegistryValueKind.String) As Boolean
        Dim RegKey As RegistryKey = Nothing
        Try
            ' ReadWriteSubTree is needed because SetValue fails on a key opened read-only.
            RegKey = GetRegistryBaseKey(Hive).OpenSubKey(SubKeyName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            If RegKey Is Nothing Then
                RegKey = GetRegistryBaseKey(Hive).CreateSubKey(SubKeyName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If
            If Not RegKey Is Nothing Then
                RegKey.SetValue(ValueName, KeyValue, ValueKind)
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        Finally
            ' The key is closed in Finally so the handle is released on both the success and the
            ' error path.
            If Not RegKey Is Nothing Then
                RegKey.Close()
                RegKey = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Maps a RegistryHive to the matching Registry root key; hives not listed here return Nothing.
    ''' </summary>
    Friend Function GetRegistryBaseKey(ByVal Hive As RegistryHive) As RegistryKey
        Try
            Dim BaseKey As RegistryKey = Nothing
            Select Case Hive
                Case RegistryHive.ClassesRoot
                    BaseKey = Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    BaseKey = Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    BaseKey = Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    BaseKey = Registry.LocalMachine
                Case RegistryHive.Users
                    BaseKey = Registry.Users
                Case RegistryHive.PerformanceData
                    BaseKey = Registry.PerformanceData
            End Select
            ' An unmatched hive leaves BaseKey as Nothing, and SetRegistryKeyValue then fails
            ' inside its own Try and returns False.
            Return BaseKey
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads a value below HKEY_CURRENT_USER and returns it as text, or KeyValue when the key or
    ''' value is missing or cannot be opened. The log label is fixed whatever value is read.
    ''' </summary>
    Public Function GetRegistryKeyValue(ByVal SubKeyName As String, ByVal ValueName As String, ByVal KeyValue As String) As String
        Try
            Dim tmpString As String = ""
            ' A missing subkey gives Nothing here, GetValue then throws, and the catch returns the
            ' default KeyValue.
            Using rkDokumente As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKeyName, True)
                tmpString = rkDokumente.GetValue(ValueName, KeyValue).ToString
                PublicValues.LogValue("ReadingPaneCompose (inline replies)", tmpString)
                Return tmpString
            End Using
        Catch
            Return KeyValue
        End Try
    End Function
    ''' <summary>
    ''' Writes DisableReadingPaneCompose = 1 under both the normal and the Policies Outlook Message
    ''' keys so replies open in their own window. Failures are only logged, and the setting
    ''' SkipReadingPaneCompose = "true" (any case) skips everything.
    ''' </summary>
    Friend Sub DisableInlineReplies()
        Try
            ' GetM2FRegValue defaults to "false", so the registry writes happen unless the skip
            ' setting is present and true.
            If GetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "SkipReadingPaneCompose", "false", Nothing).ToLower = "true" Then Exit Sub
            PublicValues.LogValue("Reading pane compose key", ReadingPaneComposeKey())
            If SetRegistryKeyValue(RegistryHive.CurrentUser, ReadingPaneComposeKey(), "DisableReadingPaneCompose", 1, RegistryValueKind.DWord) Then
                PublicValues.LogMessage("DisableReadingPaneCompose set to 1 (inline replies = OFF)", CLogger.LogCommandType.StandardLog_Command)
            Else
                PublicValues.LogError("New window for reply/forward mails not set (inline replies = still ON)", "")
            End If
            ' The Policies write may fail without admin-level rights on that branch, so its
            ' failure is logged as a message and not as an error.
            If SetRegistryKeyValue(RegistryHive.CurrentUser, ReadingPaneComposePolicyKey(), "DisableReadingPaneCompose", 1, RegistryValueKind.DWord) Then
                PublicValues.LogMessage("DisableReadingPaneCompose set to 1 via Policies (inline replies = OFF)", CLogger.LogCommandType.StandardLog_Command)
            Else
                PublicValues.LogMessage("! New window for reply/forward mails not set via Policies (inline replies = still ON)", CLogger.LogCommandType.StandardLog_Command)
            End If
        Catch ex As Exception
            PublicValues.LogError("New window for reply/forward mails: " & ex.Message, "x0275 [EF.x0814]")
        End Try
    End Sub
    ''' <summary>
    ''' True only when the value reads exactly "1"; a missing key yields "-1" and so False.
    ''' </summary>
    Friend Function GetReadingPaneCompose() As Boolean
        Return GetRegistryKeyValue(ReadingPaneComposeKey(), "DisableReadingPaneCompose", "-1") = "1"
    End Function
    ''' <summary>
    ''' Builds the per-version key, e.g. OutlookVersion "16" gives
    ''' "Software\Microsoft\Office\16.0\Outlook\Message".
    ''' </summary>
    Private Function ReadingPaneComposeKey() As String
        Return "Software\" & "Microsoft\Office\" & PublicValues.OutlookVersion(False) & ".0\Outlook\Message"
    End Function
    Private Function ReadingPaneComposePolicyKey() As String
        Return "Software\" & "Policies\Microsoft\Office\" & PublicValues.OutlookVersion(False) & ".0\Outlook\Message"
    End Function

    ''' <summary>
    ''' Runs only when OutlookVersion reports "16" and sets HideNewOutlookToggle = 1 under the 16.0
    ''' General options; the result is only logged.
    ''' </summary>
    Friend Sub HideTryNewOutlook()
        'Settings to hide New Outlook
        'Note: user can still reactivate New Outlook 

        If PublicValues.OutlookVersion(False) <> "16" Then Exit Sub
        If SetRegistryKeyValue(RegistryHive.CurrentUser, "Software\Microsoft\Office\16.0\Outlook\Options\General", "HideNewOutlookToggle", 1, RegistryValueKind.DWord) Then
            PublicValues.LogMessage("HideNewOutlookToggle set to 1", CLogger.LogCommandType.StandardLog_Command)
        Else
            PublicValues.LogError("Failed to set HideNewOutlookToggle to 1!", "Hide New Outlook")
        End If
    End Sub
    ''' <summary>
    ''' Entry IDs are compared as exact, case-sensitive strings; the MAPI CompareEntryIDs call is
    ''' used only when that comparison throws, such as when ID1 is Nothing.
    ''' </summary>
    Friend Function MyCompareEntryIDs(ByVal ID1 As String, ByVal ID2 As String) As Boolean
        Try
            Return ID1.Equals(ID2)
        Catch ex As Exception
            LogError(ex.Message, "MyCompareEntryIDs")
            Return FolderManipulation.getMAPI().CompareEntryIDs(ID1, ID2)
        End Try
    End Function
    Friend Sub CreateStore()

    End Sub
    ''' <summary>
    ''' Returns True when the file exists but cannot be opened exclusively for read/write; a missing
    ''' file counts as not in use.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        Try
            FileInUse = False
            If IO.File.Exists(sFile) Then
                Try
                    ' FileShare.None makes the open fail if any other handle is open on the file;
                    ' the stream is closed at once by Using.
                    Using fs As FileStream = New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                        FileInUse = False
                    End Using
                Catch ex As Exception
                    FileInUse = True
                End Try
            End If
        Catch ex As Exception
            LogError(ex.Message, "FileInUse")
            ' Unexpected errors count as "in use", so callers hold back rather than touch the
            ' file.
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Keeps a full message-file path at 240 characters or fewer by cutting characters from the
    ''' part of the file name before the reference marker, then renames the file on disk. It returns
    ''' the new path, or the input unchanged when no shortening applies.
    ''' </summary>
    Friend Function FixMsgFileLength(ByVal MsgFullName As String) As String
        Try
            Dim MsgFilePath As String = MsgFullName.Substring(0, MsgFullName.LastIndexOf("\"))
            Dim MsgFileName As String = Mid(MsgFullName, InStrRev(MsgFullName, "\") + 1)
            ' The reference token comes first, then the alternative open/close and from/to markers
            ' in turn; a position of 0 is treated like "not found", so the next marker is tried.
            Dim RefPos As Integer = MsgFileName.IndexOf(GetRefToken())
            If RefPos <= 0 Then RefPos = MsgFileName.IndexOf(PublicValues.SignOpen(False) & "A" & PublicValues.SignClose(False))
            If RefPos <= 0 Then RefPos = MsgFileName.IndexOf(PublicValues.SignOpen(True) & "A" & PublicValues.SignClose(True))
            If RefPos <= 0 Then RefPos = MsgFileName.IndexOf(PublicValues.SignOpen(False) & PublicValues.SignFrom(False))
            If RefPos <= 0 Then RefPos = MsgFileName.IndexOf(PublicValues.SignOpen(False) & PublicValues.SignFrom(True))
            If RefPos <= 0 Then RefPos = MsgFileName.IndexOf(PublicValues.SignOpen(False) & PublicValues.SignTo(False))
            If RefPos <= 0 Then RefPos = MsgFileName.IndexOf(PublicValues.SignOpen(False) & PublicValues.SignTo(True))
            ' Shortening only happens when a marker was found and the full path is over 240
            ' characters.
            If RefPos > 0 AndAlso MsgFullName.Length > 240 Then
                ' There must be more characters before the marker than the excess, e.g. length 250
                ' gives an excess of 10, and RefPos must be above 10.
                If RefPos > (MsgFullName.Length - 240) Then
                    'Shorten the subject part in front of the reference
                    If MsgFileName.Substring(0, RefPos).EndsWith(" ") Then
                        ' With a space before the marker, one extra character is cut and the space
                        ' put back. Example: excess 10 and RefPos 50 keep 39 characters plus " ",
                        ' so the 50-character prefix becomes 40 and the path ends at 240.
                        MsgFileName = MsgFileName.Substring(0, RefPos - (MsgFullName.Length - 240) - 1) & " " & MsgFileName.Substring(RefPos)
                    Else
                        MsgFileName = MsgFileName.Substring(0, RefPos - (MsgFullName.Length - 240)) & MsgFileName.Substring(RefPos)
                    End If
                    Try
                        If IO.File.Exists(MsgFullName) Then
                            ' The rename is attempted only if the original file exists, and a
                            ' failed move is logged without stopping the method.
                            IO.File.Move(MsgFullName, GoodPath(MsgFilePath) & MsgFileName)
                        End If
                    Catch ex As Exception
                        LogError(ex.Message, "Rename failed. File=" & MsgFullName)
                    End Try
                    ' The shortened path is returned whether or not the rename took place.
                    MsgFullName = GoodPath(MsgFilePath) & MsgFileName
                End If
            End If
            Return MsgFullName
        Catch ex As System.Exception
            LogError(ex.Message, "FixMsgFileLength")
            Return MsgFullName
        End Try
    End Function
    ''' <summary>
    ''' Unless the RegistryChanges setting is "false", writes DisableReadingPaneCompose = 1 and adds
    ''' two add-in ProgIDs to Outlook's Resiliency DoNotDisableAddinList under HKEY_CURRENT_USER;
    ''' that list keeps Outlook from auto-disabling the listed add-ins.
    ''' </summary>
    Friend Sub SetResiliencyEtc()
        Try

            If GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "RegistryChanges", "true").ToLower() = "false" Then
                Exit Sub
            End If

            'Disable Inline replies (needed for Inspector to location Reply-sections)
            modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, "SOFTWARE\Microsoft\Office\" & PublicValues.GetOLVersion4Reg & "\Outlook\Message", "DisableReadingPaneCompose", 1, RegistryValueKind.DWord)

            'Make sure MailToFile is not disabled by Outlook
            modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, "SOFTWARE\Microsoft\Office\" & PublicValues.GetOLVersion4Reg & "\Outlook\Resiliency\DoNotDisableAddinList", "MailToFile.Connect", 1, RegistryValueKind.DWord)
            modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, "SOFTWARE\Microsoft\Office\" & PublicValues.GetOLVersion4Reg & "\Outlook\Resiliency\DoNotDisableAddinList", "MailToFileManager.Connect", 1, RegistryValueKind.DWord)
        Catch ex As System.Exception
            LogError(ex.Message, "SetResiliencyEtc")
        End Try
    End Sub
    ''' <summary>
    ''' Creates a favourite in scPath named scName. An "https" target becomes a UTF-16 text file
    ''' with the .SPLink extension holding the URL; any other target becomes a Windows .lnk
    ''' shortcut. Returns True on success.
    ''' </summary>
    Friend Function MakeShortcut(ByVal scPath As String, ByVal scName As String, ByVal scTarget As String, Optional IsFolder As Boolean = False) As Boolean
        Try
            PublicValues.LogMethod("MakeShortcut", True)

            LogValue("scPath", scPath)
            LogValue("scName", scName)
            LogValue("scTarget", scTarget)
            LogValue("IsFolder", IsFolder.ToString())

            ' Characters above code 255 in the name become "_", so the created file name may
            ' differ from scName.
            scName = ClearUnicodeChars(scName)

            ' scPath is joined without a separator, so it must already end with "\".
            Dim linkfile As String = scPath & scName
            ' The check is case-sensitive, so only targets starting with lower-case "https" become
            ' link text files.
            If scTarget.StartsWith("https") Then
                'This makes it a Sharepoint shortcut file, which is just a textfile.
                Try
                    linkfile &= ".SPLink"
                    If File.Exists(linkfile) Then File.Delete(linkfile)
                    ' An existing file was deleted just above, and the False append flag
                    ' overwrites any leftover, so the file holds only the URL; ReadSPShortcut
                    ' later reads it as its first line.
                    Using LinkStream As StreamWriter = New StreamWriter(linkfile, False, System.Text.Encoding.Unicode)
                        LinkStream.Write(scTarget)
                    End Using
                    Return True
                Catch ex As Exception
                    LogError(ex.Message, "Create https shortcut")
                    Return False
                End Try
            Else
                ' Non-https targets go through the WScript Shortcut object below, with the target
                ' path also stripped of characters above 255.
                linkfile &= ".lnk"
            End If
            ' Create new shortcut object on wscript.shell
            Dim link As IWshRuntimeLibrary.IWshShortcut = CType(New IWshRuntimeLibrary.WshShell().CreateShortcut(linkfile), IWshRuntimeLibrary.IWshShortcut)

            ' Configure shortcut properties
            scTarget = ClearUnicodeChars(scTarget)
            ' GoodPath gives the target a trailing separator, e.g. "D:\Arch" becomes "D:\Arch\".
            link.TargetPath = GoodPath(scTarget)
            LogValue("myLink.TargetPath", link.TargetPath)
            link.Save()

            Try
                LogValue("Link file", linkfile)
                LogValue("Link file exists", File.Exists(linkfile).ToString())
            Catch
                'ignore
            End Try

            MakeShortcut = True
        Catch ex As Exception
            LogError(ex.Message, "")
            MakeShortcut = False
        Finally
            ' Runs on every exit path, including the early Return statements in the SharePoint
            ' branch, so method entry and exit logging stay paired.
            PublicValues.LogMethod("MakeShortcut", False)
        End Try
    End Function
    ''' <summary>
    ''' Replaces every UTF-16 code unit above 255 with "_", e.g. "Zoë€" becomes "Zoë_" because ë is
    ''' 235 and € is above 255; a surrogate pair becomes two underscores.
    ''' </summary>
    Friend Function ClearUnicodeChars(ByVal sInput As String) As String
        Try
            Dim result As String = ""
            For i As Integer = 0 To sInput.Length - 1
                'Characters with codes > 255 are replaced by "_"

                If AscW(sInput.Substring(i, 1)) > 255 Then
                    result &= "_"
                Else
                    result &= sInput.Substring(i, 1)
                End If
            Next
            Return result

        Catch ex As Exception
            LogError(ex.Message, "ClearUnicodeChars")
            Return sInput
        End Try
    End Function
    ''' <summary>
    ''' Only a leading "https" selects "/"; unlike GoodPath, a "//" prefix still yields "\".
    ''' </summary>
    Friend Function GetSlashChar(ByVal FolderPath As String) As String
        Try
            If FolderPath.StartsWith("https") Then
                Return "/"
            Else
                Return "\"
            End If
        Catch ex As Exception
            LogError(ex.Message, "GetSlashChar")
            Return "\"
        End Try
    End Function

    ''' <summary>
    ''' Reads a whole file into a byte array, with the size taken from FileInfo.Length; returns
    ''' Nothing on any error such as a missing or locked file.
    ''' </summary>
    Friend Function FileToByteArray(ByVal _FileName As String) As Byte()
        Dim _Buffer() As Byte = Nothing

        Try
            ' Open file for reading
            Using _FileStream As New System.IO.FileStream(_FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)

            ' attach filestream to binary reader
            Dim _BinaryReader As New IO.BinaryReader(_FileStream)

            ' get total byte length of the file
            Dim _TotalBytes As Long = New System.IO.FileInfo(_FileName).Length

            ' read entire file into buffer
            _Buffer = _BinaryReader.ReadBytes(Fix(_TotalBytes))

            ' close file reader
            _FileStream.Close()
            _FileStream.Dispose()
            _BinaryReader.Close()
            End Using

        Catch _Exception As Exception
            ' Error
            LogError(_Exception.Message, "FileToByteArray")
            ' The length is a Long but ReadBytes takes an Integer, so a file too large for Integer
            ' fails in the conversion and ends here too.
            Return Nothing
        End Try

        ' return
        Return _Buffer
    End Function
#End Region

    'MAIL ITEM STUFF
#Region "Mailitem routines"
    ''' <summary>
    ''' -1 means not chosen yet; the first positive value chosen is kept for the rest of the
    ''' session.
    ''' </summary>
    Private m_DemoTime As Integer = -1
    ''' <summary>
    ''' Returns a random whole number from 1 to 5, picked once and then reused.
    ''' </summary>
    Friend Function GetDemoTime() As Integer
        Try
            If m_DemoTime > 0 Then Return m_DemoTime
            Randomize()
            ' Rnd is in [0,1), so 5*Rnd+1 is in [1,6) and Int gives 1, 2, 3, 4 or 5.
            m_DemoTime = CInt(Int((5 * Rnd()) + 1))
            Return m_DemoTime
        Catch ex As Exception
            LogError(ex.Message, "GetDemoTime")
            Return 5
        End Try
    End Function
    ''' <summary>
    ''' Reference marker looked for by FixMsgFileLength, taken from the RefToken setting with " Ref
    ''' " as default.
    ''' </summary>
    Friend Function GetRefToken() As String
        Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "RefToken", " Ref ")
    End Function

#End Region

    ''' <summary>
    ''' Filter used by LoadFavorites: Lnk keeps only .lnk files, SPLink only .splink files, Both
    ''' keeps either.
    ''' </summary>
    Friend Enum FavType
        FavTypeBoth = 0
        FavTypeLnk = 1
        FavTypeSPLink = 2
    End Enum
    Friend Enum OwnerType
        OTExplorer = 0
        OTInspector = 1
    End Enum
    ''' <summary>
    ''' Value type holding an owner window handle, a WordEdit flag and whether the owner is an
    ''' explorer or an inspector.
    ''' </summary>
    Public Structure OwnerScreen
        Friend OwnrHandle As Long
        Friend WordEdit As Boolean
        Private m_OwnrType As OwnerType
        Friend Property OwnrType As OwnerType
            Get
                Return m_OwnrType
            End Get
            Set(value As OwnerType)
                m_OwnrType = value
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Fills the combo box with favourite names, i.e. file names without extension, from FavsFolder
    ''' and then from pAdditionalShortcuts. It keeps only shortcuts whose target resolves, sorts
    ''' them and returns the same list, or Nothing on a bad folder or error.
    ''' </summary>
    Friend Function LoadFavorites(ByVal cbo As ComboBox, ByVal FavsFolder As String, Optional ByVal AddEmptyItem As Boolean = False, Optional ByVal FavouriteKind As FavType = FavType.FavTypeBoth) As List(Of String)
        ' Progress trail for the error log: "a" at start, one "f" per file seen and one "g" per
        ' item added, showing how far the method got before failing.
        Dim ph As String = "a"
        Try
            With cbo
                .Items.Clear()
                If AddEmptyItem Then .Items.Add("")
            End With
            ' The combo box is already cleared at this point, so an empty or missing folder leaves
            ' it empty except for the optional blank item.
            If FavsFolder = "" Then Return Nothing
            If Not My.Computer.FileSystem.DirectoryExists(FavsFolder) Then Return Nothing
            Dim FavList As New List(Of String)
            Dim NewFav As String = ""
            Dim FullName As String = ""
            For Each FileItem As String In Directory.EnumerateFiles(FavsFolder, "*.*", SearchOption.TopDirectoryOnly)
                ph &= "f"
                NewFav = Path.GetFileName(FileItem)
                ' Extensions are compared in lower case, so ".SPLink" files written by
                ' MakeShortcut are accepted.
                If (NewFav.ToLower.EndsWith(".splink") Or
                    NewFav.ToLower.EndsWith(".lnk")) Then

                    ' The two negated tests leave FavTypeBoth passing both kinds, while FavTypeLnk
                    ' drops .splink files and FavTypeSPLink drops .lnk files.
                    If Not (FavouriteKind = FavType.FavTypeLnk And Not NewFav.ToLower.EndsWith(".lnk")) _
                    AndAlso Not (FavouriteKind = FavType.FavTypeSPLink And Not NewFav.ToLower.EndsWith(".splink")) Then

                        If NewFav.ToLower.EndsWith(".splink") Then
                            FullName = ReadSPShortcut(FileItem)
                        Else
                            FullName = ResolveShortcutFolder(FileItem)
                        End If

                        If FullName <> "" Then
                            If NewFav.ToLower.EndsWith(".splink") Then
                                NewFav = NewFav.Substring(0, NewFav.Length - ".splink".Length)
                            End If
                            If NewFav.ToLower.EndsWith(".lnk") Then
                                NewFav = NewFav.Substring(0, NewFav.Length - ".lnk".Length)
                            End If
                            ' Contains is case-sensitive, so a name already taken from the first
                            ' folder is not added again, but "clients" and "Clients" would both
                            ' appear.
                            If Not FavList.Contains(NewFav) Then FavList.Add(NewFav)
                        End If
                    End If
                End If
            Next
            ' The parameter is reused for the second folder, so an error logged after this point
            ' shows the additional shortcuts folder.
            FavsFolder = PublicValues.pAdditionalShortcuts
            If FavsFolder <> "" AndAlso My.Computer.FileSystem.DirectoryExists(FavsFolder) Then

                For Each FileItem As String In Directory.EnumerateFiles(FavsFolder, "*.*", SearchOption.TopDirectoryOnly)
                    ph &= "f"
                    NewFav = Path.GetFileName(FileItem)

                    If (NewFav.ToLower.EndsWith(".splink") Or
                        NewFav.ToLower.EndsWith(".lnk")) Then

                        If Not (FavouriteKind = FavType.FavTypeLnk And Not NewFav.ToLower.EndsWith(".lnk")) _
                        AndAlso Not (FavouriteKind = FavType.FavTypeSPLink And Not NewFav.ToLower.EndsWith(".splink")) Then

                            If NewFav.ToLower.EndsWith(".splink") Then
                                FullName = ReadSPShortcut(FileItem)
                            Else
                                FullName = ResolveShortcutFolder(FileItem)
                            End If

                            If FullName <> "" Then
                                If NewFav.ToLower.EndsWith(".splink") Then
                                    NewFav = NewFav.Substring(0, NewFav.Length - ".splink".Length)
                                End If
                                If NewFav.ToLower.EndsWith(".lnk") Then
                                    NewFav = NewFav.Substring(0, NewFav.Length - ".lnk".Length)
                                End If
                                If Not FavList.Contains(NewFav) Then FavList.Add(NewFav)
                            End If
                        End If
                    End If
                Next
            End If

            ' Default string sort, so the combo order does not depend on the folder order.
            FavList.Sort()
            Dim result As New List(Of String)
            With cbo
                For Each FavItem As String In FavList
                    ph &= "g"
                    .Items.Add(FavItem)
                    result.Add(FavItem)
                Next
                ' With an empty first item the combo text is reset so no favourite appears
                ' selected.
                If AddEmptyItem Then .Text = ""
            End With
            Return result

        Catch ex As Exception
            ' The message appears twice in the log entry, once as the message and once inside the
            ' context text with the progress trail.
            LogError(ex.Message, "LoadFavorites: (" & ph & ") " & ex.Message & " (Folder=" & FavsFolder & ")")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns a favourite name plus up to two subfolders into a full folder path ending in a
    ''' separator. Lookup order is RootDir .lnk, RootDir .SPLink, additional .lnk, then additional
    ''' .SPLink. Returns "" when nothing matches.
    ''' </summary>
    Friend Function GetFavoritePath(ByVal RootDir As String, ByVal FavoriteName As String, ByVal Sub1Path As String, ByVal Sub2Path As String, Optional RereadFavs As Boolean = False) As String
        Try
            If FavoriteName = "" Then Return ""
            Dim sPath As String = ""
            ' Example: RootDir "D:\Favs" and favourite "Clients" whose .lnk targets
            ' "\\srv\Clients", with Sub1Path "Acme", gives "\\srv\Clients\Acme\".
            sPath = GoodPath(RootDir) & FavoriteName & ".lnk"
            If File.Exists(sPath) Then
                'We have a folder shortcut (Windows Environment)
                sPath = GoodPath(ResolveShortcutFolder(sPath))
                ' An unresolved shortcut gives "" and that is returned; Sub2Path is only used when
                ' Sub1Path is given.
                If sPath <> "" Then
                    If Sub1Path <> "" Then
                        sPath &= GoodPath(Sub1Path)
                        If Sub2Path <> "" Then sPath &= GoodPath(Sub2Path)
                    End If
                End If
                Return sPath
            End If

            ' For SharePoint the parts are joined with "/" and each gets a trailing "/".
            sPath = GoodPath(RootDir) & FavoriteName & ".SPLink"
            If File.Exists(sPath) Then
                'We have a Sharepoint shortcut

                If RereadFavs Then
                    ' A reread clears the shared SharePoint fields and refills them from the link
                    ' file; without a reread, the path cached by the last reread is used, even if
                    ' it came from another favourite.
                    m_SPUrl = ""
                    m_SPListname = ""
                    m_SPFolders = ""
                    sPath = GoodPath(ReadSPShortcut(sPath, m_SPUrl, m_SPListname, m_SPFolders), True, "/")
                    m_FavPath = sPath
                Else
                    ' The caller must have made an earlier call with RereadFavs True for this
                    ' favourite; otherwise m_FavPath may be "" or stale.
                    sPath = m_FavPath
                End If

                If sPath <> "" Then
                    If Sub1Path <> "" Then
                        sPath &= GoodPath(Sub1Path, True, "/")
                        If Sub2Path <> "" Then sPath &= GoodPath(Sub2Path, True, "/")
                    End If
                End If
                Return sPath

            End If
            ' The additional shortcuts folder is checked only when the favourite is not found in
            ' RootDir, following the same .lnk-then-.SPLink order.
            Dim SPDir As String = PublicValues.pAdditionalShortcuts
            If SPDir <> "" AndAlso My.Computer.FileSystem.DirectoryExists(SPDir) Then
                sPath = GoodPath(SPDir) & FavoriteName & ".lnk"
                If File.Exists(sPath) Then
                    'We have an root shortcut but not pSharepoint
                    sPath = GoodPath(ResolveShortcutFolder(sPath))
                    If sPath <> "" Then
                        If Sub1Path <> "" Then
                            sPath &= GoodPath(Sub1Path)
                            If Sub2Path <> "" Then sPath &= GoodPath(Sub2Path)
                        End If
                    End If
                    Return sPath
                End If

                sPath = GoodPath(SPDir) & FavoriteName & ".SPLink"
                If File.Exists(sPath) Then
                    'We have a new root shortcut but not pSharepoint

                    If RereadFavs Then
                        m_SPUrl = ""
                        m_SPListname = ""
                        m_SPFolders = ""
                        sPath = GoodPath(ReadSPShortcut(sPath, m_SPUrl, m_SPListname, m_SPFolders), True, "/")
                        m_FavPath = sPath
                    Else
                        sPath = m_FavPath
                    End If

                    If sPath <> "" Then
                        If Sub1Path <> "" Then
                            sPath &= GoodPath(Sub1Path, True, "/")
                            If Sub2Path <> "" Then sPath &= GoodPath(Sub2Path, True, "/")
                        End If
                    End If
                    Return sPath
                End If
            End If

            Return ""
        Catch ex As Exception
            LogError(ex.Message, "GetFavoritePath")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Shared stopwatch created on first use by InspectorStopwatch; the item-send and phase-2
    ''' stopwatches below follow the same lazy pattern.
    ''' </summary>
    Private m_InspectorStopwatch As StopWatch = Nothing
    Friend Function InspectorStopwatch() As StopWatch
        Try
            If m_InspectorStopwatch Is Nothing Then m_InspectorStopwatch = New StopWatch
            Return m_InspectorStopwatch
        Catch ex As Exception
            LogError(ex.Message, "InspectorStopwatch")
            Return Nothing
        End Try
    End Function
    Private m_ItemSendStopwatch As StopWatch = Nothing
    Friend Function ItemSendStopwatch() As StopWatch
        Try
            If m_ItemSendStopwatch Is Nothing Then m_ItemSendStopwatch = New StopWatch
            Return m_ItemSendStopwatch
        Catch ex As Exception
            LogError(ex.Message, "ItemSendStopwatch")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Millisecond timer based on Environment.TickCount; StartTimer must be called first, otherwise
    ''' Elapsed measures from a start of 0.
    ''' </summary>
    Friend Class StopWatch
        Private m_lngStart As Integer
        Public Sub StartTimer()
            m_lngStart = Environment.TickCount
        End Sub
        ''' <summary>
        ''' Difference of two tick counts, e.g. started at 1000 and read at 3500 gives 2500 ms.
        ''' </summary>
        Public Function Elapsed() As Long
            Return CLng(System.Environment.TickCount - m_lngStart)
        End Function
    End Class
    Private m_Phase2TimeStopwatch As StopWatch = Nothing
    Friend Function Phase2TimeStopwatch() As StopWatch
        Try
            If m_Phase2TimeStopwatch Is Nothing Then m_Phase2TimeStopwatch = New StopWatch
            Return m_Phase2TimeStopwatch
        Catch ex As Exception
            LogError(ex.Message, "Phase2TimeStopwatch")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expands the first %NAME% environment variable in a path, e.g. "%APPDATA%\Favs" becomes the
    ''' APPDATA value followed by "\Favs". Only the first pair of percent signs is handled.
    ''' </summary>
    Friend Function ResolvePath(ByVal sPath As String) As String
        Try
            If Not sPath.Contains("%") Then Return sPath
            Dim sPrefix As String = ""
            Dim sMiddle As String = ""
            Dim sSuffix As String = ""
            ' sPrefix gets the text before the first "%" and sSuffix everything after it; a
            ' missing closing "%" returns the input unchanged.
            Dim iStart As Integer = sPath.IndexOf("%")
            If iStart < 0 Then Return sPath
            sPrefix = sPath.Substring(0, iStart)
            sSuffix = sPath.Substring(iStart + 1)
            Dim iEnd As Integer = sSuffix.IndexOf("%")
            If iEnd < 0 Then Return sPath
            ' sMiddle is the text after the closing "%", and sSuffix is cut down to the variable
            ' name between the two signs.
            sMiddle = sSuffix.Substring(iEnd + 1)
            sSuffix = sSuffix.Substring(0, iEnd)
            sSuffix = System.Environment.GetEnvironmentVariable(sSuffix)
            ' An unset variable returns Nothing, which VB treats as equal to "", so the original
            ' path is returned unchanged.
            If sSuffix = "" Then Return sPath
            Return sPrefix & sSuffix & sMiddle
        Catch ex As System.Exception
            LogError(ex.Message, "ResolvePath")
            Return sPath
        End Try
    End Function
End Module
