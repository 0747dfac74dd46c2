' Reads and writes Windows registry values and INI settings, and on failure most functions return
' a caller-supplied default or an empty result instead of throwing. The generic helpers take a
' RegistryHive and a key path. The M2F helpers map an M2FRegType to a fixed subkey through
' GetSubKey and, for INI lookups, to a file beside the program plus a section name.
' GetM2FRegINIValue chains the two: it reads the INI value through GetM2FINIValue and INIReader,
' then passes it as the fallback for the registry read in GetM2FRegValue. Errors are mostly
' swallowed, though GetRegistryValue and INIReader.GetS2MAllFieldValues record a message in module
' state that LastRegistryError returns.
Imports System.IO
Imports Microsoft.Win32

Module modRegistry
    ''' <summary>
    ''' INI file name that GetM2FINIValue looks for in the AppDomain base directory for
    ''' MailToFile_SETTINGS and MailToFile_USER_SETTINGS.
    ''' </summary>
    Private Const M2F_IniFile As String = "mailtofile.ini"
    ''' <summary>
    ''' Separator GetDir switches to when the input starts with "https" or "//".
    ''' </summary>
    Private Const vbSlash As String = "/"

    ''' <summary>
    ''' Last error text from GetRegistryValue or INIReader.GetS2MAllFieldValues; each clears it on
    ''' entry, so it reflects only the most recent of those calls.
    ''' </summary>
    Private LastErrorMsg As String = ""
    ''' <summary>
    ''' Reads a value as text from SectionName in the chosen hive and view (32-bit by default),
    ''' returning DefaultValue when the key or value is absent. On an exception it returns a string
    ''' like "[error: msg] (abd)" instead of the default, so callers can detect failure by that
    ''' prefix. The letters in sStep record how far it got: "a" means opening the key threw, "abd"
    ''' means reading the value threw.
    ''' </summary>
    Friend Function GetRegistryValue(ByVal rHive As RegistryHive, ByVal SectionName As String, ByVal KeyName As String,
                                     Optional ByVal DefaultValue As String = "", Optional ByVal rView As RegistryView = RegistryView.Registry32) As String

        LastErrorMsg = ""
        Dim sStep As String = "a"
        Try
            Dim sValue As String = ""

            ' OpenSubKey returns Nothing for a missing key rather than throwing, which the branch
            ' below turns into DefaultValue.
            Using rk As RegistryKey = RegistryKey.OpenBaseKey(rHive, rView).OpenSubKey(SectionName)
                sStep &= "b"
                If rk Is Nothing Then
                    sStep &= "c"
                    sValue = DefaultValue
                Else
                    sStep &= "d"
                    ' GetValue supplies DefaultValue itself when the value name is missing;
                    ' ToString turns a DWORD 1 into "1".
                    sValue = rk.GetValue(KeyName, DefaultValue).ToString
                End If
                sStep &= "e"
            End Using

            sStep &= "f"
            Return sValue
        Catch e As Exception
            LastErrorMsg = e.Message & " (" & sStep & ")"
            Return "[error: " & e.Message & "] (" & sStep & ")"
        End Try

    End Function
    ''' <summary>
    ''' Writes through My.Computer.Registry.SetValue using a full path built as the hive name, a
    ''' backslash and SectionName. GetHiveName is called first because it also creates SectionName,
    ''' so the write targets an existing key. Hives it does not name, such as PerformanceData, give
    ''' "" and the method returns False, as does any exception.
    ''' </summary>
    Friend Function SetRegistryValue(ByVal rHive As RegistryHive, ByVal SectionName As String, ByVal KeyName As String, ByVal KeyValue As Object, Optional ByVal ValueKind As RegistryValueKind = RegistryValueKind.String) As Boolean
        Dim sHive As String = ""

        Try
            sHive = GetHiveName(rHive, SectionName)
            If sHive = "" Then Return False

            My.Computer.Registry.SetValue(sHive & "\" & SectionName, KeyName, KeyValue, ValueKind)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same effect as SetRegistryValue but through RegistryKey objects: opens SectionName writable,
    ''' creates it when missing, sets the value and returns True. The Finally block closes the key
    ''' on every path, including the early returns.
    ''' </summary>
    Friend Function SetRegistryValueEx(ByVal rHive As RegistryHive, ByVal SectionName As String, ByVal KeyName As String, ByVal KeyValue As Object, Optional ByVal ValueKind As RegistryValueKind = RegistryValueKind.String) As Boolean
        Dim rk As RegistryKey = Nothing

        Try
            rk = GetHive(rHive).OpenSubKey(SectionName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            If rk Is Nothing Then
                ' CreateSubKey also creates any missing parent keys along SectionName.
                rk = GetHive(rHive).CreateSubKey(SectionName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

            If Not rk Is Nothing Then
                rk.SetValue(KeyName, KeyValue, ValueKind)
                Return True
            End If

            Return False
        Catch ex As Exception
            Return False
        Finally
            If Not rk Is Nothing Then
                rk.Close()
                rk = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Maps a RegistryHive to the static base key in Microsoft.Win32.Registry. A hive not listed
    ''' gives Nothing, so callers that call OpenSubKey on the result end in their own Catch and
    ''' report failure.
    ''' </summary>
    Friend Function GetHive(ByVal rHive As RegistryHive) As RegistryKey
        Try
            Dim rk As RegistryKey = Nothing

            Select Case rHive
                Case RegistryHive.ClassesRoot
                    rk = Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    rk = Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    rk = Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    rk = Registry.LocalMachine
                Case RegistryHive.Users
                    rk = Registry.Users
                Case RegistryHive.PerformanceData
                    rk = Registry.PerformanceData
            End Select

            Return rk

        Catch e As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the hive's full name for building registry paths, e.g. CurrentUser gives
    ''' "HKEY_CURRENT_USER". When SectionName is given it creates that subkey and its parents as a
    ''' side effect and closes the handle at once. PerformanceData and other unlisted hives return
    ''' "" and create nothing, and a failed create, for example for lack of rights, also returns "".
    ''' </summary>
    Friend Function GetHiveName(ByVal rHive As RegistryHive, Optional ByVal SectionName As String = "") As String
        Try
            Select Case rHive
                Case RegistryHive.ClassesRoot
                    If SectionName <> "" Then CloseKey(My.Computer.Registry.ClassesRoot.CreateSubKey(SectionName))
                    Return "HKEY_CLASSES_ROOT"
                Case RegistryHive.CurrentConfig
                    If SectionName <> "" Then CloseKey(My.Computer.Registry.CurrentConfig.CreateSubKey(SectionName))
                    Return "HKEY_CURRENT_CONFIG"
                Case RegistryHive.CurrentUser
                    If SectionName <> "" Then CloseKey(My.Computer.Registry.CurrentUser.CreateSubKey(SectionName))
                    Return "HKEY_CURRENT_USER"
                Case RegistryHive.LocalMachine
                    If SectionName <> "" Then CloseKey(My.Computer.Registry.LocalMachine.CreateSubKey(SectionName))
                    Return "HKEY_LOCAL_MACHINE"
                Case RegistryHive.Users
                    If SectionName <> "" Then CloseKey(My.Computer.Registry.Users.CreateSubKey(SectionName))
                    Return "HKEY_USERS"
                Case Else
                    Return ""
            End Select

        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Closes the handles CreateSubKey returns in GetHiveName, tolerating Nothing.
    ''' </summary>
    Private Sub CloseKey(ByVal rk As RegistryKey)
        If Not rk Is Nothing Then rk.Close()
    End Sub
    ''' <summary>
    ''' Here KeyName is the subkey path and KeyValue the value name. GetValue returns the "-x"
    ''' sentinel when the value is missing, so DeleteValue, which throws on a missing name, is
    ''' reached only for values that exist. All errors are ignored.
    ''' </summary>
    Private Sub DeleteRegistryValue(ByVal rHive As RegistryHive, ByVal KeyName As String, ByVal KeyValue As String)
        Dim rk As RegistryKey = Nothing

        Try
            rk = GetHive(rHive).OpenSubKey(KeyName, RegistryKeyPermissionCheck.ReadWriteSubTree)
            If Not rk Is Nothing Then
                If rk.GetValue(KeyValue, "-x") <> "-x" Then
                    rk.DeleteValue(KeyValue)
                End If
            End If

        Catch ex As Exception
        Finally
            If Not rk Is Nothing Then
                rk.Close()
                rk = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Removes SectionName under HKEY_CURRENT_USER only. DeleteSubKey throws when the key is
    ''' missing or still has subkeys; those failures are swallowed, so the caller cannot tell
    ''' whether anything was deleted.
    ''' </summary>
    Friend Sub DeleteRegistryKeySection(ByVal SectionName As String)

        Try
            My.Computer.Registry.CurrentUser.DeleteSubKey(SectionName)
        Catch e As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Returns a value's raw bytes, or Nothing when the key or value is missing or the stored data
    ''' is not a byte array, because the assignment from Object then fails inside the inner Try.
    ''' </summary>
    Public Function GetRegistryBinaryValue(ByVal regHive As RegistryHive, ByVal keyName As String, ByVal valueName As String, Optional ByVal regView As RegistryView = RegistryView.Registry32) As Byte()
        Try
            Dim bValue() As Byte = Nothing

            Using rk As RegistryKey = RegistryKey.OpenBaseKey(regHive, regView).OpenSubKey(keyName)
                If rk Is Nothing Then
                    bValue = Nothing
                Else
                    Try
                        bValue = rk.GetValue(valueName)
                    Catch ex As Exception
                        bValue = Nothing
                    End Try
                End If
            End Using

            Return bValue

        Catch e As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Converts the value to one Byte with CByte, giving 0 when the key or value is missing or the
    ''' number does not fit; a DWORD of 200 yields 200, while 300 overflows and yields 0. The outer
    ''' Catch returns Nothing, which for Byte is also 0.
    ''' </summary>
    Public Function GetRegistrySingleBinaryValue(ByVal regHive As RegistryHive, ByVal keyName As String, ByVal valueName As String, Optional ByVal regView As RegistryView = RegistryView.Registry32) As Byte
        Try
            Dim bValue As Byte = 0

            Using rk As RegistryKey = RegistryKey.OpenBaseKey(regHive, regView).OpenSubKey(keyName)
                If rk Is Nothing Then
                    bValue = 0
                Else
                    Try
                        bValue = CByte(rk.GetValue(valueName))
                    Catch ex As Exception
                        bValue = 0
                    End Try
                End If
            End Using

            Return bValue

        Catch e As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns a value as text, with "" for a missing key, a missing value or any read error;
    ''' unlike GetRegistryValue it never returns an error marker.
    ''' </summary>
    Public Function GetRegistryStringValue(ByVal regHive As RegistryHive, ByVal keyName As String, ByVal valueName As String, Optional ByVal regView As RegistryView = RegistryView.Registry32) As String
        Try
            Dim sValue As String = ""

            Using rk As RegistryKey = RegistryKey.OpenBaseKey(regHive, regView).OpenSubKey(keyName)
                If rk Is Nothing Then
                    sValue = ""
                Else
                    Try
                        If rk.GetValue(valueName) Is Nothing Then
                            sValue = ""
                        Else
                            sValue = rk.GetValue(valueName).ToString
                        End If
                    Catch ex As Exception
                        sValue = ""
                    End Try

                End If
            End Using

            Return sValue

        Catch e As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reads ValueName under KeyName from the given base key, or from HKEY_CURRENT_USER when rk is
    ''' Nothing, opening the subkey read-only. A missing key or value returns DefaultValue. An
    ''' exception is swallowed and falls through the Finally to the last Return, which also gives
    ''' DefaultValue.
    ''' </summary>
    Friend Function GetAnyRegValue(rk As Microsoft.Win32.RegistryKey, ByVal KeyName As String, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        Dim rk2 As Microsoft.Win32.RegistryKey = Nothing
        Dim sDefault As String = DefaultValue

        Try
            If rk Is Nothing Then
                rk = Microsoft.Win32.Registry.CurrentUser
            End If

            rk2 = rk.OpenSubKey(KeyName, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
            If rk2 Is Nothing Then Return DefaultValue

            Dim ValueFld As Object = rk2.GetValue(ValueName)
            If ValueFld Is Nothing Then Return DefaultValue
            Return ValueFld.ToString

        Catch e As Exception
        Finally
            If Not rk2 Is Nothing Then
                rk2.Close()
                rk2 = Nothing
            End If
        End Try

        Return sDefault

    End Function

    ''' <summary>
    ''' Selects a settings location: GetSubKey maps each member to a subkey path, and GetM2FINIValue
    ''' maps the SETTINGS and USER_SETTINGS members to an INI file and section.
    ''' </summary>
    Friend Enum M2FRegType
        MailToFile_SETTINGS
        MailToFile_USER_SETTINGS
        MailToFile_EMAIL_INFO
        FileOpen_SETTINGS
        FileOpen_USER_SETTINGS
        UsersMailToFile_SETTINGS
        MailToFile_root
    End Enum
    ''' <summary>
    ''' Parses a simple INI file into a flat list of section, key and value entries and answers
    ''' lookups from that list. Read must run before GetKeyValue, which otherwise finds nothing and
    ''' returns the default. GetS2MAllFieldValues calls Read itself when the list is empty.
    ''' </summary>
    Friend Class INIReader
        Private Structure INIValue
            Public INI_Section As String
            Public INI_Key As String
            Public INI_Value As String
        End Structure

        Private _INIFile As String = ""
        ''' <summary>
        ''' Search criteria for FindElement. List.Find passes only the element to its predicate, so
        ''' GetKeyValue stores the section and key here before calling Find; the field is shared by
        ''' all lookups on one instance.
        ''' </summary>
        Private _Find As INIValue
        ''' <summary>
        ''' Entries in file order. Read appends without clearing, so calling it twice stores each
        ''' entry twice; Find still returns the first match.
        ''' </summary>
        Private _INIValues As New List(Of INIValue)

        ''' <summary>
        ''' Separates section groups in the string GetS2MAllFieldValues builds, while
        ''' m_ItemSeparator separates a section name from its keys.
        ''' </summary>
        Private m_ListItemSeparator As String = "=@"
        Private m_ItemSeparator As String = "|"

        Public Sub New()

        End Sub
        Public Sub New(ByVal INIFile As String)
            _INIFile = INIFile
        End Sub

        ''' <summary>
        ''' Loads every key=value line into _INIValues and returns True. Returns False when no file
        ''' is set, the file is missing or reading throws, and in the last case REx receives the
        ''' exception. Lines before the first [section] header are skipped, as are lines starting
        ''' with "rem " in any letter case and lines starting with an apostrophe. Only the first '='
        ''' splits a line, so "Path=a=b" gives key "Path" and value "a=b"; keys and values are not
        ''' trimmed.
        ''' </summary>
        Friend Function Read(Optional ByRef REx As Exception = Nothing) As Boolean
            If _INIFile = "" Then Return False
            If Not FileIO.FileSystem.FileExists(_INIFile) Then Return False

            Dim sStr As String = ""
            Dim sLast As String = ""

            Try
                Dim sR As New StreamReader(_INIFile)

                Do
                    sStr = sR.ReadLine
                    If sStr <> "" Then
                        If sStr.Substring(0, 1) = "[" Then
                            ' For "[SETTINGS]" the text between '[' and the first ']' gives
                            ' "SETTINGS"; a header without ']' leaves the previous section in
                            ' force.
                            If sStr.Contains("]") Then sLast = sStr.Substring(1, sStr.IndexOf("]") - 1)
                        Else
                            If sLast <> "" Then
                                If Not sStr.ToLower.StartsWith("rem ") Then
                                    If sStr.Substring(0, 1) <> "'" Then
                                        If sStr.Contains("=") Then
                                            Try
                                                Dim INI As New INIValue
                                                INI.INI_Section = sLast
                                                INI.INI_Key = sStr.Substring(0, sStr.IndexOf("="))
                                                INI.INI_Value = sStr.Substring(sStr.IndexOf("=") + 1)
                                                _INIValues.Add(INI)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not sR.EndOfStream

                sR.Close()

                Return True

            Catch ex As Exception
                REx = ex
                Return False
            End Try

        End Function
        ''' <summary>
        ''' Section and KeyName are compared case-insensitively by FindElement. When nothing
        ''' matches, Find returns an empty INIValue whose Nothing value equals "" in VB, so
        ''' DefaultValue is returned; an entry whose value is empty also yields DefaultValue.
        ''' </summary>
        Friend Function GetKeyValue(ByVal Section As String, ByVal KeyName As String, Optional ByVal DefaultValue As String = "") As String
            _Find.INI_Section = Section
            _Find.INI_Key = KeyName

            Dim FVal As String = _INIValues.Find(AddressOf FindElement).INI_Value
            If FVal = "" Then Return DefaultValue

            Return FVal
        End Function
        Private Function FindElement(ByVal FindIni As INIValue) As Boolean

            If (FindIni.INI_Section.ToLower = _Find.INI_Section.ToLower) AndAlso (FindIni.INI_Key.ToLower = _Find.INI_Key.ToLower) Then
                Return True
            Else
                Return False
            End If
        End Function
        Friend Function GetS2MAllFieldValues() As String
            LastErrorMsg = ""

            Try
                Dim sPair As String = ""

                If _INIValues.Count = 0 Then
                    If Not Read() Then
                        Return ""
                    End If
                End If

                Dim sSec As String = ""
                Dim sKey As String = ""
                Dim sLast As String = ""

                For i As Integer = 0 To _INIValues.Count - 1

                    sSec = _INIValues.Item(i).INI_Section
                    sKey = _INIValues.Item(i).INI_Key

                    If sLast = "" Then
                        sLast = sSec
                        sPair &= sSec & m_ItemSeparator & sKey
                    Else
                        If sLast = sSec Then
                            sPair &= m_ItemSeparator & sKey
                        Else
                            sLast = sSec
                            sPair &= m_ListItemSeparator & sSec & m_ItemSeparator & sKey
                        End If
                    End If

                Next i

                Return sPair

            Catch e As Exception
                LastErrorMsg = "GetS2MAllFieldValues: " & e.Message
                Return ""
            End Try

        End Function
        ''' <summary>
        ''' These two accessors expose the separators so callers can split the GetS2MAllFieldValues
        ''' string.
        ''' </summary>
        Friend Function ListItemSeparator() As String
            Return m_ListItemSeparator
        End Function
        Friend Function ItemSeparator() As String
            Return m_ItemSeparator
        End Function

    End Class

    ''' <summary>
    ''' Resolves a setting with the registry taking precedence: the INI value, or DefaultValue,
    ''' becomes the fallback for GetM2FRegValue. With ReadIniFirst, a non-empty INI value wins
    ''' outright. An INI value containing '%' is replaced by a non-empty DefaultValue, which is also
    ''' written to the registry. For example, INI "%TEMP%\out" with default "C:\out" overwrites the
    ''' registry value with "C:\out", and that is what gets returned.
    ''' </summary>
    Friend Function GetM2FRegINIValue(RegKey As M2FRegType, KeyName As String, Optional DefaultValue As String = "", Optional ReadIniFirst As Boolean = False, Optional ByRef REx As Exception = Nothing) As String
        Try
            Dim sValue As String = GetM2FINIValue(RegKey, KeyName, DefaultValue)
            If ReadIniFirst Then
                If sValue <> "" Then
                    Return sValue
                End If
            End If

            If sValue.Contains("%") Then
                If DefaultValue <> "" Then
                    sValue = DefaultValue
                    SetM2FRegValue(RegKey, KeyName, DefaultValue)
                End If
            End If

            Return GetM2FRegValue(RegKey, KeyName, sValue)

        Catch ex As Exception
            REx = ex
            Return DefaultValue
        End Try
    End Function
    ''' <summary>
    ''' Deletes KeyName from the type's subkey under HKEY_CURRENT_USER; errors inside DelRegValue
    ''' are handled there.
    ''' </summary>
    Friend Sub DeleteM2FRegValue(RegKey As M2FRegType, KeyName As String, Optional ByRef REx As Exception = Nothing)
        Try
            DelRegValue(RegKey, KeyName)

        Catch ex As Exception
            REx = ex
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the value only when it is present, since DeleteValue throws on a missing name; this
    ''' always works under HKEY_CURRENT_USER.
    ''' </summary>
    Private Sub DelRegValue(RegKey As M2FRegType, KeyName As String)
        Dim rkx As Microsoft.Win32.RegistryKey = Nothing

        Try
            rkx = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            If Not rkx Is Nothing Then
                If Not rkx.GetValue(KeyName) Is Nothing Then
                    rkx.DeleteValue(KeyName)
                End If
            End If

        Catch ex As Exception
        Finally
            If Not rkx Is Nothing Then
                rkx.Close()
                rkx = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' True when the type's subkey under HKEY_CURRENT_USER exists and holds at least one value. A
    ''' missing key gives False, as does an error such as lacking write access for the writable
    ''' open.
    ''' </summary>
    Friend Function M2FRegHasValues(RegKey As M2FRegType) As Boolean
        Try
            Using rkx As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
                If rkx Is Nothing Then Return False

                Return rkx.ValueCount > 0
            End Using

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Reads KeyName from the type's subkey, relative to rk or to HKEY_CURRENT_USER when rk is
    ''' Nothing. The UsersMailToFile_SETTINGS path is relative to HKEY_USERS, so reading it needs
    ''' Registry.Users passed as rk. A missing key, a missing value or an empty string returns
    ''' DefaultValue; exceptions go to REx and fall through to the final Return.
    ''' </summary>
    Friend Function GetM2FRegValue(RegKey As M2FRegType, KeyName As String, Optional DefaultValue As String = "", Optional ByVal rk As Microsoft.Win32.RegistryKey = Nothing, Optional ByRef REx As Exception = Nothing) As String
        Dim rk2 As Microsoft.Win32.RegistryKey = Nothing
        Dim sDefault As String = DefaultValue

        Try
            If rk Is Nothing Then rk = Microsoft.Win32.Registry.CurrentUser
            rk2 = rk.OpenSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
            If rk2 Is Nothing Then Return DefaultValue

            Dim ValueFld As String = rk2.GetValue(KeyName)
            If ValueFld = "" Then Return DefaultValue
            Return ValueFld

        Catch ex As Exception
            REx = ex
        Finally
            If Not rk2 Is Nothing Then
                rk2.Close()
                rk2 = Nothing
            End If
        End Try

        Return sDefault

    End Function
    ''' <summary>
    ''' Writes KeyName into the type's subkey, creating the subkey when missing.
    ''' UsersMailToFile_SETTINGS is written under HKEY_USERS and every other type under
    ''' HKEY_CURRENT_USER. Returns True unless an exception occurs, which is passed back in REx, and
    ''' the key is closed in Finally on every path.
    ''' </summary>
    Friend Function SetM2FRegValue(RegKey As M2FRegType, KeyName As String, KeyValue As String, Optional ByVal ValueKind As Microsoft.Win32.RegistryValueKind = Microsoft.Win32.RegistryValueKind.String, Optional ByRef REx As Exception = Nothing) As Boolean
        Dim rk As Microsoft.Win32.RegistryKey = Nothing

        Try
            If RegKey = M2FRegType.UsersMailToFile_SETTINGS Then
                rk = Registry.Users.OpenSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
                If rk Is Nothing Then
                    rk = Registry.Users.CreateSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
                End If
            Else
                rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
                If rk Is Nothing Then
                    rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(GetSubKey(RegKey), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
                End If
            End If

            If Not rk Is Nothing Then
                rk.SetValue(KeyName, KeyValue, ValueKind)
            End If
            Return True

        Catch ex As Exception
            REx = ex
            Return False
        Finally
            If Not rk Is Nothing Then
                rk.Close()
                rk = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Returns DefaultValue when the type has no INI mapping, when the file is missing or
    ''' unreadable, or when the key is absent or empty. FileOpen types use FileOpen.ini beside the
    ''' executing assembly. MailToFile_SETTINGS and MailToFile_USER_SETTINGS use M2F_IniFile in the
    ''' AppDomain base directory, and the type also picks the section.
    ''' </summary>
    Friend Function GetM2FINIValue(RegKey As M2FRegType, KeyName As String, Optional DefaultValue As String = "", Optional ByRef REx As Exception = Nothing) As String
        Dim Ini As INIReader = Nothing

        Try
            Dim sPath As String = ""
            Dim sFile As String = ""
            Dim sSect As String = ""

            If RegKey = M2FRegType.FileOpen_SETTINGS Or RegKey = M2FRegType.FileOpen_USER_SETTINGS Then
                sPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
                sFile = "FileOpen.ini"

                ' Clearing sPath marks the file as missing, which the check after the branches
                ' turns into DefaultValue.
                If Not System.IO.File.Exists(GetDir(sPath) & sFile) Then
                    sPath = ""
                End If

                If RegKey = M2FRegType.FileOpen_SETTINGS Then
                    sSect = "SETTINGS"
                ElseIf RegKey = M2FRegType.FileOpen_USER_SETTINGS Then
                    sSect = "USER_SETTINGS"
                End If

            ElseIf RegKey = M2FRegType.MailToFile_SETTINGS Or RegKey = M2FRegType.MailToFile_USER_SETTINGS Then
                sPath = GetDir(System.AppDomain.CurrentDomain.BaseDirectory)
                sFile = M2F_IniFile

                If Not System.IO.File.Exists(sPath & sFile) Then
                    sPath = ""
                End If

                If RegKey = M2FRegType.MailToFile_SETTINGS Then
                    sSect = "SETTINGS"
                ElseIf RegKey = M2FRegType.MailToFile_USER_SETTINGS Then
                    sSect = "USER_SETTINGS"
                ElseIf RegKey = M2FRegType.MailToFile_EMAIL_INFO Then
                    sSect = "EMAIL_INFO"
                End If
            Else
                Return DefaultValue
            End If

            If sPath = "" Or sSect = "" Then Return DefaultValue

            ' A fresh reader per call means the file is parsed on every lookup.
            Ini = New INIReader(GetDir(sPath) & sFile)
            Dim sValue As String = DefaultValue

            ' When Read fails, the DefaultValue preset above is returned.
            If Ini.Read() Then
                sValue = Ini.GetKeyValue(sSect, KeyName, DefaultValue).ToString
            End If

            Return sValue

        Catch ex As Exception
            REx = ex
            Return DefaultValue
        Finally
            Ini = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Paths are relative to a hive root: HKEY_USERS for the .DEFAULT entry, and HKEY_CURRENT_USER
    ''' for most callers. An unmapped type yields "".
    ''' </summary>
    Private Function GetSubKey(RType As M2FRegType) As String

        Select Case RType
            Case M2FRegType.MailToFile_SETTINGS
                Return "Software\\MailToFile\\SETTINGS"
            Case M2FRegType.MailToFile_USER_SETTINGS
                Return "Software\\MailToFile\\USER_SETTINGS"
            Case M2FRegType.MailToFile_EMAIL_INFO
                Return "Software\\MailToFile\\EMAIL_INFO"
            Case M2FRegType.MailToFile_root
                Return "Software\\MailToFile"
            Case M2FRegType.FileOpen_SETTINGS
                Return "Software\\FileOpen\\SETTINGS"
            Case M2FRegType.FileOpen_USER_SETTINGS
                Return "Software\\FileOpen\\USER_SETTINGS"
            Case M2FRegType.UsersMailToFile_SETTINGS
                Return ".DEFAULT\\Software\\MailToFile\\SETTINGS"
            Case Else
                Return ""
        End Select

    End Function
    Friend Function GetDir(InitialDir As String, Optional IncludingBackSlash As Boolean = True, Optional SlashChar As String = "\") As String
        Try
            Dim sDir As String = InitialDir.Trim
            If sDir = "" Then Return ""

            If InitialDir.StartsWith("https") Then
                SlashChar = vbSlash
            End If
            If InitialDir.StartsWith("//") Then
                SlashChar = vbSlash
            End If

            If IncludingBackSlash Then
                If Not sDir.EndsWith(SlashChar) Then sDir &= SlashChar
            Else
                If sDir.EndsWith(SlashChar) Then sDir = sDir.Substring(0, sDir.Length - 1)
            End If

            Return sDir

        Catch ex As Exception
            Return InitialDir
        End Try
    End Function
    ''' <summary>
    ''' Returns the message from the latest GetRegistryValue or GetS2MAllFieldValues call, or "" if
    ''' that call succeeded.
    ''' </summary>
    Friend Function LastRegistryError() As String
        Return LastErrorMsg
    End Function

End Module
