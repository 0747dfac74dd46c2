' Reads and writes the program's settings from three layered sources: a per-user policy branch in
' the registry, the ordinary per-user settings branch, and an INI file beside the program.
' GetM2FRegINIValue is the main read path. It tries the policy value, then GetM2FRegValue, then
' GetM2FINIValue, and the first non-empty string wins, so an empty string in any source counts as
' unset. GetSubKey turns each M2FRegType into a relative registry path, optionally with a segment
' such as "Policies" inserted, and every typed registry reader and writer here goes through it.
' Most helpers catch their own exceptions, log them and return a default, so callers see empty
' strings, False or Nothing rather than errors.
Imports System.Text
Imports Microsoft.Win32
Imports M2FRoutines.M2FLib
Imports M2FRoutines.FileHelpers
Imports M2FRoutines.M2FLogging.M2FLogger
Imports M2FRoutines.LanReg
Imports M2FRoutines.IReg
Imports M2FRoutines.PowerShell
Imports M2FRoutines.Office
Imports AlriTo.PublicValues
Imports AlriTo.OutlookShortCut

Module INIRegistryLib

    ''' <summary>
    ''' INI file name that GetM2FINIValue looks for in the application base directory for the three
    ''' MailToFile section types.
    ''' </summary>
    Friend Const M2F_IniFile As String = "mailtofile.ini"

    ''' <summary>
    ''' Thin wrapper over the Win32 private-profile calls for one INI file path; every read and
    ''' write goes straight to the file, with nothing cached between calls.
    ''' </summary>
    Friend Class IniFile 'one entry per writeable INI VALUE
        ' revision 11 january 2011 6.20.146
        Friend Path As String
        Private Declare Function WritePrivateProfileString Lib "kernel32" _
        (ByVal section As String, ByVal key As String, ByVal val As String, ByVal filePath As String) As Long

        Private Declare Function GetPrivateProfileString Lib "kernel32" _
        (ByVal section As String, ByVal key As String, ByVal def As String, ByVal ReturnedString As StringBuilder, ByVal size As Integer, ByVal filePath As String) As Integer

        Friend Sub New(ByVal INIPath As String)
            Me.Path = INIPath
        End Sub
        Friend Sub IniWriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As String)
            ' The result of the API call is discarded, so callers get no signal about whether the
            ' write took effect.
            WritePrivateProfileString(Section, Key, Value, Me.Path)
        End Sub
        Friend Function IniReadValue(ByVal Section As String, ByVal Key As String) As String
            Dim ReturnedString As New StringBuilder(255)
            ' A missing section or key yields the empty default; the buffer and size are 255
            ' characters, so a longer stored value comes back truncated to what fits with its
            ' terminator.
            GetPrivateProfileString(Section, Key, "", ReturnedString, 255, Me.Path)
            Return ReturnedString.ToString()
        End Function
    End Class

    ''' <summary>
    ''' Each member selects a registry branch through GetSubKey and, for the settings kinds, an INI
    ''' file and section through GetM2FINIValue. The two AlleVik members carry the same underlying
    ''' values as the MailToFile settings members, so they resolve to exactly the same key and
    ''' section.
    ''' </summary>
    Friend Enum M2FRegType
        MailToFile_SETTINGS
        MailToFile_USER_SETTINGS
        MailToFile_EMAIL_INFO
        FileOpen_SETTINGS
        FileOpen_USER_SETTINGS
        UsersMailToFile_SETTINGS
        MailToFile_root
        AlleVik_SETTINGS = MailToFile_SETTINGS
        AlleVik_USER_SETTINGS = MailToFile_USER_SETTINGS
    End Enum

    ''' <summary>
    ''' Example: with the policy value absent, the user key holding "1" and the INI holding "0", the
    ''' result is "1". Because GetM2FRegValue also checks the policy branch first, the policy key is
    ''' consulted twice on the way down; any exception along the way returns DefaultValue after
    ''' logging.
    ''' </summary>
    Friend Function GetM2FRegINIValue(ByVal RegKey As M2FRegType, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        ' revision 9 augustus 2018  6.29.114
        Try
            ' Reads from HKCU only; for MailToFile_SETTINGS the subkey is
            ' "Software\\Policies\\MailToFile\\SETTINGS" as built by GetSubKey.
            Dim ValueString = GetPolicyRegValue(RegKey, ValueName)
            If ValueString <> "" Then Return ValueString

            ValueString = GetM2FRegValue(RegKey, ValueName)
            If ValueString <> "" Then Return ValueString

            ValueString = GetM2FINIValue(RegKey, ValueName)
            If ValueString <> "" Then Return ValueString

            Return DefaultValue
        Catch ex As Exception
            LogError(ex.Message, "GetM2FRegINIValue")
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' ReadRegString turns any stored value kind into text, and returns "" when the key or value is
    ''' missing, which lets the caller fall through to the next source.
    ''' </summary>
    Friend Function GetPolicyRegValue(ByVal RegKey As M2FRegType, ByVal ValueName As String) As String
        Try
            Dim SubKeyName = GetSubKey(RegKey, "Policies")
            Return ReadRegString(Registry.CurrentUser, SubKeyName, ValueName)
        Catch ex As Exception
            LogError(ex.Message, "GetPolicyRegValue (2)")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Shorthand for the MailToFile SETTINGS policy branch.
    ''' </summary>
    Friend Function GetPolicyRegValue(ByVal ValueName As String) As String
        Try
            Return GetPolicyRegValue(M2FRegType.MailToFile_SETTINGS, ValueName)

        Catch ex As Exception
            LogError(ex.Message, "GetPolicyRegValue (1)")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Removes the value only from the ordinary per-user branch; a value of the same name under the
    ''' policy branch is left in place and will still win in GetM2FRegINIValue.
    ''' </summary>
    Friend Sub DeleteM2FRegValue(ByVal RegKey As M2FRegType, ByVal ValueName As String)
        ' revision 13 februari 2010 6.09.109
        Try
            DelRegValue(RegKey, ValueName)
        Catch ex As Exception
            LogError(ex.Message, "DeleteM2FRegValue")
        End Try
    End Sub

    ''' <summary>
    ''' Counts values only, not subkeys. The key is opened with a read-write check, and a missing
    ''' key or any error, such as denied access, reports False.
    ''' </summary>
    Friend Function M2FRegHasValues(ByVal RegKey As M2FRegType) As Boolean
        Try

            Using KeyM2FRegKey = Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadWriteSubTree)
                If KeyM2FRegKey Is Nothing Then Return False

                Return KeyM2FRegKey.ValueCount > 0
            End Using

        Catch
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Looks in the policy subkey first and then in the ordinary subkey under BaseKey, which
    ''' defaults to HKCU. A missing key, a missing value and an empty string all give DefaultValue.
    ''' </summary>
    Friend Function GetM2FRegValue(ByVal RegKey As M2FRegType, ByVal ValueName As String,
                                   Optional ByVal DefaultValue As String = "",
                                   Optional ByVal BaseKey As RegistryKey = Nothing) As String
        Dim KeyM2FRegKey As RegistryKey = Nothing
        Dim FallbackValue = DefaultValue
        Dim ValueString As String = ""
        ' revision 11 november 2010 6.15.19
        Try
            If BaseKey Is Nothing Then BaseKey = Registry.CurrentUser

            KeyM2FRegKey = BaseKey.OpenSubKey(GetSubKey(RegKey, "Policies"), RegistryKeyPermissionCheck.ReadSubTree)
            If KeyM2FRegKey IsNot Nothing Then
                ' GetValue returns Object; a missing value is Nothing, which compares equal to ""
                ' in a VB string comparison, so the lookup falls through to the ordinary key. A
                ' value that cannot convert to String throws and ends in the catch.
                ValueString = KeyM2FRegKey.GetValue(ValueName)
                If ValueString <> "" Then Return ValueString
            End If

            ' The variable is reused here, so the Finally block closes whichever key was opened
            ' last.
            KeyM2FRegKey = BaseKey.OpenSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadSubTree)

            If KeyM2FRegKey Is Nothing Then Return DefaultValue

            ValueString = CType(KeyM2FRegKey.GetValue(ValueName), String)

            If ValueString = "" Then Return DefaultValue
            Return ValueString

        Catch ex As Exception
            LogError(ex.Message, "GetM2FRegValue")
        Finally
            If KeyM2FRegKey IsNot Nothing Then
                KeyM2FRegKey.Close()
                KeyM2FRegKey = CType(Nothing, RegistryKey)
            End If
        End Try

        ' Reached only after an exception, since every successful path returns inside the Try;
        ' FallbackValue is the caller's DefaultValue.
        Return FallbackValue

    End Function
    ''' <summary>
    ''' Unlike GetM2FRegValue, any value kind is returned through ToString (a DWORD of 1 gives "1"),
    ''' and a stored empty string is returned as "" rather than replaced by DefaultValue. Only a
    ''' missing key or value, or an exception, yields DefaultValue.
    ''' </summary>
    Friend Function ReadRegString(ByVal BaseKey As RegistryKey, ByVal SubKeyName As String, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        Dim KeyM2FRegKey As RegistryKey = Nothing
        Dim FallbackValue = DefaultValue

        Try
            If BaseKey Is Nothing Then BaseKey = Registry.CurrentUser

            KeyM2FRegKey = BaseKey.OpenSubKey(SubKeyName, RegistryKeyPermissionCheck.ReadSubTree)

            If KeyM2FRegKey Is Nothing Then Return DefaultValue

            Dim RegValue = KeyM2FRegKey.GetValue(ValueName)
            If RegValue Is Nothing Then Return DefaultValue
            Return RegValue.ToString

        Catch ex As Exception
            LogError(ex.Message, "x0205")
        Finally
            If KeyM2FRegKey IsNot Nothing Then
                KeyM2FRegKey.Close()
                KeyM2FRegKey = CType(Nothing, RegistryKey)
            End If
        End Try

        Return FallbackValue

    End Function
    ''' <summary>
    ''' Opens the target key for writing and creates it when absent. UsersMailToFile_SETTINGS writes
    ''' under HKEY_USERS\.DEFAULT, while every other type writes to the ordinary HKCU branch, never
    ''' the policy branch. False is returned only when an exception is raised. ValueKind defaults to
    ''' String, so numbers passed as text are stored as REG_SZ unless the caller names another kind.
    ''' </summary>
    Friend Function SetM2FRegValue(ByVal RegKey As M2FRegType, ByVal ValueName As String, ByVal KeyValue As String, Optional ByVal ValueKind As RegistryValueKind = RegistryValueKind.String) As Boolean
        ' revision 14 februari 2011 6.20.149
        Dim KeyM2FRegKey As RegistryKey = Nothing

        Try
            If RegKey = M2FRegType.UsersMailToFile_SETTINGS Then
                KeyM2FRegKey = Registry.Users.OpenSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadWriteSubTree)
                If KeyM2FRegKey Is Nothing Then
                    KeyM2FRegKey = Registry.Users.CreateSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadWriteSubTree)
                End If
            Else
                KeyM2FRegKey = Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadWriteSubTree)
                If KeyM2FRegKey Is Nothing Then
                    KeyM2FRegKey = Registry.CurrentUser.CreateSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadWriteSubTree)
                End If
            End If

            If (KeyM2FRegKey IsNot Nothing) Then
                KeyM2FRegKey.SetValue(ValueName, KeyValue, ValueKind)
            End If

            Return True

        Catch ex As Exception
            LogError(ex.Message, "SetM2FRegValue")
            Return False
        Finally
            If (KeyM2FRegKey IsNot Nothing) Then
                KeyM2FRegKey.Close()
                KeyM2FRegKey = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Reads the Explorer policy value NoDrives from HKCU; a missing key or value gives 0, and a
    ''' value that cannot convert to Integer also ends as 0 through the catch.
    ''' </summary>
    Friend Function GetNoDrives() As Integer
        ' revision 13 november 2009 6.07.96
        Try
            Dim M2F_REG_EXPLORER_KEY As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer")

            If M2F_REG_EXPLORER_KEY Is Nothing Then
                Return 0
            Else
                Return CInt(M2F_REG_EXPLORER_KEY.GetValue("NoDrives", 0))

            End If

        Catch
            Return 0
        End Try

    End Function
    Private Sub DelRegValue(ByVal RegKey As M2FRegType, ByVal ValueName As String)
        ' revision 22 september 2013
        Dim M2FRegKey As RegistryKey = Nothing

        Try
            ' Only the ordinary per-user branch for the given type is opened; the read-write check
            ' is needed because DeleteValue follows.
            M2FRegKey = Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey, ""), RegistryKeyPermissionCheck.ReadWriteSubTree)

            ' DeleteValue without a second argument throws when the value does not exist, so the
            ' check comes first. Any other error is ignored.
            If M2FRegKey IsNot Nothing AndAlso M2FRegKey.GetValue(ValueName) IsNot Nothing Then M2FRegKey.DeleteValue(ValueName)

        Catch
            ' continue

        Finally
            If Not M2FRegKey Is Nothing Then
                M2FRegKey.Close()
                M2FRegKey = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Walks every subkey of HKCU\Software\Microsoft\Office in the order GetSubKeyNames returns
    ''' them, and returns the first non-empty DOC-PATH found under that subkey's word\options. If
    ''' nothing is found or an error occurs, it returns "".
    ''' </summary>
    Private Function WordDocPath() As String

        Dim RegCuKey As RegistryKey = Nothing
        Dim KeyOffice As RegistryKey = Nothing

        Try
            RegCuKey = Registry.CurrentUser

            KeyOffice = RegCuKey.OpenSubKey("Software\Microsoft\Office", RegistryKeyPermissionCheck.ReadWriteSubTree)

            If KeyOffice Is Nothing Then Return ""

            For Each SubKeyName As String In KeyOffice.GetSubKeyNames()

                Dim KeyWord = KeyOffice.OpenSubKey(SubKeyName & "\word\options")

                If KeyWord Is Nothing Then Continue For

                Dim DocPath = KeyWord.GetValue("DOC-PATH").ToString
                If DocPath <> "" Then
                    KeyWord.Close()
                    KeyWord = Nothing
                    Return DocPath
                End If
            Next

        Catch
            ' do nothing just continue

        Finally
            If Not KeyOffice Is Nothing Then
                KeyOffice.Close()
                KeyOffice = Nothing
            End If
            If Not RegCuKey Is Nothing Then
                RegCuKey.Close()
                RegCuKey = Nothing
            End If

        End Try

        Return ""

    End Function
    ''' <summary>
    ''' Maps the type to an INI file and section. Both FileOpen types use FileOpen.ini in the folder
    ''' of the executing assembly, and the three MailToFile types use mailtofile.ini in the
    ''' application base directory. Each type picks a section of the same name (SETTINGS,
    ''' USER_SETTINGS, EMAIL_INFO). MailToFile_root and UsersMailToFile_SETTINGS have no INI source
    ''' and return DefaultValue.
    ''' </summary>
    Friend Function GetM2FINIValue(ByVal RegKey As M2FRegType, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        ' revision 2 november 2011 6.24.74
        Dim FileOpen_INI As INIReader = Nothing
        Dim IniDir = ""
        Dim IniFile = ""
        Dim IniSection = ""

        Try

            If RegKey = M2FRegType.FileOpen_SETTINGS Or
            RegKey = M2FRegType.FileOpen_USER_SETTINGS Then
                IniDir = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
                IniFile = "FileOpen.ini"
                ' Clearing IniDir when the file is absent is what later makes the method return
                ' DefaultValue without trying to read the file.
                If Not IO.File.Exists(GoodPath(IniDir, True, "\") & IniFile) Then IniDir = ""

                If RegKey = M2FRegType.FileOpen_SETTINGS Then
                    IniSection = "SETTINGS"
                ElseIf RegKey = M2FRegType.FileOpen_USER_SETTINGS Then
                    IniSection = "USER_SETTINGS"
                End If

            ElseIf RegKey = M2FRegType.MailToFile_SETTINGS Or
               RegKey = M2FRegType.MailToFile_USER_SETTINGS Or
               RegKey = M2FRegType.MailToFile_EMAIL_INFO Then

                IniDir = GoodPath(AppDomain.CurrentDomain.BaseDirectory, True, "\")

                IniFile = M2F_IniFile
                If Not IO.File.Exists(IniDir & IniFile) Then IniDir = ""
                If RegKey = M2FRegType.MailToFile_SETTINGS Then
                    IniSection = "SETTINGS"
                ElseIf RegKey = M2FRegType.MailToFile_USER_SETTINGS Then
                    IniSection = "USER_SETTINGS"
                ElseIf RegKey = M2FRegType.MailToFile_EMAIL_INFO Then
                    IniSection = "EMAIL_INFO"
                End If
            Else
                Return DefaultValue
            End If
            ' Every branch that reaches this line sets a section, so in practice this test catches
            ' the missing-file case.
            If IniDir = "" Or IniSection = "" Then Return DefaultValue

            FileOpen_INI = New INIReader(GoodPath(IniDir, True, "\") & IniFile)

            Dim ReturnValue = DefaultValue
            ' If Read fails, or the key is absent so GetKeyValue is handed DefaultValue, the
            ' caller's default comes back.
            If FileOpen_INI.Read() Then ReturnValue = FileOpen_INI.GetKeyValue(IniSection, ValueName, DefaultValue).ToString
            Return ReturnValue

        Catch ex As Exception
            ' The value name is logged before the error so the failing setting can be identified
            ' in the log.
            LogValue("x0047", ValueName)
            LogError(ex.Message, "GetM2FINIValue")
            Return DefaultValue

        Finally
            FileOpen_INI = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads any INI file and expands a single %NAME% environment reference. Example:
    ''' "%APPDATA%\Docs" with APPDATA set to "C:\R" gives Start 0, Env "APPDATA%\Docs", StopIndex 7,
    ''' name "APPDATA", and the result "C:\R" &amp; "\Docs", which is "C:\R\Docs". Errors return
    ''' DefaultValue.
    ''' </summary>
    Friend Function GetINIFileValue(ByVal INIFileName As String, ByVal Section As String, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        Dim Reader As INIReader = Nothing
        Try
            Reader = New INIReader(INIFileName)

            Dim ReturnValue = DefaultValue
            If Reader.Read() Then ReturnValue = Reader.GetKeyValue(Section, ValueName, DefaultValue).ToString

            If ReturnValue.Contains("%") Then
                '' Get environment variable from INI value
                LogValue("INIFileValue (1)", ReturnValue)
                '' Check number of '%' characters
                If (ReturnValue.Length - ReturnValue.Replace("%", "").Length) <> 2 Then
                    LogError("INI Value appears may only contain exactly 0 or 2 '%' characters (" & ReturnValue & ")", "")
                    Return ReturnValue
                End If
                '' Get substring
                Dim Start = ReturnValue.IndexOf("%")
                If Start < 0 Then Return ReturnValue
                Dim Env = ReturnValue.Substring(Start + 1)
                Dim StopIndex = Env.IndexOf("%")
                If StopIndex < 0 Then
                    LogError("INI Value appears to be invalid: '" & ReturnValue & "'", "")
                    Return ReturnValue
                End If
                Env = Env.Substring(0, StopIndex)
                '' Get environment variable
                Env = Environment.GetEnvironmentVariable(Env)
                ' Start + StopIndex + 2 skips the opening percent sign, the name and the closing
                ' percent sign.
                ReturnValue = ReturnValue.Substring(0, Start) & Env & ReturnValue.Substring(Start + StopIndex + 2)
                ' Collapses doubled backslashes, for example when the variable ends in "\" and the
                ' INI text continues with "\".
                ReturnValue = ReturnValue.Replace("\\", "\")
                LogValue("INIFileValue (2)", ReturnValue)

            End If

            Return ReturnValue
        Catch ex As Exception
            LogError(ex.Message, "GetINIFileValue")
            Return DefaultValue
        Finally
            Reader = Nothing
        End Try
    End Function
    ''' <summary>
    ''' A non-empty InsertString gets a "\\" separator appended unless it already ends with one, and
    ''' is placed after "Software\\" for the per-user types. Example: MailToFile_USER_SETTINGS with
    ''' "Policies" gives "Software\\Policies\\MailToFile\\USER_SETTINGS". For
    ''' UsersMailToFile_SETTINGS the insert follows ".DEFAULT\\" instead, and any unlisted type
    ''' gives "".
    ''' </summary>
    Private Function GetSubKey(ByVal RType As M2FRegType, Optional ByVal InsertString As String = "") As String
        ' revision 16 december 2009 6.08.101
        If InsertString <> "" And Not InsertString.EndsWith("\\") Then
            InsertString = InsertString & "\\"
        End If
        Select Case RType
            Case M2FRegType.MailToFile_SETTINGS
                Return "Software\\" & InsertString & "MailToFile\\SETTINGS"
            Case M2FRegType.MailToFile_USER_SETTINGS
                Return "Software\\" & InsertString & "MailToFile\\USER_SETTINGS"
            Case M2FRegType.MailToFile_EMAIL_INFO
                Return "Software\\" & InsertString & "MailToFile\\EMAIL_INFO"
            Case M2FRegType.MailToFile_root
                Return "Software\\" & InsertString & "MailToFile"
            Case M2FRegType.FileOpen_SETTINGS
                Return "Software\\" & InsertString & "FileOpen\\SETTINGS"
            Case M2FRegType.FileOpen_USER_SETTINGS
                Return "Software\\" & InsertString & "FileOpen\\USER_SETTINGS"
            Case M2FRegType.UsersMailToFile_SETTINGS
                Return ".DEFAULT\\" & InsertString & "Software\\MailToFile\\SETTINGS"

            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Only the text after the last backslash is compared, so "C:\x\b.lnk" against "D:\a.lnk"
    ''' compares "b.lnk" with "a.lnk" and returns a positive number. A backslash at index 0 is not
    ''' taken as a separator, because the test is &gt; 0.
    ''' </summary>
    Private Function CompareShortcutsOnyByName(ByVal FullName1 As String, ByVal FullName2 As String) As Integer
        ' Nothing sorts to start; then alphabetically by name.
        If FullName1 Is Nothing Then
            If FullName2 Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        ElseIf FullName2 Is Nothing Then
            Return 1
        Else
            Dim FileName1 As String

            If FullName1.LastIndexOf("\") > 0 Then
                FileName1 = FullName1.Substring(FullName1.LastIndexOf("\") + 1)
            Else
                FileName1 = FullName1
            End If

            Dim FileName2 As String

            If FullName2.LastIndexOf("\") > 0 Then
                FileName2 = FullName2.Substring(FullName2.LastIndexOf("\") + 1)
            Else
                FileName2 = FullName2
            End If

            Return FileName1.CompareTo(FileName2)
        End If
    End Function
    ''' <summary>
    ''' Splits the MRUFolderList value of USER_SETTINGS on "|", so "C:\A|D:\B" gives two entries and
    ''' empty segments are kept. A missing key or value ends in the catch, so Nothing is returned
    ''' for missing as well as empty lists.
    ''' </summary>
    Private Function RegMRUList() As String()
        ' revision 15 mei 2010 6.10.126
        Try
            Dim MRU = CType(Registry.CurrentUser.OpenSubKey(GetSubKey(M2FRegType.MailToFile_USER_SETTINGS, ""), True).GetValue("MRUFolderList").ToString(), String)

            If MRU Is Nothing OrElse MRU = "" Then Return Nothing

            Return Split(MRU, "|")
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Only the text "true", in any letter case, enables the database; "1", "yes" or an unset value
    ''' all give False.
    ''' </summary>
    Friend Function UseDB() As Boolean
        ' revision 22 januari 2013
        Try
            Dim S = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "GebruikDataBase", "").ToString
            If S Is Nothing OrElse S = "" Then Return False
            Return S.ToLower = "true"
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Resolved through the full policy, registry and INI chain; "" when no source holds a value.
    ''' </summary>
    Friend Function DBName() As String
        Try
            Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "DataBaseLocatie", "").ToString
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reads only the registry chain (policy, then user), never the INI file. A non-empty value
    ''' means True, and an exception also yields True.
    ''' </summary>
    Friend Function Column7Exists() As Boolean
        Try
            Return GetM2FRegValue(M2FRegType.FileOpen_USER_SETTINGS, "ColDisplay7").ToString <> ""
        Catch
            Return True
        End Try
    End Function
    ''' <summary>
    ''' The Static variable keeps the first valid language for the lifetime of the process, so later
    ''' calls skip all lookups. A language is accepted when its text compares between "0" and "4".
    ''' When falling back to HKEY_USERS\.DEFAULT, a valid value is copied into the user's settings
    ''' so the first step finds it next time. DefaultLanguage is not cached, so calls keep searching
    ''' until a valid value appears.
    ''' </summary>
    Public Function GetLanguage(ByVal DefaultLanguage As Short) As Short
        'revision 26 maart 2008 6.01.40.2
        Try
            Static PreviousLanguage As Short = -1
            If PreviousLanguage >= 0 Then Return PreviousLanguage

            Dim SettingsLang = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "Lang")
            If SettingsLang >= "0" And SettingsLang <= "4" Then
                PreviousLanguage = CShort(SettingsLang)
                Return PreviousLanguage
            End If

            Dim LangDefault = CStr(GetRegistryValue(RegistryHive.Users, ".DEFAULT\Software\MailToFile\SETTINGS", "Lang", "-"))
            If LangDefault >= "0" And LangDefault <= "4" Then
                SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "Lang", LangDefault)
                PreviousLanguage = CShort(LangDefault)
                Return PreviousLanguage
            End If
            Return DefaultLanguage
        Catch ex As Exception
            LogError(ex.Message, "GetLanguage")
            Return DefaultLanguage
        End Try

    End Function
    ''' <summary>
    ''' The default is passed down as the text "True" or "False", so an unset value reproduces the
    ''' caller's default. The result is compared case-insensitively against "true".
    ''' </summary>
    Public Function M2FRegSetting(ByRef RegKey As String, Optional ByRef DefaultValue As Boolean = False) As Boolean
        Try
            Return GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, RegKey, CStr(IIf(DefaultValue, "True", "False"))).ToLower = "true"

        Catch ex As Exception
            LogError(ex.Message, "M2FRegSetting")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Section names come from REG(); any IReg.RegKey value other than the three listed gives "".
    ''' </summary>
    Friend Function GetM2FSection(ByRef M2FSection As IReg.RegKey) As String
        ' revision 17 januari 2011 6.20.136

        Try
            Dim SectionName = ""
            Select Case M2FSection
                Case IReg.RegKey.Settings : SectionName = REG().StrRegSection
                Case IReg.RegKey.User_Settings : SectionName = REG().StrRegUserSection
                Case IReg.RegKey.Email_Info : SectionName = REG().StrRegInfoSection
            End Select

            Return SectionName
        Catch ex As Exception
            LogError(ex.Message, "GetM2FSection")
            Return ""
        End Try

    End Function

    Public Function GetWordDocPath() As String

        ' return WORD DOC Templates folder
        ' 01-06-07 (revision 9)

        Try
            Dim OutlookVersion As String = PublicValues.OutlookVersion(False)
            ' Example: an Outlook version of "16" gives
            ' "Software\Microsoft\Office\16.0\Word\Options" under HKCU.
            Dim Key As String = "Software\Microsoft\Office\" & OutlookVersion & ".0\Word\Options"
            Return CType(GetRegistryValue(RegistryHive.CurrentUser, Key, "DOC-PATH"), String)

        Catch ex As Exception
            LogError(ex.Message, "x0049")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' True only when the license string is one of the four listed names and ConfigKey, resolved
    ''' through the full settings chain, is neither "Easy" nor "SaveAs".
    ''' </summary>
    Friend Function IsFullLicense() As Boolean
        Dim ReturnValue = REG().LicenseString
        If ReturnValue = "Full" OrElse ReturnValue = "Relatie" OrElse ReturnValue = "Vriend" OrElse ReturnValue = "EvsaDex" Then
            Dim ConfigKey = GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "ConfigKey", "")
            If ConfigKey = "Easy" OrElse ConfigKey = "SaveAs" Then Return False
            Return True
        End If
        Return False
    End Function

    Friend Function ReadTextFile(ByVal FullName As String) As String

        ' read a text file with filename FullName and return contents
        Try
            ' Reads as UTF-16 by default; StreamReader still honours a byte order mark. Any error
            ' returns "", so a failed read looks the same as an empty file.
            Using sr As IO.StreamReader = New IO.StreamReader(FullName, System.Text.Encoding.Unicode)
                Return sr.ReadToEnd()
            End Using
        Catch ex As Exception
            LogError(ex.Message, "ReadTextFile")
            Return ""
        End Try
    End Function

    Friend Function WriteTextFile(ByVal FullName As String, ByVal Contents As String) As Boolean

        ' write a file with filename FullName and contents Contents
        Try
            ' Overwrites any existing file (append is False) using UTF-16, matching what
            ' ReadTextFile expects; False is returned only when an exception is raised.
            Using s As IO.StreamWriter = New IO.StreamWriter(FullName, False, System.Text.Encoding.Unicode)
                s.Write(Contents)
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.Message, "WriteTextFile")
            Return False
        End Try
    End Function

End Module
