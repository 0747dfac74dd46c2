' Wraps Windows registry reads and writes in functions that never throw: on an exception they
' return a default, False or an empty string and keep the exception message for GetLastError.
' Reads open the hive in the 64-bit or 32-bit view according to the OS. Writes go through
' GetHiveName, which creates the subkey and supplies the root name that SetValue needs in its
' path. The Outlook version is read from the CurVer key under the classes root, then under HKLM,
' and is cached after the first successful read.
Imports System.Security
Imports Microsoft.Win32

Module modRegistryNew
#Region "Declarations-Globals"
    ''' <summary>
    ''' Shared by every function. Most functions clear it on entry, and SetRegistryValue's call to
    ''' GetHiveName clears it again, so it holds only the latest failure.
    ''' </summary>
    Private LastErrorMsg As String = ""

    ''' <summary>
    ''' Stays empty until a version is read successfully. After that it is returned without touching
    ''' the registry.
    ''' </summary>
    Private m_OulookVersion As String = ""

#End Region

    Friend Function GetRegistryValue(ByVal regHive As RegistryHive, ByVal regpath As String, ByVal valueName As String, Optional ByVal defaultValue As Object = Nothing, Optional ByRef ValueType As RegistryValueKind = RegistryValueKind.Unknown) As Object

        Dim key As RegistryKey = Nothing
        LastErrorMsg = ""
        Try
            Dim value As Object = Nothing
            ' The view follows the OS bitness, not the process bitness, so a 32-bit process on
            ' 64-bit Windows still reads the 64-bit view.
            Using regkey As RegistryKey = RegistryKey.OpenBaseKey(regHive, IIf(Environment.Is64BitOperatingSystem,
                                                                               RegistryView.Registry64, RegistryView.Registry32))
                If Not regkey Is Nothing Then
                    ' The key is opened read-only and declared outside the Using, so the Finally
                    ' block closes it even when a Return runs inside.
                    key = regkey.OpenSubKey(regpath, False)
                    If Not key Is Nothing Then
                        value = key.GetValue(valueName)
                        If Not value Is Nothing Then
                            ' The kind is only set when the value exists, so otherwise ValueType
                            ' keeps whatever the caller passed in.
                            ValueType = key.GetValueKind(valueName)
                        End If
                        If value Is Nothing Then
                            Return defaultValue
                        Else
                            Return value
                        End If
                    End If
                End If
            End Using
            ' Reached when the subkey does not exist.
            Return defaultValue

        Catch exError As Exception
            LastErrorMsg = exError.Message
            Return defaultValue
        Finally
            If Not key Is Nothing Then
                key.Close()
            End If
        End Try
    End Function

    Friend Function GetRegistryOulookVersion(Optional ByVal defaultValue As String = "14.0") As String
        LastErrorMsg = ""

        Try
            If m_OulookVersion <> "" Then
                Return m_OulookVersion
            End If
            ' An empty value name reads the key's default value.
            Dim tmpValue As Object = GetRegistryValue(RegistryHive.ClassesRoot, "Outlook.Application\CurVer", "")
            If tmpValue Is Nothing Then
                tmpValue = GetRegistryValue(RegistryHive.LocalMachine, "SOFTWARE\Classes\Outlook.Application\CurVer", "")
            End If
            If tmpValue IsNot Nothing Then
                ' For example, "Outlook.Application.16" becomes "16" (the text after the last
                ' dot), and then "16.0" below.
                If tmpValue.ToString.StartsWith("Outlook.Application") Then
                    tmpValue = tmpValue.ToString.Substring(tmpValue.ToString.LastIndexOf(".") + 1)
                Else
                    ' Otherwise the text before the first dot is kept. If there is no dot,
                    ' Substring throws and the caller gets defaultValue.
                    tmpValue = tmpValue.ToString.Substring(0, tmpValue.IndexOf("."))
                End If
            End If
            If tmpValue IsNot Nothing Then
                tmpValue = tmpValue.ToString & ".0"
            End If
            ' If both reads gave Nothing, ToString raises an exception here. The Catch then
            ' returns defaultValue and the cache stays empty.
            m_OulookVersion = tmpValue.ToString
            Return tmpValue.ToString
        Catch exError As Exception
            LastErrorMsg = exError.Message
            Return defaultValue
        End Try
    End Function

    Friend Function SetRegistryValue(ByVal hive As RegistryHive, ByVal subKeyPath As String, ByVal valueName As String, ByVal KeyValue As Object, Optional ByVal ValueKind As Microsoft.Win32.RegistryValueKind = Microsoft.Win32.RegistryValueKind.String) As Boolean
        LastErrorMsg = ""

        Dim tmpHiveName As String = ""
        Try
            tmpHiveName = GetHiveName(hive, subKeyPath)
            If tmpHiveName = "" Then
                Return False
            End If

            ' The full path starts with the root name that GetHiveName returned, for example
            ' "HKEY_CURRENT_USER\" followed by the subkey.
            My.Computer.Registry.SetValue(tmpHiveName & "\" & subKeyPath, valueName, KeyValue, ValueKind)
            Return True

        Catch exError As Exception
            LastErrorMsg = exError.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the subkey as a side effect before returning the root name. A hive not listed below,
    ''' or a failed create (for example no write access to HKLM), yields "", which SetRegistryValue
    ''' treats as failure.
    ''' </summary>
    Friend Function GetHiveName(ByVal hive As RegistryHive, Optional ByVal subKeyPath As String = "") As String
        LastErrorMsg = ""
        Try
            Select Case hive
                Case RegistryHive.ClassesRoot
                    If subKeyPath <> "" Then
                        ' The Using body is empty: the key is created and its handle is released
                        ' at once.
                        Using createdKey As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(subKeyPath)
                        End Using
                    End If
                    Return "HKEY_CLASSES_ROOT"

                Case RegistryHive.CurrentConfig
                    If subKeyPath <> "" Then
                        Using createdKey As RegistryKey = My.Computer.Registry.CurrentConfig.CreateSubKey(subKeyPath)
                        End Using
                    End If
                    Return "HKEY_CURRENT_CONFIG"

                Case RegistryHive.CurrentUser
                    If subKeyPath <> "" Then
                        Using createdKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(subKeyPath)
                        End Using
                    End If
                    Return "HKEY_CURRENT_USER"

                Case RegistryHive.LocalMachine
                    If subKeyPath <> "" Then
                        Using createdKey As RegistryKey = My.Computer.Registry.LocalMachine.CreateSubKey(subKeyPath)
                        End Using
                    End If
                    Return "HKEY_LOCAL_MACHINE"

                Case RegistryHive.Users
                    If subKeyPath <> "" Then
                        Using createdKey As RegistryKey = My.Computer.Registry.Users.CreateSubKey(subKeyPath)
                        End Using
                    End If
                    Return "HKEY_USERS"
                Case Else
                    Return ""
            End Select

        Catch exError As Exception
            LastErrorMsg = exError.Message
            Return ""
        End Try
    End Function

    Friend Function RenameSubKey(ByVal RegPath As String, ByVal OldValueName As String, ByVal NewKeyName As String) As Boolean
        Try
            ' Works on a value inside a key under HKEY_CURRENT_USER. A missing key gives Nothing,
            ' so the next line throws and the function returns False. It does not clear
            ' LastErrorMsg, so after a success GetLastError can still show an older message.
            Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegPath, RegistryKeyPermissionCheck.ReadWriteSubTree)
                Dim ValueData As Object = Key.GetValue(OldValueName)
                Dim ValueKind As RegistryValueKind = Key.GetValueKind(OldValueName)
                ' The new value is written before the old one is deleted, so a failed write leaves
                ' the original data in place.
                Key.SetValue(NewKeyName, ValueData, ValueKind)
                Key.DeleteValue(OldValueName)
                Return True
            End Using

        Catch exError As Exception
            LastErrorMsg = exError.Message
            Return False
        End Try
    End Function

    Friend Function GetLastError() As String
        Return LastErrorMsg
    End Function
End Module
