' Checks whether configured drive paths, UNC paths and https addresses are reachable, and tries to
' reconnect mapped network drives that are missing. CheckDrives walks a list that DriveList can
' build. For a drive path that is not found, it calls RepairDrive, which finds the drive's remote
' path under the current user's Network registry key through GetDriveRemotePath and
' GetRegKeyValue, runs net.exe use hidden, and polls DriveExists. RootPath and GetNetworkShareBase
' cut a path down to its drive or share root for these existence checks.
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading

Module LocalNetwork
    ''' <summary>
    ''' Same handle values as the members of HKeys_Enum.
    ''' </summary>
    Private Const HKEY_CLASSES_ROOT = &H80000000
    Private Const HKEY_CURRENT_USER = &H80000001
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_USERS = &H80000003

    ''' <summary>
    ''' Returns True when at least one entry is reachable or could be reconnected, not when all of
    ''' them are; a null or empty list returns False at once.
    ''' </summary>
    Public Function CheckDrives(ByRef DrivesAndPaths As List(Of String)) As Boolean

        Dim Result As Boolean = True
        Try
            Dim ErrMsg As String
            Dim Item As String
            Dim AnyFoundOK As Boolean = False
            If DrivesAndPaths Is Nothing OrElse DrivesAndPaths.Count = 0 Then
                ErrMsg = "Argument 'DrivesAndPaths' is Empty or Nothing!!"
                LogMessage(ErrMsg)
                Return False
            End If


            For Each Item In DrivesAndPaths
                ' Result stays True throughout, so https entries count as reachable without any
                ' check.
                If Item.ToLower.StartsWith("https") Then
                    AnyFoundOK = AnyFoundOK Or Result
                ElseIf Item.StartsWith("\\") Then
                    AnyFoundOK = AnyFoundOK Or Directory.Exists(Item)

                ElseIf RootPathExists(Item) Then
                    AnyFoundOK = AnyFoundOK Or Result
                Else
                    PublicValues.LogValue("CheckDrives > x0223 (DOES NOT EXIST)", Item)
                    ' RepairDrive takes the entry ByRef, so it works on the list element passed
                    ' in.
                    AnyFoundOK = AnyFoundOK Or RepairDrive(Item)
                End If
            Next

            Return AnyFoundOK
        Catch ex As Exception
            PublicValues.LogError(ex.Message)
            Return False
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Collects up to five paths in argument order, skipping empty ones; each is passed through
    ''' M2FLib.ResolvePath. Any exception discards the entries gathered so far and yields an empty
    ''' list.
    ''' </summary>
    Public Function DriveList(ByVal Drive1 As String, Optional ByVal Drive2 As String = "", Optional ByVal Drive3 As String = "", Optional ByVal Drive4 As String = "", Optional ByVal Drive5 As String = "") As List(Of String)
        Dim oDriveList As List(Of String) = New List(Of String)
        Try

            If Drive1 <> "" Then oDriveList.Add(M2FLib.ResolvePath(Drive1))
            If Drive2 <> "" Then oDriveList.Add(M2FLib.ResolvePath(Drive2))
            If Drive3 <> "" Then oDriveList.Add(M2FLib.ResolvePath(Drive3))
            If Drive4 <> "" Then oDriveList.Add(M2FLib.ResolvePath(Drive4))
            If Drive5 <> "" Then oDriveList.Add(M2FLib.ResolvePath(Drive5))
            Return oDriveList
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "DriveList")
            Return New List(Of String)
        End Try
    End Function
    ''' <summary>
    ''' Returns True if the folder already exists; otherwise it tries to remap its drive letter.
    ''' Paths shorter than three characters, or not of the form "X:\", return False. An empty path
    ''' throws on Substring and is caught, so it also returns False.
    ''' </summary>
    Friend Function RepairDrive(ByRef FolderPath As String) As Boolean
        Try
            ' try to read DriveLetter in the registry for this letter
            Dim DriveLetter As String = FolderPath.Substring(0, 1)
            Dim RemotePath As String
            Dim TaskId As Double
            Dim attempts As Integer = 0
            PublicValues.LogMethod("x0217", True)
            PublicValues.LogValue("x0223", FolderPath)
            If Directory.Exists(FolderPath) Then
                LogMessage("Folder '" & FolderPath & "' bestaat gewoon!!")
                Return True
            End If
            If FolderPath.Length < 3 Then
                Return False
            End If
            If FolderPath.StartsWith("\\") Then Return Directory.Exists(FolderPath)
            If FolderPath.Substring(1, 2) <> ":\" Then Return False
            PublicValues.LogValue("DriveLetter", DriveLetter)
            ' Only the single drive letter is passed, so GetDriveRemotePath looks under
            ' Network\<letter>.
            RemotePath = GetDriveRemotePath(DriveLetter)
            If RemotePath = "" Then
                LogMessage("Drive '" & DriveLetter & "' niet gevonden in registry!!")
                Return False
            End If
            ' Drive found; try to reconnect
            Dim SystemFolder As String = M2FLib.GoodPath(System.Environment.GetFolderPath(Environment.SpecialFolder.System), True, "\")
            Dim oCommand As String = SystemFolder
            ' Quotes inside the remote path are removed before it is wrapped in quotes. For
            ' example, H with \\srv\share gives net.exe use H: "\\srv\share".
            oCommand &= "net.exe use " & DriveLetter & ": " & ControlChars.Quote & RemotePath.Replace(ControlChars.Quote, "") & ControlChars.Quote
            LogMessage("EXECUTING: " & oCommand)
            ' GO
            Do
                ' Shell does not wait for net.exe. The loop starts it once and checks every 100 ms,
                ' at least five times and while net.exe still runs (at most 30 s), until the drive
                ' letter is listed.
                If attempts = 0 Then TaskId = Shell(oCommand, AppWinStyle.Hide, False, -1)
                ' A TaskId of 0 means Shell did not start the process, so the drive check is
                ' skipped and the loop waits for its limits instead.
                If TaskId <> 0 AndAlso DriveExists(DriveLetter) Then Exit Do
                System.Threading.Thread.Sleep(100)
                ' DoEvents keeps the window responsive during the up to 30 seconds of polling.
                System.Windows.Forms.Application.DoEvents()
                attempts += 1
            Loop Until attempts = 300 OrElse (attempts >= 5 AndAlso Not Process.GetProcesses().Any(Function(p) p.Id = CInt(TaskId)))
            PublicValues.LogValue("TaskID", TaskId.ToString)
            PublicValues.LogValue("loops", (attempts + 1).ToString)
            PublicValues.LogValue("Directory.Exists(" & FolderPath.Substring(0, 3).ToString & ")", Directory.Exists(FolderPath.Substring(0, 3)).ToString)
            ' The result depends only on whether the drive letter is now listed as a logical
            ' drive, not on whether FolderPath itself exists.
            Dim DriveFound As Boolean = DriveExists(FolderPath.Substring(0, 1))
            PublicValues.LogValue("Drive.Exists(" & FolderPath.Substring(0, 1).ToString & ")", DriveFound.ToString)
            Return DriveFound
        Catch ex As Exception
            PublicValues.LogError(ex.Message)
            Return False
        Finally
            PublicValues.LogMethod("x0217", False)
        End Try

    End Function 'Repair Drive
    ''' <summary>
    ''' Compares the upper-cased letter with the start of each logical drive name, such as "H:\".
    ''' </summary>
    Private Function DriveExists(ByVal DriveLetter As Char) As Boolean
        Try
            DriveLetter = Char.ToUpper(DriveLetter)
            Return System.Environment.GetLogicalDrives().Any(Function(drive) drive.StartsWith(DriveLetter))
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "x0218")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns "" for empty input, for a first character outside A–Z, or when no RemotePath value
    ''' is found.
    ''' </summary>
    Public Function GetDriveRemotePath(ByRef PathOrDrive As String) As String
        Try

            Dim DriveLetter As String = PathOrDrive
            ' This key path is built before DriveLetter is cut to one character, so the first
            ' lookup uses the argument exactly as given; the later retries use the lower-case and
            ' then the upper-case letter.
            Dim RegistryKeyPath As String = "Network\" & DriveLetter
            Dim RemotePath As String = ""
            If DriveLetter = "" Then Return ""
            DriveLetter = Microsoft.VisualBasic.Left$(DriveLetter, 1)
            If (DriveLetter.ToUpper >= "A" And DriveLetter.ToUpper <= "Z") <> True Then Return ""
            ' try to read DriveLetter in the registry for this letter
            RemotePath = GetRegKeyValue(RegistryKeyPath, "RemotePath", HKeys_Enum.CURRENT_USER)
            If RemotePath = "" Then
                RegistryKeyPath = "Network\" & DriveLetter.ToLower
                RemotePath = GetRegKeyValue(RegistryKeyPath, "RemotePath", HKeys_Enum.CURRENT_USER)
            End If
            If RemotePath = "" Then
                RegistryKeyPath = "Network\" & DriveLetter.ToUpper
                RemotePath = GetRegKeyValue(RegistryKeyPath, "RemotePath", HKeys_Enum.CURRENT_USER)
            End If
            Return RemotePath

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "x0219")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' For example, "\\srv\share\dir" splits into "", "", "srv", "share", "dir" and gives
    ''' "\\srv\share\", while "\\srv" has only three parts and gives "".
    ''' </summary>
    Public Function GetNetworkShareBase(ByVal NetworkPath As String) As String
        Try

            If Not NetworkPath.StartsWith("\\") Then Return ""
            Dim s1 As String
            Dim PathParts As String()
            PathParts = NetworkPath.Split("\")
            s1 = ""
            If PathParts.Length < 4 Then Return ""
            For Index As Integer = 0 To 3
                s1 &= PathParts(Index) & "\"
            Next
            Return s1

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "x0220")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' False for anything that has no share root, so local drive paths never count as existing
    ''' here.
    ''' </summary>
    Private Function NetworkShareExists(ByVal NetworkPath As String) As Boolean
        Try

            Dim Base As String = GetNetworkShareBase(NetworkPath)
            If Base = "" Then Return False
            Return Directory.Exists(Base)

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "x0221")
            Return False
        Finally

        End Try

    End Function

    Friend Function RootPathExists(ByVal FullPath As String) As Boolean
        Try
            ' Only the root is tested, so "H:\Mail\In" passes as long as "H:" exists.
            Return Directory.Exists(RootPath(FullPath))

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RootPathExists")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The trailing separator is removed first, then everything from the first backslash onward.
    ''' For example, "H:\Mail\In" becomes "H:". A path from "/" has the root "/". Any other path
    ''' without a backslash is returned whole.
    ''' </summary>
    Friend Function RootPath(ByVal FullPath As String) As String
        Try
            Dim MyPath As String = M2FLib.GoodPath(FullPath, False, "\")
            If MyPath.StartsWith("/") Then Return "/"
            If MyPath.Contains("\") Then
                MyPath = MyPath.Substring(0, MyPath.IndexOf("\"))
            End If
            Return MyPath
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RootPath")
            Return ""
        End Try

    End Function

    Public Function GetRegKeyValue(ByVal Key_Name As String,
                            ByVal Subkey_Name As String,
                            Optional ByRef hKey As HKeys_Enum = HKeys_Enum.CURRENT_USER,
                            Optional ByVal DefaultValue As String = "") As String

        ' Purpose: returns a key value from the
        '          registry
        ' Inputs:  Key_Name   key to query
        '          Subkey_Name   key value to return
        '          hKey     Registry key on
        '          DefaultValue value to return
        '                   if error occurs
        ' Returns: value from the registry.
        '          if registry value is null or
        '          an error occurs, DefaultValue is returned


        Dim BaseKey As RegistryKey = Nothing
        Dim OpenedKey As RegistryKey = Nothing
        Try
            Select Case hKey
                Case HKeys_Enum.CLASSES_ROOT : BaseKey = Registry.ClassesRoot
                Case HKeys_Enum.CURRENT_USER : BaseKey = Registry.CurrentUser
                Case HKeys_Enum.LOCAL_MACHINE : BaseKey = Registry.LocalMachine
                Case HKeys_Enum.Users : BaseKey = Registry.Users
                ' Handles outside the four enum members fall back to the default without touching
                ' the registry.
                Case Else : Return DefaultValue
            End Select
            ' Opened read-only; a missing key gives Nothing, and a missing value gives
            ' DefaultValue through GetValue.
            OpenedKey = BaseKey.OpenSubKey(Key_Name, False)
            If OpenedKey Is Nothing Then Return DefaultValue
            ' CStr converts values that are not strings, such as DWORDs, into their text form.
            Return CStr(OpenedKey.GetValue(Subkey_Name, DefaultValue))
        Catch ex As Exception
            ' The exception's HResult is converted to text and passed as LogError's second
            ' argument.
            PublicValues.LogError("GetRegKeyValue: " & ex.Message, CType(ex.HResult, String))
            Return DefaultValue
        Finally
            ' Both keys are closed on every path, including the early returns inside the Try.
            If OpenedKey IsNot Nothing Then
                OpenedKey.Close()
                OpenedKey = Nothing
            End If
            If BaseKey IsNot Nothing Then
                BaseKey.Close()
                BaseKey = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' The values are the standard Win32 predefined registry handle constants.
    ''' </summary>
    Public Enum HKeys_Enum
        CLASSES_ROOT = &H80000000
        CURRENT_USER = &H80000001
        LOCAL_MACHINE = &H80000002
        Users = &H80000003
    End Enum

End Module
