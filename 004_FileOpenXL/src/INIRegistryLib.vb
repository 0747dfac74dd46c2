' Reads program settings from per-user registry keys, falls back to INI files, and uses them to
' fill the folder, recent-folder and shortcut lists of toolbar combo boxes. GetRegINIValue is the
' central reader. GetSubKey turns a RegType into an HKCU subkey, and when that key gives an empty
' value, GetINIValue reads the matching section of an INI file. Several results are cached in
' module fields or Static locals (OldDir, m_UserPath, m_MyDocspath), so later calls return the
' first answer unless a flag asks for a fresh lookup. pSpecialLogDir is filled by a GetRegINIValue
' call when the module is first used, and UserM2FPath depends on it.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices

Module INIRegistryLib
  ''' <summary>
  ''' Each value selects one HKCU subkey in GetSubKey. Only the four non-policy values also map to
  ''' an INI file and section in GetINIValue; the policy values have no INI fallback there and get
  ''' the default.
  ''' </summary>
  Friend Enum RegType
    MailToFile_SETTINGS = 0
    MailToFile_USER_SETTINGS = 1
    FileOpen_SETTINGS = 2
    FileOpen_USER_SETTINGS = 3
    MailToFile_Policy_SETTINGS = 4
    MailToFile_Policy_USER_SETTINGS = 5
  End Enum


#Region "INI/Registry value functions"
  ''' <summary>
  ''' Bracket and arrow characters used around names; they stay Nothing until LoadRegValues has run.
  ''' </summary>
  Friend SignFrom, SignTo, SignOpen, SignClose As String
  ''' <summary>
  ''' Set when the module is first accessed, from LogFolder in the MailToFile SETTINGS key or INI;
  ''' UserM2FPath prefers this folder when it exists.
  ''' </summary>
  Public pSpecialLogDir As String = GetRegINIValue(RegType.MailToFile_SETTINGS, "LogFolder")
  ''' <summary>
  ''' Registry first, INI second, DefaultValue on any exception. GetPolicyValue replaces whatever
  ''' RegKey was passed with the policy SETTINGS key, so FileOpen_USER_SETTINGS with GetPolicyValue
  ''' True still reads Software\Policies\MailToFile\SETTINGS, and for that key the INI step returns
  ''' DefaultValue.
  ''' </summary>
  Friend Function GetRegINIValue(RegKey As RegType, KeyName As String, Optional DefaultValue As String = "", Optional GetPolicyValue As Boolean = False) As String
    Try
      If GetPolicyValue Then RegKey = RegType.MailToFile_Policy_SETTINGS
      'Read a value from the registry or ini file for KeyName. If not exists then use defaultvalue
      Dim s As String = GetRegValue(RegKey, KeyName, "")
      ' GetRegValue is given an empty default, so the INI file is read whenever the registry has
      ' no value or the registry value is an empty string.
      If s <> "" Then
        ' A registry value identical to the default triggers DelRegKey, but the value is still
        ' returned: with default "«" and registry "«", the result is "«".
        If s = DefaultValue Then DelRegKey(RegKey, KeyName)
        Return s
      End If
      Return GetINIValue(RegKey, KeyName, DefaultValue)
    Catch ex As Exception
      Logger.Error_("GetRegINIValue", ex.Message)
      Return DefaultValue
    End Try
  End Function

  ''' <summary>
  ''' Opens the HKCU subkey read-only and returns DefaultValue when the key or value is missing.
  ''' Non-string values come back through ToString, so a DWORD 5 gives "5". On an exception the
  ''' error is logged and s, which still holds DefaultValue, is returned; Finally closes the key on
  ''' every path, early returns included.
  ''' </summary>
  Private Function GetRegValue(RegKey As RegType, KeyName As String, Optional DefaultValue As String = "") As String
    'Returns the Setting value from the Keyname in the Registerrecord REGKey
    Dim KDR As RegistryKey = Nothing
    Dim s As String = DefaultValue
    Try
      KDR = Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey), RegistryKeyPermissionCheck.ReadSubTree)
      If KDR Is Nothing Then
        Return DefaultValue
      Else
        Dim Value As Object = KDR.GetValue(KeyName)
        If Value Is Nothing Then
          Return DefaultValue
        End If
        Return Value.ToString()
      End If
    Catch ex As Exception
      Logger.Error_("GetRegValue", ex.Message)
    Finally
      If Not KDR Is Nothing Then
        KDR.Close()
        KDR = Nothing
      End If
    End Try
    Return s
  End Function
  ''' <summary>
  ''' Empty string when the policy key or value is absent or reading fails.
  ''' </summary>
  Friend Function GetPolicyRegValue(KeyName As String) As String
    Try
      Return GetRegValue(RegType.MailToFile_Policy_SETTINGS, KeyName, "")
    Catch ex As Exception
      Logger.Error_("GetPolicyRegValue", ex.Message)
      Return ""
    End Try
  End Function
  ''' <summary>
  ''' Reads the Explorer policy value NoDrives for the current user; returns 0 when the key is
  ''' missing or on any error, including a value CInt cannot convert.
  ''' </summary>
  Friend Function GetNoDrives() As Integer
    Try
      Using MyKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer")
        If MyKey Is Nothing Then
          Return 0
        End If
        Return CInt(MyKey.GetValue("NoDrives", 0))
      End Using
    Catch ex As Exception
      Return 0
    End Try
  End Function
  ''' <summary>
  ''' Same pattern as GetRegValue, but reads the .DEFAULT profile under HKEY_USERS rather than the
  ''' current user's hive.
  ''' </summary>
  Friend Function GetUsersLangValue(KeyName As String, Optional DefaultValue As String = "") As String
    Dim KDR As RegistryKey = Nothing
    Dim s As String = DefaultValue
    Try
      KDR = Registry.Users.OpenSubKey(".DEFAULT\\Software\\MailToFile", RegistryKeyPermissionCheck.ReadSubTree)
      If KDR Is Nothing Then
        Return DefaultValue
      Else
        Dim Value As Object = KDR.GetValue(KeyName)
        If Value Is Nothing Then
          Return DefaultValue
        End If
        Return Value.ToString()
      End If
    Catch ex As Exception
      Logger.Error_("GetUsersLangValue", ex.Message)
    Finally
      If Not KDR Is Nothing Then
        KDR.Close()
        KDR = Nothing
      End If
    End Try
    Return s
  End Function
  ''' <summary>
  ''' Creates the subkey when it does not exist yet. Failures are only logged, so callers cannot
  ''' tell whether the write happened.
  ''' </summary>
  Friend Sub SetValue(RegKey As RegType, KeyName As String, KeyValue As String)
    'Set the Setting value from the Keyname in the USER Registerrecord
    Dim KDR As RegistryKey = Nothing
    Try
      KDR = Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey), RegistryKeyPermissionCheck.ReadWriteSubTree)
      If KDR Is Nothing Then
        KDR = Registry.CurrentUser.CreateSubKey(GetSubKey(RegKey), RegistryKeyPermissionCheck.ReadWriteSubTree)
      End If
      If Not KDR Is Nothing Then
        KDR.SetValue(KeyName, KeyValue)
      End If
    Catch ex As Exception
      Logger.Error_("SetValue", ex.Message)
    Finally
      If Not KDR Is Nothing Then
        KDR.Close()
        KDR = Nothing
      End If
    End Try
  End Sub
  ''' <summary>
  ''' Any exception is swallowed without logging, so a failed delete is invisible to GetRegINIValue.
  ''' </summary>
  Private Sub DelRegKey(RegKey As RegType, KeyName As String)
    Dim KDR As RegistryKey = Nothing
    Try
      KDR = Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey) & KeyName, RegistryKeyPermissionCheck.ReadWriteSubTree)
      If Not KDR Is Nothing Then
        KDR.DeleteSubKey(GetSubKey(RegKey) & KeyName)
      End If
    Catch ex As Exception
    Finally
      If Not KDR Is Nothing Then
        KDR.Close()
        KDR = Nothing
      End If
    End Try
  End Sub
  ''' <summary>
  ''' Walks each subkey of HKCU\Software\Microsoft\Office in GetSubKeyNames order and returns the
  ''' first non-empty word\options DOC-PATH. Returns "" when the Office key is missing (Exit Try
  ''' skips to Finally), when no version has the value, or on error.
  ''' </summary>
  Private Function WordDocPath() As String
    Dim u As RegistryKey = Nothing
    Dim u1 As RegistryKey = Nothing
    Try
      u = Registry.CurrentUser
      u1 = u.OpenSubKey("Software\Microsoft\Office", RegistryKeyPermissionCheck.ReadWriteSubTree)
      If u1 Is Nothing Then
        Exit Try
      End If
      For Each s As String In u1.GetSubKeyNames
        Dim u2 As RegistryKey = Nothing
        u2 = u1.OpenSubKey(s & "\word\options")
        If Not u2 Is Nothing Then
          ' CStr of a missing value yields Nothing, hence the Nothing test before comparing with
          ' "".
          Dim wordpad As String = CStr(u2.GetValue("DOC-PATH"))
          If Not wordpad Is Nothing AndAlso wordpad <> "" Then
            u2.Close()
            u2 = Nothing
            Return wordpad.ToString
          End If
        End If
      Next
    Catch ex As Exception
    Finally
      If Not u1 Is Nothing Then
        u1.Close()
        u1 = Nothing
      End If
      If Not u Is Nothing Then
        u.Close()
        u = Nothing
      End If
    End Try
    Return ""
  End Function
  ''' <summary>
  ''' Maps RegType to a folder, file name and section. Example: MailToFile_USER_SETTINGS with
  ''' "TekenVan" reads [USER_SETTINGS] TekenVan from Documents\MailToFile_App\mailtofile.ini when
  ''' that file exists, otherwise from Program Files\MailToFile\dll\mailtofile.ini. FileOpen types
  ''' read FileOpen.ini beside the running assembly.
  ''' </summary>
  Private Function GetINIValue(RegKey As RegType, KeyName As String, Optional DefaultValue As String = "") As String
    'Returns the Setting value from KeyName
    Dim BaseFolder As String
    Dim IniFile As String
    Dim Region As String
    Dim s As String = ""
    'Fileopen app
    If RegKey = RegType.FileOpen_SETTINGS Or RegKey = RegType.FileOpen_USER_SETTINGS Then
      BaseFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) ' executable path itself
      IniFile = "FileOpen"
      If RegKey = RegType.FileOpen_SETTINGS Then
        Region = "SETTINGS"
      Else
        Region = "USER_SETTINGS"
      End If
      'MailToFile dll
    ElseIf RegKey = RegType.MailToFile_SETTINGS Or RegKey = RegType.MailToFile_USER_SETTINGS Then
      Dim Dirs As New List(Of String)
      ' Order matters: GetINIFileLocation takes the first folder holding the file, so a Documents
      ' copy wins over the Program Files copy.
      Dirs.Add(Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), True) & "MailToFile_App\")
      Dirs.Add(Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), True) & "MailToFile\dll\")
      IniFile = "mailtofile"
      BaseFolder = GetINIFileLocation(Dirs, IniFile)
      If RegKey = RegType.MailToFile_SETTINGS Then
        Region = "SETTINGS"
      Else
        Region = "USER_SETTINGS"
      End If
      'unknown app type
    Else
      Return DefaultValue
    End If

    ' No candidate folder contained mailtofile.ini.
    If BaseFolder = "" Then
      Return DefaultValue
    End If
    Dim ini As New INIReader(Library.GetDir(BaseFolder, True) & IniFile & ".ini")
    ' An unreadable INI gives DefaultValue, the same result as a missing key.
    If ini.Read Then
      s = ini.GetKeyValue(Region, KeyName, DefaultValue).ToString
    Else
      s = DefaultValue
    End If
    ini = Nothing
    Return s
  End Function
  ''' <summary>
  ''' Returns the first folder that exists and contains IniFileName.ini, or "". Folder names are
  ''' concatenated directly with the file name, so each must end with a separator. GetINIValue calls
  ''' this without Reread, which defaults to True, so the Static cache is cleared and the folders
  ''' are rechecked on every call.
  ''' </summary>
  Private Function GetINIFileLocation(Folders As List(Of String), IniFileName As String, Optional Reread As Boolean = True) As String
    'dont use the Logger in this function, because the GetINIFileLocation is needed for the logfolder!
    'IniFileName is zonder ".ini", Locations hebben \ op eind
    Static sLastLocation As String = ""
    If Reread Then
      sLastLocation = ""
    ElseIf sLastLocation <> "" AndAlso FileIO.FileSystem.DirectoryExists(sLastLocation) Then
      Return sLastLocation
    End If
    For ii As Integer = 0 To Folders.Count - 1
      If FileIO.FileSystem.DirectoryExists(Folders.Item(ii)) Then
        If FileIO.FileSystem.FileExists(Folders.Item(ii) & IniFileName & ".ini") Then
          sLastLocation = Folders.Item(ii)
          Return sLastLocation
        End If
      End If
    Next
    ' Clearing the cache here keeps a later Reread=False call from returning a folder that no
    ' longer qualifies.
    sLastLocation = ""
    Return sLastLocation
  End Function

  ''' <summary>
  ''' A value outside the six cases returns "".
  ''' </summary>
  Private Function GetSubKey(RType As RegType) As String
    Select Case RType
      Case RegType.MailToFile_SETTINGS
        Return "Software\\MailToFile\\SETTINGS"
      Case RegType.MailToFile_USER_SETTINGS
        Return "Software\\MailToFile\\USER_SETTINGS"
      Case RegType.MailToFile_Policy_SETTINGS
        Return "Software\\Policies\\MailToFile\\SETTINGS"
      Case RegType.MailToFile_Policy_USER_SETTINGS
        Return "Software\\Policies\\MailToFile\\USER_SETTINGS"
      Case RegType.FileOpen_SETTINGS
        Return "Software\\FileOpen\\SETTINGS"
      Case RegType.FileOpen_USER_SETTINGS
        Return "Software\\FileOpen\\USER_SETTINGS"
    End Select
    Return ""
  End Function

#End Region

#Region "Registry settings"
  ''' <summary>
  ''' Accepts 1 to 3 only. Lookup order: DefaultDirectoryN in the policy key, then in the normal key
  ''' (registry, then INI), then Library.ResolvePath. If still empty, a Dutch-named key is read with
  ''' GetPolicyValue True, so only the policy key is consulted. Example: DefDirNr 2 with nothing set
  ''' ends up reading policy "Correspondentiefolder".
  ''' </summary>
  Private Function RegINIDefaultDirectory(DefDirNr As Integer) As String
    '1 dirs= Klantenfolder, 2= corrfolder, 3=anderefolder
    If DefDirNr > 3 OrElse DefDirNr < 1 Then Return ""
    Try
      Dim SName As String = "DefaultDirectory" & DefDirNr.ToString
      Dim s As String = GetRegINIValue(RegType.MailToFile_SETTINGS, SName, "", True)
      If s = "" Then s = GetRegINIValue(RegType.MailToFile_SETTINGS, SName, "", False)
      If s.ToLower.StartsWith("https") Then s = ""
      s = Library.ResolvePath(s)
      If s = "" Then
        Select Case DefDirNr
          Case 1
            SName = "Klantenfolder"
          Case 2
            SName = "Correspondentiefolder"
          Case 3
            SName = "Anderefolder"
        End Select
        s = GetRegINIValue(RegType.MailToFile_SETTINGS, SName, "", True)
      End If
      Return s
    Catch ex As Exception
      Logger.Error_("RegINIDefaultDirectory", ex.Message)
      Return ""
    End Try
  End Function
  ''' <summary>
  ''' Result is cached in the Static OldDir, and Again forces a fresh lookup. Slots are tried in
  ''' order 1, 3, 2, then "C:\". A chosen folder that does not exist gives "", and because "" is not
  ''' treated as cached, the next call computes again.
  ''' </summary>
  Friend Function GetDefaultDirectory(Optional Again As Boolean = False) As String
    Static OldDir As String = ""
    Try
      If Again Then OldDir = ""
      If OldDir <> "" Then Return OldDir
      'Gives the default directory for using in the filedialogs
      OldDir = RegINIDefaultDirectory(1)
      If OldDir = "" Then OldDir = RegINIDefaultDirectory(3)
      If OldDir = "" Then OldDir = RegINIDefaultDirectory(2)
      If OldDir = "" Then
        OldDir = "C:\"
      End If
      If Not FileIO.FileSystem.DirectoryExists(OldDir) Then
        OldDir = ""
      End If
      Logger.Value("GetDefaultDirectory", OldDir)
      Return OldDir
    Catch ex As Exception
      ' Clearing OldDir means the next call retries instead of returning a cached value.
      OldDir = ""
      Logger.Error_("GetDefaultDirectory (Retval=C:\)", ex.Message)
      Return OldDir
    End Try
  End Function
  ''' <summary>
  ''' For each of the three default-directory slots, an empty setting falls back to Word's DOC-PATH
  ''' and then to "C:\". A path is added only when it is local, exists, and is not already an exact
  ''' item of dd.
  ''' </summary>
  Friend Sub LoadDirs(dd As ToolStripComboBox)
    Try
      Dim x As String
      For i As Integer = 1 To 3
        x = RegINIDefaultDirectory(i)
        If x = "" Then
          If WordDocPath() = "" Then
            x = "C:\"
          Else
            x = WordDocPath()
          End If
        End If
        If x <> "" Then
          ' Paths starting with \\, // or https are skipped so the list holds only local folders.
          If Not (x.StartsWith("\\") Or x.StartsWith("//") Or x.StartsWith("https")) _
            AndAlso FileIO.FileSystem.DirectoryExists(x) AndAlso dd.FindStringExact(x) < 0 Then
            dd.Items.Add(x)
          End If
        End If
      Next
    Catch ex As Exception
      Logger.Error_("LoadDirs", ex.Message)
    End Try
    Logger.Log("LoadDirs complete")
  End Sub

  ''' <summary>
  ''' MRUFolderList is a single "|"-separated string in the MailToFile USER_SETTINGS key. Blank
  ''' entries and entries starting with \\, // or https are skipped, and duplicates are not
  ''' filtered. Example: "C:\A|\\srv\x||D:\B" adds C:\A and D:\B. Errors, including a missing key,
  ''' end in the catch and are logged.
  ''' </summary>
  Friend Sub LoadMRU(dd As ToolStripComboBox)
    Try
      Dim s As Object
      Using MRUKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GetSubKey(RegType.MailToFile_USER_SETTINGS), True)
        s = MRUKey.GetValue("MRUFolderList")
      End Using
      If s Is Nothing Then Exit Sub
      Dim MRU As List(Of String) = s.ToString.Split("|"c).ToList
      Dim ddwidth As Integer = dd.DropDownWidth
      Dim Width As Integer = 0
      For i As Integer = 0 To MRU.Count - 1
        If MRU.Item(i).Trim <> "" Then
          If Not (MRU.Item(i).StartsWith("\\") Or MRU.Item(i).StartsWith("//") Or MRU.Item(i).StartsWith("https")) Then
            dd.Items.Add(MRU.Item(i))
            ' DropDownWidth grows to the widest entry plus the scrollbar width and never shrinks
            ' below its current value.
            Width = TextRenderer.MeasureText(MRU.Item(i), dd.Font).Width + SystemInformation.VerticalScrollBarWidth
            If Width > ddwidth Then ddwidth = Width
          End If
        End If
      Next
      ' A failing width assignment is ignored so the items already added stay without a logged
      ' error.
      Try
        dd.DropDownWidth = ddwidth
      Catch ex As Exception
      End Try
    Catch ex As Exception
      Logger.Error_("LoadMRU", ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Refills MainScreen._Shortcuts from Shortcuts(), sorts the full names by file name only, then
  ''' adds a blank item followed by each shortcut to dd.
  ''' </summary>
  Friend Sub LoadShortcuts(dd As ToolStripComboBox)
    Try
      With MainScreen._Shortcuts
        .Clear()
        .ListOfFullNames = INIRegistryLib.Shortcuts()
        If .Count = 0 Then Exit Sub
        'sort alphabetically on last part
        .ListOfFullNames.Sort(AddressOf CompareShortcutsOnlyByName)
        ' The leading blank item is added only when at least one shortcut was found, because of
        ' the earlier Exit Sub.
        dd.Items.Add("")
        For i As Integer = 0 To .ListOfFullNames.Count - 1
          dd.Items.Add(.Item(i))
        Next
      End With
    Catch ex As Exception
      Logger.Error_("LoadShortcuts", ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Compares fullnames based on shortname only
  ''' </summary>
  ''' <param name="FullName1">First fullname</param>
  ''' <param name="FullName2">Second fullname</param>
  ''' <returns>0 If the same, Negative if first fullname should be first, Positive if second fullname should be first</returns>
  ''' <remarks></remarks>
  Private Function CompareShortcutsOnlyByName(FullName1 As String, FullName2 As String) As Integer
    ' Nothing sorts before any string. Otherwise only the text after the last backslash is
    ' compared: "C:\x\Beta.lnk" against "D:\Alpha.lnk" compares "Beta.lnk" with "Alpha.lnk",
    ' giving a positive result, so Alpha comes first. A backslash only at index 0 keeps the whole
    ' string.
    If FullName1 Is Nothing Then
      If FullName2 Is Nothing Then
        Return 0
      Else
        Return -1
      End If
    Else
      If FullName2 Is Nothing Then
        Return 1
      Else
        'use short path names
        Dim s1 As String
        Dim s2 As String
        If FullName1.LastIndexOf("\") > 0 Then
          s1 = FullName1.Substring(FullName1.LastIndexOf("\") + 1)
        Else
          s1 = FullName1
        End If
        If FullName2.LastIndexOf("\") > 0 Then
          s2 = FullName2.Substring(FullName2.LastIndexOf("\") + 1)
        Else
          s2 = FullName2
        End If
        ' String.CompareTo follows the current culture, so the order can change with regional
        ' settings.
        Return s1.CompareTo(s2)
      End If
    End If
  End Function

  ''' <summary>
  ''' Must run before SignFrom, SignTo, SignOpen and SignClose are used; each missing setting takes
  ''' its shown default character.
  ''' </summary>
  Friend Sub LoadRegValues()
    Try
      SignFrom = GetRegINIValue(RegType.MailToFile_USER_SETTINGS, "TekenVan", "«")
      SignTo = GetRegINIValue(RegType.MailToFile_USER_SETTINGS, "TekenAan", "»")
      SignOpen = GetRegINIValue(RegType.MailToFile_USER_SETTINGS, "TekenOpen", "[")
      SignClose = GetRegINIValue(RegType.MailToFile_USER_SETTINGS, "TekenSluit", "]")
      Dim s As Boolean = DetectMsgLibError()
      Logger.Log("LoadRegValues complete" & IIf(s, " WITH ERROR!", ""))
    Catch ex As Exception
      Logger.Error_("LoadRegValues", ex.Message)
    End Try
  End Sub

  Private Function DetectMsgLibError() As Boolean
    Try
      Dim s As String = SignFrom
      Return False
    Catch ex As Exception
      Return True
    End Try
  End Function
#End Region

#Region "SHORTCUT RELATED"

  ''' <summary>
  ''' The folder is chosen in this order: ShortcutFolder setting, then MailToFile_App\Shortcuts
  ''' (created when missing), then Favorites when the chosen folder does not exist. Only top-level
  ''' *.lnk files are listed. On error the function returns Nothing rather than an empty list.
  ''' </summary>
  Friend Function Shortcuts() As List(Of String)
    'Return List of Shortcuts in MailToFile_App\Shortcuts\ and /Documents folder
    Try
      Dim ShortcutList As New List(Of String)
      Dim SFolder As String
      SFolder = GetRegINIValue(RegType.MailToFile_SETTINGS, "ShortcutFolder")
      If SFolder = "" Then SFolder = GetM2FShortcutFolder()
      If Not FileIO.FileSystem.DirectoryExists(SFolder) Then SFolder = ""
      If SFolder = "" Then SFolder = Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
      For Each s In FileIO.FileSystem.GetFiles(Library.GetDir(SFolder, True), FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
        ShortcutList.Add(s)
      Next
      ' When the folder ended up as Favorites, top-level .lnk files from Documents are added as
      ' well; both paths go through GetDir before comparing.
      If Library.GetDir(SFolder, True) = Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.Favorites), True) Then
        SFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        For Each s In FileIO.FileSystem.GetFiles(Library.GetDir(SFolder, True), FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
          ShortcutList.Add(s)
        Next
      End If
      Return ShortcutList
    Catch ex As Exception
      Logger.Error_("_Shortcuts", ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Excel counts as installed when the Excel.Application ProgID key exists under
  ''' HKEY_CLASSES_ROOT.
  ''' </summary>
  Friend Function ExcelInstalled() As Boolean
    Try
      Dim r As RegistryKey = Registry.ClassesRoot
      Dim r1 As RegistryKey = r.OpenSubKey("Excel.Application")
      Dim Installed As Boolean = r1 IsNot Nothing
      If r1 IsNot Nothing Then r1.Close()
      r.Close()
      Return Installed
    Catch ex As Exception
      Logger.Error_("ExcelInstalled", ex.Message)
      Return False
    End Try
  End Function

  Friend Function GetM2FShortcutFolder() As String
    Try
      Dim s As String
      ' CreateSpecFol True means UserM2FPath may create MailToFile_App under Documents before the
      ' Shortcuts subfolder is appended.
      s = UserM2FPath(False, True, TheMyDocsPath)
      s = Library.GetDir(s, True) & "Shortcuts\"
      If Not My.Computer.FileSystem.DirectoryExists(s) Then
        Try
          My.Computer.FileSystem.CreateDirectory(s)
        Catch ex As Exception
          ' A folder that cannot be created gives "", which makes Shortcuts fall back to
          ' Favorites.
          Logger.Error_("GetM2FShortcutFolder->Create directory '" & s & "'", ex.Message)
          Return ""
        End Try
      End If
      Logger.Value("M2F ShortcutDir [created]", s)
      Return s
    Catch ex As Exception
      Logger.Error_("GetM2FShortcutFolder", ex.Message)
      Return ""
    End Try
  End Function
#End Region

#Region "User, MyDocs and Local paths"
  ''' <summary>
  ''' Caches shared by UserM2FPath; m_UserPath keeps its value between calls.
  ''' </summary>
  Dim m_UserPath As String = ""
  Dim m_SpecFol As String = ""
  Dim m_LogDir As String = ""
  ''' <summary>
  ''' OudeLokatie returns the Personal folder at once. Otherwise the path is computed once and
  ''' cached in m_UserPath, and CreateSpecFol forces a recompute. The LogFolder setting is preferred
  ''' when that folder exists. Otherwise the result is MailToFile_App under MyDocsPath, Personal or
  ''' TheMyDocsPath. If MailToFile_App is missing it is created when CreateSpecFol is set; if not
  ''' set, Personal is returned.
  ''' </summary>
  Public Function UserM2FPath(Optional OudeLokatie As Boolean = False, Optional CreateSpecFol As Boolean = False, Optional MyDocsPath As String = "") As String
    'Location of temp and database file
    Try
      If OudeLokatie Then
        m_UserPath = Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.Personal), True)
        Return m_UserPath
      End If
      If m_UserPath = "" Or CreateSpecFol Then
        m_LogDir = pSpecialLogDir
        If m_LogDir <> "" Then
          m_LogDir = Library.GetDir(m_LogDir, True)
          If My.Computer.FileSystem.DirectoryExists(m_LogDir) Then
            m_UserPath = m_LogDir
          End If
        End If
        ' With CreateSpecFol True this block runs even when LogFolder was found, so the
        ' MailToFile_App path replaces it.
        If m_UserPath = "" Or CreateSpecFol Then
          m_SpecFol = MyDocsPath
          If m_SpecFol = "" Then m_SpecFol = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
          If Not My.Computer.FileSystem.DirectoryExists(m_SpecFol) Then
            ' MyDocsPath or Personal did not exist, so the cached Documents path from
            ' TheMyDocsPath is used.
            m_SpecFol = TheMyDocsPath
          End If
          If m_SpecFol = "" Then
            m_UserPath = Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.Personal), True)
            Return m_UserPath
          End If
          m_UserPath = Library.GetDir(m_SpecFol, True) & "MailToFile_App"
          If Not My.Computer.FileSystem.DirectoryExists(m_UserPath) Then
            If CreateSpecFol Then
              My.Computer.FileSystem.CreateDirectory(m_UserPath)
            Else
              m_UserPath = Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.Personal), True)
              Return m_UserPath
            End If
          End If
        End If
      End If
      Return Library.GetDir(m_UserPath, True)
    Catch ex As Exception
      Logger.Error_("UserM2FPath", ex.Message)
      ' The fallback skips Library.GetDir, so this result is not normalised like the others.
      Return Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    End Try
  End Function
  Dim m_MyDocspath As String = ""
  ''' <summary>
  ''' Personal folder computed once and cached; on an error the current directory is returned
  ''' instead and nothing is cached.
  ''' </summary>
  Friend Function TheMyDocsPath() As String
    Try
      If m_MyDocspath = "" Then
        m_MyDocspath = Library.GetDir(Environment.GetFolderPath(Environment.SpecialFolder.Personal), True)
      End If
      Return m_MyDocspath
    Catch ex As Exception
      Logger.Error_("TheMyDocsPath", ex.Message)
      Return Library.GetDir(My.Computer.FileSystem.CurrentDirectory, True)
    End Try
  End Function
#End Region
  Dim m_GetLogDir As String = ""
End Module
