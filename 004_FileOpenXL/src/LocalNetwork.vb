' Checks whether local and network folders can be reached and, when a mapped drive letter is
' missing, tries to reconnect it from the user's registry. foDirectoryExists and CheckDrives are
' the entry points. UNC paths are judged by their share root, while drive paths whose root is
' missing go to ForceMapping. ForceMapping gets the letter from GetDriveLetter, looks up the
' remote path through GetMapping and GetRegKeyValue, and runs net.exe use to reconnect it. Each
' function catches its own exceptions, logs them and returns a fallback value instead of throwing.
Imports System.IO
Imports Library
Imports Microsoft.Win32

Module LocalNetwork

    ''' <summary>
    ''' These are the predefined Win32 registry root handle values. HKeys_Enum reuses them so
    ''' callers can name a root, and the Select Case blocks turn each one into the matching .NET
    ''' Registry root key.
    ''' </summary>
    Private Const HKEY_CLASSES_ROOT = &H80000000
    Private Const HKEY_CURRENT_USER = &H80000001
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_USERS = &H80000003

    Public Enum HKeys_Enum
        CLASSES_ROOT = HKEY_CLASSES_ROOT
        CURRENT_USER = HKEY_CURRENT_USER
        LOCAL_MACHINE = HKEY_LOCAL_MACHINE
        Users = HKEY_USERS
    End Enum

    Public Const pComputer As String = "Computer\"
    ''' <summary>
    ''' Returns True if at least one entry can be reached or was remapped. Entries starting with \\
    ''' are checked at their share root; others are tested on their first three characters, so
    ''' "X:\data" tests "X:\". An entry shorter than three characters makes Substring throw, and the
    ''' Catch then returns False for the whole list.
    ''' </summary>
    Public Function CheckDrives(ByRef DrivesAndPaths As List(Of String)) As Boolean
        Dim c As Boolean
        Dim d As Boolean = True
        Try
            c = False
            ' An empty or missing list is logged and counts as not found.
            If DrivesAndPaths Is Nothing OrElse DrivesAndPaths.Count = 0 Then
                Logger.Error_("CheckDrives", "Argument 'DrivesAndPaths' is Empty or Nothing!!")
                Return False
            End If
            For Each PathName In DrivesAndPaths
                If PathName.StartsWith("\\") Then
                    c = c Or CheckNetworkPath(PathName)
                Else
                    If Directory.Exists(PathName.Substring(0, 3)) Then
                        c = c Or d
                    Else
                        Logger.Value("CheckDrives > PathName (DOES NOT EXIST)", PathName)
                        c = c Or ForceMapping(PathName)
                    End If
                End If
            Next
            Return c
        Catch ex As Exception
            Logger.Error_("CheckDrives", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Packs up to five names into a list in argument order, skipping empty strings, so a single
    ''' path can be handed to CheckDrives.
    ''' </summary>
    Public Function DriveList(Drive1 As String, Optional Drive2 As String = "", Optional Drive3 As String = "", Optional Drive4 As String = "", Optional Drive5 As String = "") As List(Of String)
        Dim c As New List(Of String)
        Try
            If Drive1 <> "" Then c.Add(Drive1)
            If Drive2 <> "" Then c.Add(Drive2)
            If Drive3 <> "" Then c.Add(Drive3)
            If Drive4 <> "" Then c.Add(Drive4)
            If Drive5 <> "" Then c.Add(Drive5)

            Return c
        Catch ex As Exception
            Logger.Error_("DriveList", ex.Message)
            Return c
        End Try
    End Function
    ''' <summary>
    ''' Tries to reconnect the drive letter of PathName from its stored mapping. Returns True at
    ''' once if the folder already exists, and False when no letter or mapping is found. For
    ''' example, "\\srv\x" yields no letter, GetMapping then gets "" and returns "", and the method
    ''' stops there.
    ''' </summary>
    Friend Function ForceMapping(ByRef PathName As String) As Boolean
        Try
            Dim driveLetter As String = GetDriveLetter(PathName)
            Dim tqs As String
            Dim prt As Double
            Dim cnt As Integer = 0
            Logger.MethodTrace("ForceMapping", True)
            Logger.Value("PathName", PathName)
            If Directory.Exists(PathName) Then
                Logger.Log("Folder '" & PathName & "' bestaat gewoon!!")
                Return True
            End If
            Logger.Value("DriveLetter", driveLetter)
            Dim mapping As String = GetMapping(driveLetter)
            If mapping = "" Then
                Logger.Log("Drive '" & driveLetter & "' niet gevonden in registry!!")
                Return False
            End If

            ' The command is built from the System folder path passed through GetDir, then
            ' "net.exe use", the drive letter with a colon, and the remote path read from the
            ' registry.
            tqs = GetDir(Environment.GetFolderPath(Environment.SpecialFolder.System), True)
            tqs = tqs + "net.exe use " & driveLetter & ": " & mapping
            Logger.Log("EXECUTING: " & tqs)
            ' Shell starts net.exe without waiting. The command is run once and checked every
            ' 100 ms, at least five times and while net.exe still runs (at most 30 s), and stops
            ' early once the drive letter appears. DoEvents keeps the form responsive.
            Do
                ' Shell returns the started process id, or 0 if nothing started.
                If cnt = 0 Then prt = Shell(tqs, AppWinStyle.Hide)
                If prt <> 0 Then
                    Application.DoEvents()
                    If LogicalDriveExists(driveLetter) Then Exit Do
                End If

                Threading.Thread.Sleep(100)
                Application.DoEvents()
                cnt += 1
            Loop Until cnt = 300 OrElse (cnt >= 5 AndAlso Not Process.GetProcesses().Any(Function(p) p.Id = CInt(prt)))
            Logger.Value("TaskID", prt.ToString)
            Logger.Value("loops", (cnt + 1).ToString)
            ' These entries record whether the drive root and letter are visible after the wait;
            ' they do not change the result.
            Logger.Value("Directory.Exists(" & PathName.Substring(0, 3).ToString & ")", Directory.Exists(PathName.Substring(0, 3)).ToString)
            Logger.Value("Drive.Exists(" & PathName.Substring(0, 1).ToString & ")", LogicalDriveExists(PathName.Substring(0, 1)).ToString)

            ' True only means net.exe was started. The drive may still be missing.
            Return prt <> 0

        Catch ex As Exception
            Logger.Error_("", ex.Message)
        Finally
            Logger.MethodTrace("ForceMapping", False)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Compares against Environment.GetLogicalDrives, whose entries look like "X:\". Only the first
    ''' character matters, and a string argument arrives here as its first character through the
    ''' Char parameter.
    ''' </summary>
    Private Function LogicalDriveExists(DriveLetter As Char) As Boolean
        Try
            DriveLetter = Char.ToUpper(DriveLetter)
            Return Environment.GetLogicalDrives().Any(Function(drive) drive.StartsWith(DriveLetter))
        Catch ex As Exception
            Logger.Error_("LogicalDriveExists", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the RemotePath value of Network\&lt;letter&gt; under HKEY_CURRENT_USER, the default
    ''' root of GetRegKeyValue. The full argument is tried first, then the lowercase and uppercase
    ''' first letter, so "x:" tries "Network\x:", "Network\x" and "Network\X" in turn. Returns ""
    ''' when the first character is not a letter or no value is found.
    ''' </summary>
    Public Function GetMapping(ByRef PathOrDrive As String) As String
        Try
            Dim driveLetter As String = PathOrDrive
            Dim drvKey = "Network\" & driveLetter
            Dim mapping As String = ""
            If driveLetter = "" Then Return ""
            driveLetter = Left(driveLetter, 1)
            If Not (driveLetter.ToUpper >= "A" And driveLetter.ToUpper <= "Z") Then Return ""
            mapping = GetRegKeyValue(drvKey, "RemotePath")
            If mapping = "" Then
                drvKey = "Network\" & driveLetter.ToLower
                mapping = GetRegKeyValue(drvKey, "RemotePath")
            End If
            If mapping = "" Then
                drvKey = "Network\" & driveLetter.ToUpper
                mapping = GetRegKeyValue(drvKey, "RemotePath")
            End If
            Return mapping
        Catch ex As Exception
            Logger.Error_("GetMapping", ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Keeps only the server and share part of a UNC path. "\\srv\share\dir\f.xlsx" splits into "",
    ''' "", "srv", "share" and further parts, and the first four are joined back as "\\srv\share\".
    ''' Input without a leading \\ or with fewer than four parts gives "".
    ''' </summary>
    Public Function GetNetworkPath(NetworkPath As String) As String
        Try
            If NetworkPath.StartsWith("\\") = False Then Return ""
            Dim elements() As String = NetworkPath.Split("\"c)
            Dim PathName As String = ""
            If elements.Length < 4 Then Return ""
            For i As Integer = 0 To 3
                PathName += elements(i) & "\"
            Next
            Return PathName
        Catch ex As Exception
            Logger.Error_("GetNetworkPath", ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Whether a UNC path can be reached is judged by its share root, not by the full path.
    ''' </summary>
    Private Function CheckNetworkPath(NetworkPath As String) As Boolean
        Try

            Dim pa As String = GetNetworkPath(NetworkPath)
            If pa = "" Then Return False
            Return Directory.Exists(pa)

        Catch ex As Exception
            Logger.Error_("CheckNetworkPath", ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns PathName when it or its GetDir form exists. Otherwise it sets Shortened and walks
    ''' upward, cutting pa at its last backslash until an existing folder is found. If pa is
    ''' "C:\a\b\c" and only "C:\a" exists, the result is GetDir("C:\a", True). Errors return
    ''' PathName unchanged.
    ''' </summary>
    Friend Function CheckPath(PathName As String, Optional ByRef Shortened As Boolean = False) As String
        Try
            Dim pa As String = GetDir(PathName)


            If Directory.Exists(pa) Then Return PathName
            Dim testDir As New DirectoryInfo(PathName)
            If testDir.Exists = True Then Return PathName
            Shortened = True
            Dim i As Integer = pa.LastIndexOf("\")
            Do While i > 0
                pa = pa.Substring(0, i)
                If Directory.Exists(pa) Then
                    Return GetDir(pa, True)
                End If

                i = pa.LastIndexOf("\")
            Loop

            Return GetDir(pa, True)
        Catch ex As Exception
            Logger.Error_("CheckPath", ex.Message)
            Return PathName
        End Try
    End Function

    ''' <summary>
    ''' Opens Key_Name read-only under the root chosen by hKey and returns the named value.
    ''' DefaultValue comes back when the root is unknown, the key or value is missing, or an error
    ''' occurs. Both keys are closed in Finally.
    ''' </summary>
    Public Function GetRegKeyValue(Key_Name As String, Subkey_Name As String, Optional ByRef hKey As HKeys_Enum = HKeys_Enum.CURRENT_USER, Optional DefaultValue As String = "") As String
        Dim rkey As RegistryKey = Nothing
        Dim newRootKey As RegistryKey = Nothing
        Try

            Select Case hKey
                Case HKeys_Enum.CLASSES_ROOT
                    rkey = Registry.ClassesRoot
                Case HKeys_Enum.CURRENT_USER
                    rkey = Registry.CurrentUser
                Case HKeys_Enum.LOCAL_MACHINE
                    rkey = Registry.LocalMachine
                Case HKeys_Enum.Users
                    rkey = Registry.Users
                Case Else
                    Return DefaultValue
            End Select

            newRootKey = rkey.OpenSubKey(Key_Name)
            If newRootKey Is Nothing Then Return DefaultValue
            Return newRootKey.GetValue(Subkey_Name, DefaultValue)
        Catch ex As Exception
            Logger.Error_("GetRegKeyValue", ex.Message)
            Return DefaultValue
        Finally
            If newRootKey IsNot Nothing Then
                newRootKey.Close()
                newRootKey = Nothing
            End If
            If rkey IsNot Nothing Then
                rkey.Close()
                rkey = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Writes SetValue as a REG_SZ string under a key that already exists, opened for writing. A
    ''' missing key or unknown root returns False instead of creating anything, and errors log the
    ''' message with its HResult.
    ''' </summary>
    Public Function SetRegKeyValue(Key_Name As String, Subkey_Name As String, ByRef hKey As HKeys_Enum, SetValue As String) As Boolean
        Dim rkey As RegistryKey = Nothing
        Dim newRootKey As RegistryKey = Nothing
        Try

            Select Case hKey
                Case HKeys_Enum.CLASSES_ROOT
                    rkey = Registry.ClassesRoot
                Case HKeys_Enum.CURRENT_USER
                    rkey = Registry.CurrentUser
                Case HKeys_Enum.LOCAL_MACHINE
                    rkey = Registry.LocalMachine
                Case HKeys_Enum.Users
                    rkey = Registry.Users
                Case Else
                    Return False
            End Select

            newRootKey = rkey.OpenSubKey(Key_Name, True)
            If newRootKey Is Nothing Then Return False
            newRootKey.SetValue(Subkey_Name, SetValue, RegistryValueKind.String)
            Return True
        Catch ex As Exception
            Logger.Error_("SetRegKeyValue: " & ex.Message, CStr(ex.HResult))
            Return False
        Finally

            If newRootKey IsNot Nothing Then
                newRootKey.Close()
                newRootKey = Nothing
            End If
            If rkey IsNot Nothing Then
                rkey.Close()
                rkey = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns the first character as a drive letter only when it is a letter and the second
    ''' character is not a lowercase letter. So "x:\data" gives "X" (or "x" when UpperCase is
    ''' False), while "\\srv" and "abc" give "".
    ''' </summary>
    Friend Function GetDriveLetter(ByRef PathName As String, Optional ByRef UpperCase As Boolean = True) As String
        Try
            If PathName = "" Then Return ""
            Dim DriveLetter As String = Left(LCase(PathName), 1)
            If Asc(DriveLetter) < Asc("a") Or Asc(DriveLetter) > Asc("z") Then Return ""
            If Len(PathName) >= 2 Then
                If Asc(Mid(PathName, 2, 1)) >= Asc("a") And Asc(Mid(PathName, 2, 1)) <= Asc("z") Then Return ""
            End If
            If UpperCase Then
                Return UCase(DriveLetter)
            End If

            Return DriveLetter
        Catch ex As Exception
            Logger.Error_("GetDriveLetter", ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' A missing directory goes to CheckDrives, which may remap its drive, and is then checked again.
    ''' </summary>
    Friend Function foDirectoryExists(DirName As String) As Boolean
        Try
            If FileIO.FileSystem.DirectoryExists(DirName) = True Then
                Return True
            Else
                Dim drvs As List(Of String) = DriveList(DirName)
                ' AndAlso skips the recheck when nothing was reachable or remapped. The recheck is
                ' still needed because CheckDrives can return True for an existing drive root or a
                ' started net.exe while the folder itself is missing.
                Return CheckDrives(drvs) AndAlso FileIO.FileSystem.DirectoryExists(DirName)
            End If
        Catch ex As Exception
            Logger.Error_("foDirectoryExists", ex.Message)
            Return False
        End Try
    End Function

End Module
