' Collects the shared helpers of a desktop tool that opens, retitles and renames saved mail files.
' It wraps Win32 and shell calls for window activation and launching, normalizes and shortens
' directory strings, and edits document properties through one lazily created DSOFile reader that
' every user opens and closes in turn. Renaming runs through GetProposedName, which sanitizes and
' trims a title, then ModifyTitleProp and RenameAndSetMsgDateTime, which pass the original
' timestamp as a culture-formatted string. Module-level state includes cached folders, the
' optional Outlook object, the last shell error and _ErrMsg, which the Try helpers write and
' MyMoveTo reads.
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Module Library
#Region "API declarations"
    <DllImport("user32", CharSet:=CharSet.Unicode)> Private Function GetProp(ByVal hWnd As Integer, ByVal lpString As String) As Integer
    End Function
    ''' <summary>
    ''' Window handles are passed as Integer, so callers hand over the 32-bit handle value;
    ''' SetFormProp and RemoveFormProp use this pair to tag and untag a window.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Unicode)> Private Function SetProp(ByVal hWnd As Integer, ByVal lpString As String, ByVal hData As Integer) As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Unicode)> Private Function RemoveProp(ByVal hWnd As Integer, ByVal lpString As String) As Integer
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Unicode)> Private Function GetCurrentProcessId() As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Unicode)> Private Function SetForegroundWindow(ByVal hWnd As Integer) As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Unicode)> Private Function BringWindowToTop(ByVal hWnd As Integer) As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Unicode)> Private Function SetActiveWindow(ByVal hWnd As Integer) As Integer
    End Function

    'Shell extension: declaration of constants
    Private Const SW_HIDE As Int32 = 0  'Hides the window and activates another window
    ''' <summary>
    ''' Of the show-state constants, ShellExecAPI uses SW_HIDE and SW_MAXIMIZE; the rest are not
    ''' referenced in this module.
    ''' </summary>
    Private Const SW_SHOWNORMAL As Int32 = 1    'Activates and displays a window. If the window is minimized o
    Private Const SW_NORMAL As Int32 = 1   'Activates and displays a window. If the window is minimized o
    Private Const SW_SHOWMINIMIZED As Int32 = 2     'Activates the window and displays it as a minimized window
    Private Const SW_SHOWMAXIMIZED As Int32 = 3 'Activates the window and displays it as a maximized window.
    Private Const SW_MAXIMIZE As Int32 = 3  'Maximizes the specified window.
    Private Const SW_SHOWNOACTIVATE As Int32 = 4    'Displays a window in its most recent position and size.
    Private Const SW_SHOW As Int32 = 5  'Activates the window and displays it in its current position and s
    Private Const SW_MINIMIZE As Int32 = 6  'Minimizes the specified window and activates the next top-level
    Private Const SW_SHOWMINNOACTIVE As Int32 = 7   'Displays the window as a minimized window. The active window
    Private Const SW_SHOWNA As Int32 = 8    'Displays the window in its current state. The active window rema
    Private Const SW_RESTORE As Int32 = 9   'Activates and displays the window. If the window is minimized or ma
    Private Const SW_SHOWDEFAULT As Int32 = 10    'Sets the show state based on the SW_* value specified in the STAR
    Private Const SW_MAX As Int32 = 10  'Set show state to SW_SHOWNORMAL
    ''' <summary>
    ''' These codes are the values ShellExecuteEx leaves in hInstApp on failure. They are declared
    ''' Int64 so ShellExecError can compare them directly with hInstApp.ToInt64.
    ''' </summary>
    Private Const ERROR_SUCCESS As Int64 = 0
    Private Const SE_ERR_FNF As Int64 = 2
    Private Const SE_ERR_PNF As Int64 = 3
    Private Const SE_ERR_ACCESSDENIED As Int64 = 5
    Private Const SE_ERR_OOM As Int64 = 8
    Private Const SE_ERR_DLLNOTFOUND As Int64 = 32
    Private Const SE_ERR_SHARE As Int64 = 26
    Private Const SE_ERR_ASSOCINCOMPLETE As Int64 = 27
    Private Const SE_ERR_DDETIMEOUT As Int64 = 28
    Private Const SE_ERR_DDEFAIL As Int64 = 29
    Private Const SE_ERR_DDEBUSY As Int64 = 30
    Private Const SE_ERR_NOASSOC As Int64 = 31
    Private Const ERROR_BAD_FORMAT As Int64 = 11

    ''' <summary>
    ''' Upper limit for the full proposed path in CheckLength; when directory, title and tail
    ''' together are longer, only the title part is shortened.
    ''' </summary>
    Private Const MaxFileLength As Integer = 255

    'Shell extension: declaration of SHELLEXECUTEINFO structure
    Public Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As IntPtr
        ''' <summary>
        ''' LPTStr together with CharSet.Auto on ShellExecuteEx makes the strings marshal in the
        ''' platform's native character width.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> Public lpVerb As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpFile As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpParameters As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpDirectory As String
        Public nShow As Integer
        ''' <summary>
        ''' After a failed call this holds the numeric error code that ShellExecAPI translates;
        ''' fMask stays zero, so no process handle is requested.
        ''' </summary>
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        <MarshalAs(UnmanagedType.LPTStr)> Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Integer
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

    'Shell extension: declaration of ShellExecuteEx API function
    <DllImport("Shell32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function ShellExecuteEx(ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean
    End Function

    ''' <summary>
    ''' GetScrollPos, SetScrollPos and PostMessageA serve ScrollToTop.
    ''' </summary>
    Private Declare Function SetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Integer, ByVal nPos As Integer, ByVal bRedraw As Boolean) As Integer
    Private Declare Function GetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer
    Private Declare Function PostMessageA Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
    Public Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As UShort

#End Region

    ''' <summary>
    ''' Single logger used throughout the module for method traces, named values and errors.
    ''' </summary>
    Public Logger As New App_Logger

    ''' <summary>
    ''' Limits ActivateForm to one self-call; it is set on the first pass and cleared only when a
    ''' caller passes Reset:=True.
    ''' </summary>
    Private _Activated As Boolean = False
    ''' <summary>
    ''' Attaches the current process id to the window under the fixed property name "M2F_FO", the
    ''' same tag ActivateForm appends to the helper's argument. The SetProp result is returned
    ''' unchanged, nonzero on success.
    ''' </summary>
    Friend Function SetFormProp(ByVal Handle As Integer) As Integer
        Dim ProcID As Integer = GetCurrentProcessId()
        Logger.Value("GetCurrentProcessId()", ProcID.ToString)
        Return SetProp(Handle, "M2F_FO", ProcID)
    End Function
    ''' <summary>
    ''' Removes the tag set by SetFormProp; the property name must match exactly.
    ''' </summary>
    Friend Sub RemoveFormProp(ByVal Handle As Integer)
        RemoveProp(Handle, "M2F_FO")
    End Sub
    Public Sub SetFGWindow(ByVal Handle As Integer)
        SetForegroundWindow(Handle)
    End Sub
    Public Sub BringToTop(ByVal WHandle As Integer)
        BringWindowToTop(WHandle)
    End Sub
    ''' <summary>
    ''' SetActiveWindow is wrapped so any exception from the call is swallowed and activation simply
    ''' does nothing.
    ''' </summary>
    Friend Sub SetActiveWnd(ByVal WHandle As Integer)
        Try
            SetActiveWindow(WHandle)
        Catch ex As Exception
            'Silent catch, de try is noodzakelijk want soms crasht de app op genoemde API
        End Try
    End Sub
    ''' <summary>
    ''' Launches FileName with the given verb through ShellExecuteEx, hidden by default or maximized
    ''' when Hidden is False. It returns True on success. On failure it stores a readable message
    ''' for GetLastShellExecError; that message is not cleared by a later success.
    ''' </summary>
    Friend Function ShellExecAPI(ByVal Cmd As String, ByVal FileName As String, Optional ByVal Hidden As Boolean = True) As Boolean
        Dim sei As New SHELLEXECUTEINFO
        Dim seiResult As Boolean
        Dim rc As Int64

        Try
            sei = New SHELLEXECUTEINFO
            ' cbSize must equal the marshalled size of the structure, or the shell rejects it.
            sei.cbSize = Marshal.SizeOf(sei)
            sei.lpVerb = Cmd
            sei.lpFile = FileName
            If Hidden Then sei.nShow = SW_HIDE Else sei.nShow = SW_MAXIMIZE
            seiResult = ShellExecuteEx(sei)
            ' hInstApp is read on every call but only interpreted on failure; for example, a value
            ' of 31 becomes "No association for file extension".
            rc = sei.hInstApp.ToInt64
            If Not seiResult Then
                _lastSEError = ShellExecError(rc)
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Managed exceptions, such as marshalling failures, are reported with an "[Err]"
            ' prefix to tell them apart from shell codes.
            _lastSEError = "[Err] " & ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True for folders that a folder scan should pass over, and False for empty input or
    ''' on any exception.
    ''' </summary>
    Friend Function InSkipList(ByVal SubDirName As String) As Boolean
        Try
            If SubDirName = "" Then Return False
            ' This test is a reverse prefix match: it is true when SubDirName is the system
            ' directory or one of its ancestors. With C:\Windows\System32 as the system directory,
            ' "c:\windows" matches, while "C:\Windows\System32\drivers" is longer and falls
            ' through to the root checks.
            If SubDirName.Length <= GetSystemDir.Length Then
                If GetSystemDir.ToLower.Substring(0, SubDirName.Length) = SubDirName.ToLower Then Return True
            End If
            ' The three root folder names are checked only directly under the drive part of the
            ' path; see RootSubdir.
            If RootSubdir(SubDirName, "Recycler") Then Return True
            If RootSubdir(SubDirName, "$Recycle.Bin") Then Return True
            If RootSubdir(SubDirName, "System Volume Information") Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Caches the system directory in a Static. An empty result is not cached as a hit, so a failed
    ''' lookup is retried on the next call.
    ''' </summary>
    Private Function GetSystemDir() As String
        Try
            Static sSystemDir As String = ""
            If sSystemDir = "" Then sSystemDir = System.Environment.SystemDirectory
            Return sSystemDir
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the system directory up to and including its first backslash, for example "C:\", and
    ''' caches it the same way.
    ''' </summary>
    Private Function GetSystemDrive() As String
        Try
            Static SystemDrive As String = ""
            If SystemDrive = "" Then
                SystemDrive = GetSystemDir()
                SystemDrive = SystemDrive.Substring(0, SystemDrive.IndexOf("\") + 1)
            End If
            Return SystemDrive
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' True when DirName begins, ignoring case, with its own drive part followed by RootSubdirName.
    ''' For "D:\$Recycle.Bin\S-1" the first backslash is at 2, giving "D:\$Recycle.Bin" (15 chars),
    ''' which equals the first 15 chars, so the result is True. "D:\Data\$Recycle.Bin" compares
    ''' against "D:\Data\$Recycl" and gives False.
    ''' </summary>
    Private Function RootSubdir(ByVal DirName As String, ByVal RootSubdirName As String) As Boolean
        Dim SysDrvDirLen As Integer
        Dim SysRootDirName As String

        If DirName = "" OrElse RootSubdirName = "" Then Return False
        'Eerst testen of de RootSubDir voorkomt in de door de folderBrowser teruggegeven String
        If DirName.ToLower.IndexOf(RootSubdirName.ToLower) = -1 Then Return False
        SysDrvDirLen = DirName.IndexOf("\")
        ' A path that starts with a backslash has no drive part and is rejected.
        If SysDrvDirLen = 0 Then Return False
        SysRootDirName = DirName.Substring(0, SysDrvDirLen + 1) & RootSubdirName
        'Verder ook niet testen als aangegeven DirName korter is dan die .- Windows Dir(s)
        If DirName.Length < SysRootDirName.Length Then Return False
        'Anders nu de definitieve test uitvoeren
        Return SysRootDirName.ToLower = DirName.Substring(0, SysRootDirName.Length).ToLower
    End Function

    ''' <summary>
    ''' Turns an hInstApp code into a message. Codes -1 and -2 are handled with the shell codes; -2
    ''' returns the current description of the Visual Basic Err object. Any other code gives
    ''' "Unknown error".
    ''' </summary>
    Private Function ShellExecError(ByVal rc As Int64) As String
        'Translate the result code from ShellExecuteEx()
        Dim retstr As String = ""

        Select Case rc
            Case ERROR_BAD_FORMAT
                retstr = "Invalid EXE file or error in EXE image"
            Case SE_ERR_ACCESSDENIED
                retstr = "Access denied"
            Case SE_ERR_ASSOCINCOMPLETE
                retstr = "Incomplete or invalid file association"
            Case SE_ERR_DDEBUSY
                retstr = "DDE busy"
            Case SE_ERR_DDEFAIL
                retstr = "DDE transaction failed"
            Case SE_ERR_DDETIMEOUT
                retstr = "DDE Time out"
            Case SE_ERR_DLLNOTFOUND
                retstr = "DLL not found"
            Case SE_ERR_NOASSOC
                retstr = "No association for file extension"
            Case SE_ERR_OOM
                retstr = "Out of memory"
            Case SE_ERR_PNF
                retstr = "Path not found"
            Case SE_ERR_SHARE
                retstr = "A sharing violation occurred"
            Case -2
                retstr = Err.Description
            Case -1
                retstr = "Failed to connect"
            Case SE_ERR_FNF
                retstr = "File not found"
            Case Else
                retstr = "Unknown error"
        End Select

        ShellExecError = retstr
    End Function
    ''' <summary>
    ''' Last failure message from ShellExecAPI; it keeps its value until the next failure overwrites
    ''' it.
    ''' </summary>
    Private _lastSEError As String = ""
    Friend Function GetLastShellExecError() As String
        Return _lastSEError
    End Function
    ''' <summary>
    ''' Brings the window forward with Win32 calls, then, only if the helper executable exists, runs
    ''' it twice around an activation of MainScreen. The first run waits for the helper to finish
    ''' and the second does not. The window is then raised again.
    ''' </summary>
    Friend Sub ActivateForm(ByVal Handle As Integer, ByVal FormTitle As String, Optional ByVal Reset As Boolean = False)
        If Reset Then _Activated = False
        Logger.MethodTrace("ActivateForm", True)
        Logger.Value("Handle", Handle.ToString)
        SetFGWindow(Handle)
        BringToTop(Handle)
        If FileSystem.FileExists(ActivateApp) Then
            ' The title is quoted when it contains a space, so it stays one field. For example,
            ' "File Open" becomes "File Open",M2F_FO after the tag is appended.
            Dim sTitle As String = Trim(FormTitle)
            If InStr(sTitle, " ") > 0 Then sTitle = """" & sTitle & """"
            sTitle = sTitle & ",M2F_FO"
            Dim ShellArg As String = ActivateApp & " " & sTitle
            Logger.Value("ShellArg", ShellArg)
            ' Blocks until the helper exits; a Timeout of -1 in MyShell means no limit.
            MyShell(ShellArg, AppWinStyle.Hide, True)
            ' Lets queued window messages run before activation is tried again.
            Application.DoEvents()
            ' The first call after a reset re-runs the whole method once before continuing. The
            ' inner call completes its own full sequence first, because it sees _Activated already
            ' True. Later calls skip this until Reset is passed.
            If Not _Activated Then
                _Activated = True
                Logger.Log("ActivateForm wordt opnieuw aangeroepen dus recursief! (alleen de eerste keer)")
                ActivateForm(Handle, FormTitle)
            End If
            Logger.Log("Voor Activate in ActivateForm")
            MainScreen.Activate()
            SetActiveWnd(MainScreen.Handle)
            Logger.Log("Na Activate in ActivateForm")
            ' The second helper run is fire-and-forget, so the method returns without waiting for
            ' it.
            MyShell(ShellArg, AppWinStyle.Hide, False)
            BringToTop(Handle)
            SetFGWindow(Handle)
        End If
        Logger.MethodTrace("ActivateForm", False)
    End Sub

    ''' <summary>
    ''' Builds and caches the helper path: the last folder of the application directory is dropped,
    ''' and "dll\ActivateM2F.exe" is added. An application in C:\Prog\FileOpen\bin gives
    ''' C:\Prog\FileOpen\dll\ActivateM2F.exe.
    ''' </summary>
    Private Function ActivateApp() As String
        Static strExec As String = ""
        If strExec = "" Then
            strExec = My.Application.Info.DirectoryPath
            If strExec.EndsWith("\") Then strExec.Remove(strExec.Length - 1)
            strExec = strExec.Remove(strExec.LastIndexOf("\") + 1) & "dll\ActivateM2F.exe"
        End If
        Return strExec
    End Function
    ''' <summary>
    ''' Starts a file or program through the shell and returns True as soon as it starts, without
    ''' waiting. An empty name returns False silently, and a start failure is shown in an error box.
    ''' </summary>
    Friend Function ShellExec(ByVal FullName As String, Optional ByVal fnArguments As String = "") As Boolean
        Dim proc As New Process
        If FullName = "" Then Return False
        Try
            proc.StartInfo.FileName = FullName
            ' The whole argument string is wrapped in one pair of quotes, so a path with spaces
            ' arrives as a single argument.
            If fnArguments <> "" Then proc.StartInfo.Arguments = """" & fnArguments & """"
            proc.StartInfo.UseShellExecute = True
            proc.Start()
            Application.DoEvents()
            proc = Nothing
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & FullName, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Thin wrapper over the Visual Basic Shell function. It returns what Shell returns, or -1
    ''' after logging the exception and the command line.
    ''' </summary>
    Friend Function MyShell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Try
            Return Shell(PathName, Style, Wait, Timeout)
        Catch ex As Exception
            Logger.Error_("MyShell", ex.Message)
            Logger.Value("PathName", PathName)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Expects a compact timestamp whose first 14 characters are yyyyMMddHHmmss, and formats it for
    ''' the current culture with strFormat. "20030130234702" is rebuilt as "2003-01-30 23:47:02"
    ''' before CDate. Empty input returns MsgUnknown, short input adds " #1#", and a parse failure
    ''' leaves the initial " #e#" suffix.
    ''' </summary>
    Friend Function RegionalDate(ByVal strDateTime As String, Optional ByVal strFormat As String = "G") As String
        Dim strResult As String = My.Resources.MsgUnknown & " #e#"
        Try
            If strDateTime = "" Then Return My.Resources.MsgUnknown
            If strDateTime.Length < 14 Then Return My.Resources.MsgUnknown & " #1#"
            strResult = CDate(strDateTime.Substring(0, 4) & "-" _
                & strDateTime.Substring(4, 2) & "-" _
                & strDateTime.Substring(6, 2) & " " _
                & strDateTime.Substring(8, 2) & ":" _
                & strDateTime.Substring(10, 2) & ":" _
                & strDateTime.Substring(12, 2)).ToString(strFormat, System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As Exception
            Logger.Error_("RegionalDate", ex.Message)
        End Try
        Return strResult
    End Function
    ''' <summary>
    ''' Converts a "date time ..." identifier into the yyyyMMdd-plus-time string that RegionalDate
    ''' reads. "30-01-2003 23.47.02 x" splits at the first space into "30-01-2003" and "23.47.02";
    ''' the dots are removed to give "234702", so the result is "20030130234702". Colons in the time
    ''' are not removed.
    ''' </summary>
    Friend Function MailID2DateTime(ByVal M_ID As String) As String
        Try
            ' Inputs shorter than 19 characters, or with a leading space, return an empty string.
            If M_ID.Length < 19 Then Return ""
            Dim sTimeStr As String
            Dim P As Integer = M_ID.IndexOf(" ")
            If P = 0 Then Return ""
            Dim d As String = M_ID.Substring(0, P)
            sTimeStr = M_ID.Substring(P + 1)
            P = sTimeStr.IndexOf(" ")
            If P > 0 Then sTimeStr = sTimeStr.Substring(0, P)
            sTimeStr = sTimeStr.Replace("-", "").Replace(" ", "").Replace(".", "") '23:47:02
            Dim sYear, sMon, sDay As String
            ' The first separator found, either "-", "." or "/", decides the layout. Position 2
            ' means day first, position 4 means year first, and any other position returns an
            ' empty string.
            P = d.IndexOf("-")
            If P < 0 Then P = d.IndexOf(".")
            If P < 0 Then P = d.IndexOf("/")
            Select Case P
                Case 2 'bijv. 30-01-2003 of 30.01.2003 of 30/01/2003
                    sDay = d.Substring(0, 2)
                    sMon = d.Substring(3, 2)
                    sYear = d.Substring(6, 4)
                Case 4 ' bijv. 2003-01-30
                    sDay = d.Substring(8, 2)
                    sMon = d.Substring(5, 2)
                    sYear = d.Substring(0, 4)
                Case Else
                    Return ""
            End Select
            Return sYear & sMon & sDay & sTimeStr
        Catch ex As Exception
            Logger.Error_("MailID2DateTime", ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Normalizes a local, UNC or Mono-style directory string and adds or removes the trailing
    ''' backslash as EndingBackSlash asks. Short inputs are handled first: "" and "\" give "", "C"
    ''' gives "C:\", "C:" gives "C:\", and a three-character string that already has a backslash is
    ''' returned unchanged whatever the flag.
    ''' </summary>
    Friend Function GetDir(ByVal Input As String, Optional ByVal EndingBackSlash As Boolean = True) As String
        'Alleen voor lokale paths en unc-paden
        Dim DirName As String = Input
        ' Under Mono the root drive is "/", and its paths are kept as "/dir\sub", which the file
        ' calls read as "/dir/sub". The "/" that Mono puts in the paths it hands back become "\".
        If DirName.StartsWith("Computer\/") Then DirName = DirName.Substring("Computer\".Length)
        ' Example: "/home//x/" becomes "/home\x\". Slashes after the root turn into backslashes,
        ' leading backslashes are trimmed and one level of doubled backslashes is collapsed.
        If DirName.StartsWith("/") Then DirName = "/" & DirName.Substring(1).Replace("/", "\").TrimStart("\"c).Replace("\\", "\")
        If DirName = "/" Then Return DirName
        If DirName = "" Then
            Return ""
        ElseIf DirName.Length = 1 Then   ' C of B of \
            If DirName = "\" Then Return ""
            Return DirName & ":\"
        ElseIf DirName.Length <= 3 Then
            If DirName.Contains("\") = False Then Return DirName & "\" Else Return DirName
        Else
            If DirName.Length >= "Computer\".Length Then
                If DirName.StartsWith("Computer\") Then DirName = DirName.Substring("Computer\".Length)
            End If
            ' A UNC path keeps its leading pair while doubled separators later in the path are
            ' collapsed, so "\\srv\\share" becomes "\\srv\share\".
            If Left(DirName, 2) = "\\" Then
                DirName = "\\" & DirName.Substring(2).Replace("\\", "\")
            Else : DirName = DirName.Replace("\\", "\")
            End If
            If DirName = "" Then Return ""
            If EndingBackSlash Then
                If DirName.Substring(DirName.Length - 1, 1) <> "\" Then DirName = DirName & "\"
            Else
                If DirName.Substring(DirName.Length - 1, 1) = "\" Then DirName = DirName.Substring(0, DirName.Length - 1)
            End If
            Return DirName
        End If
    End Function
    ''' <summary>
    ''' Appends a backslash in place unless the string is empty or already ends with one.
    ''' </summary>
    Friend Sub FixName(ByRef PathName As String)
        If PathName.Length = 0 Then Exit Sub
        If PathName.Substring(PathName.Length - 1, 1) = "\" Then Exit Sub
        PathName = PathName & "\"
    End Sub
    ''' <summary>
    ''' Returns Major.Minor.Build of the application version; the revision is left off.
    ''' </summary>
    Friend Function GetVersion() As String
        Dim ver As Version = My.Application.Info.Version
        Return ver.Major.ToString & "." & ver.Minor.ToString & "." & ver.Build.ToString
    End Function
    ''' <summary>
    ''' Chooses the support page from the first two letters of the UI culture name: nl, de and fr
    ''' have their own pages, and anything else gets English. A culture name shorter than two
    ''' letters makes Substring throw, which is logged and returns "".
    ''' </summary>
    Friend Function SupportSite() As String
        Try
            Dim TwoLetCode As String = System.Threading.Thread.CurrentThread.CurrentUICulture.Name.Substring(0, 2)
            Select Case TwoLetCode
                Case "nl"
                    Return "www.support-site.example/NL/Nederlands.html"
                Case "de"
                    Return "www.support-site.example/DE/Deutsch.html"
                Case "fr"
                    Return "www.support-site.example/FR/Francaise.html"
                Case Else
                    Return "www.support-site.example/EN/English.html"
            End Select
        Catch ex As Exception
            Logger.Error_("SupportSite", ex.Message)
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Returns the target of an existing .lnk file, or "" if the file is missing, is not a .lnk, or
    ''' both resolution methods fail.
    ''' </summary>
    Friend Function ResolveShortcut(ByVal ShortcutFullName As String) As String
        If Not FileSystem.FileExists(ShortcutFullName) Then Return ""
        ' Like with a pattern that has no wildcards acts as a plain comparison, here on the
        ' lowercased last four characters.
        If Not LCase(Right(ShortcutFullName, 4)) Like ".lnk" Then Return "" 'Lnk = Windows Shortcut
        Try
            ' The path is split at its last backslash into a folder and an item name for the Shell
            ' folder lookup. A name without a backslash throws here and goes straight to the
            ' fallback below.
            Dim ShortcutPath As String = ShortcutFullName.Substring(0, ShortcutFullName.LastIndexOf("\"))
            Dim ShortcutName As String = ShortcutFullName.Substring(ShortcutFullName.LastIndexOf("\") + 1)
            Return CType((New Shell32.Shell).NameSpace(ShortcutPath).Items.Item(ShortcutName).GetLink, Shell32.ShellLinkObject).Path
        Catch ex As Exception
            Logger.Error_("New Shortcut shell object", ex.Message)
        End Try

        Try
            'Late binding (must not have reference to Windows Script Host Object Model Library)
            Dim ws As Object = CreateObject("WScript.Shell")
            Dim sc As Object = ws.CreateShortcut(ShortcutFullName)
            Application.DoEvents() 'This is needed to get windows script host to realize its work is done
            Return sc.TargetPath
        Catch ex As Exception
            Logger.Error_("ResolveShortcut", ex.Message)
            Logger.Value("ShortcutFullName", ShortcutFullName)
            Return ""
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Shortens a directory for display to roughly MaxChars by keeping the root and as many
    ''' trailing folders as fit, with "..." in place of the rest. On any exception the original
    ''' PathName is returned unchanged.
    ''' </summary>
    Friend Function ShortenedName(ByVal PathName As String, Optional ByVal MaxChars As Integer = 38) As String
        Dim DirName As String
        'Alleen voor lokale paths en UNC-paden
        DirName = GetDir(PathName, True)
        'Input check
        Try
            If DirName = "" Then Return ""
            If DirName.Length <= MaxChars Then Return DirName

            'Remove root
            Dim RootLen As Integer
            ' RootLen is 2 for a UNC prefix, 3 for a drive such as "C:\", and otherwise the index
            ' of the first backslash.
            If DirName.Substring(0, 2) = "\\" Then
                RootLen = 2
                DirName.Substring(2)
            Else
                If DirName.Substring(1, 2) = ":\" Then
                    RootLen = 3
                    DirName.Substring(3)
                Else
                    If DirName.IndexOf("\") > 0 Then
                        RootLen = DirName.IndexOf("\")
                        DirName.Substring(DirName.IndexOf("\"))
                    Else
                        Return DirName.Substring(43) & ".."
                    End If
                End If
            End If

            'Initialize
            Dim ArrayDir() As String

            ' The trailing backslash that GetDir added leaves an empty last element, which the
            ' loop skips.
            ArrayDir = DirName.Substring(RootLen).Split("\".ToCharArray)

            'Return whatever remains
            If ArrayDir.Length = 0 Then Return DirName.Substring(43) & ".."

            Dim RestName As String = ""
            ' Folders are added from the end until root plus tail exceeds MaxChars. For
            ' "C:\Users\Me\Documents\Projects\FileOpen\Source\" with MaxChars 20, "Source\" (10)
            ' and "FileOpen\Source\" (19) fit. Adding "Projects" reaches 28, so the result is
            ' "C:\...\FileOpen\Source\", which can be slightly longer than MaxChars.
            For i = ArrayDir.Length - 1 To 0 Step -1
                If ArrayDir(i) <> "" Then
                    RestName = ArrayDir(i) & "\" & RestName
                    If RestName.Length + RootLen > MaxChars Then
                        If RestName.IndexOf("\") < RestName.LastIndexOf("\") Then
                            Return DirName.Substring(0, RootLen) & "...\" & RestName.Substring(RestName.IndexOf("\") + 1)
                        Else
                            ' When a single folder name is too long by itself, its last
                            ' MaxChars+RootLen characters are kept after "...", or else its first
                            ' MaxChars-RootLen characters after "...\".
                            If MaxChars + RootLen < RestName.Length Then
                                Return DirName.Substring(0, RootLen) & "..." & RestName.Substring(RestName.Length - MaxChars - RootLen)
                            Else
                                Return DirName.Substring(0, RootLen) & "...\" & RestName.Substring(0, MaxChars - RootLen)
                            End If
                        End If
                    End If
                End If
            Next i
            Return DirName.Substring(0, RootLen) & RestName
        Catch ex As Exception
            Logger.Error_("ShortName", ex.Message)
            Return PathName
        End Try
    End Function
    ''' <summary>
    ''' Scrolls a control's vertical bar to the top and returns at once if it is already there.
    ''' Moving the bar alone does not scroll the content, so a WM_VSCROLL with SB_THUMBPOSITION and
    ''' position 0 is posted to make the control follow.
    ''' </summary>
    Friend Sub ScrollToTop(ByVal CtrlHandle As IntPtr)
        Const SB_THUMBPOSITION = 4
        Const WM_VSCROLL = &H115
        Const SB_VERT = 1

        Try
            If GetScrollPos(CtrlHandle, SB_VERT) = 0 Then Exit Sub
            If SetScrollPos(CtrlHandle, SB_VERT, 0, True) <> -1 Then
                PostMessageA(CtrlHandle, WM_VSCROLL, SB_THUMBPOSITION, 0)
            Else
                Logger.Error_("ScrollToTop", Marshal.GetLastWin32Error.ToString)
            End If
        Catch ex As Exception
            Logger.Error_("ScrollToTop", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the Title summary property of a saved mail file. It clears read-only, returns the
    ''' original last-write time in DateTimeString, renames the file to the .m2f extension, then
    ''' edits and saves through PropReader. On success MsgFullName becomes the .m2f path; on any
    ''' failure ErrMsg is set and False returned, and the file may already carry the new extension.
    ''' </summary>
    Friend Function ModifyTitleProp(ByRef MsgFullName As String, ByVal NewTitle As String, ByRef DateTimeString As String, ByRef ErrMsg As String) As Boolean
        Dim MsgFInfo As FileInfo = Nothing
        Dim RenMsgFileInfo As FileInfo = Nothing
        Dim SummProps As DSOFile.SummaryProperties = Nothing

        ' Each completed step appends a letter, so the logged value shows how far the method got;
        ' for example "abcd" means Open succeeded and SummaryProperties did not.
        Dim CurSTransversalTracer As String = ""

        Try
            MsgFInfo = New FileInfo(MsgFullName)
            If Not MsgFInfo.Exists Then
                ErrMsg = My.Resources.FileNotFound & vbCrLf & MsgFInfo.FullName
                Return False
            End If
            MsgFInfo.IsReadOnly = False
            ' The time is formatted with the current culture, the same culture DateTime.Parse uses
            ' in RenameAndSetMsgDateTime.
            DateTimeString = MsgFInfo.LastWriteTime.ToString
            'Het "m2f" bestand is niet exact de originele start? en eindtijd. 
            'Vandaar dat het m2f bestand verwijderd wordt, als eerst
            RenMsgFileInfo = New FileInfo(RenameExtension(MsgFInfo.FullName, "m2f")) 'mtf krijg je pas na afloop van deze module

            ' An existing .m2f with the same base name is deleted first, or MoveTo would throw
            ' because the target exists.
            If RenMsgFileInfo.Exists Then RenMsgFileInfo.Delete()
            ' FileInfo.MoveTo also repoints MsgFInfo at the new path, so every later use of
            ' MsgFInfo.FullName refers to the .m2f file.
            MsgFInfo.MoveTo(RenMsgFileInfo.FullName)
            CurSTransversalTracer = CurSTransversalTracer & "a"
            RenMsgFileInfo = Nothing 'was niet nodig, wordt vervangen door MsgFInfo
            CurSTransversalTracer = CurSTransversalTracer & "b"
            CurSTransversalTracer = CurSTransversalTracer & "c"

            ' PropReader is the one shared reader, so it must be closed before any other document
            ' is opened; the Finally block does this on every path.
            PropReader.Open(MsgFInfo.FullName, False, DSOFile.dsoFileOpenOptions.dsoOptionOpenReadOnlyIfNoWriteAccess)
            CurSTransversalTracer = CurSTransversalTracer & "d"
            If PropReader IsNot Nothing Then SummProps = PropReader.SummaryProperties
            CurSTransversalTracer = CurSTransversalTracer & "e"
            If SummProps Is Nothing Then
                ErrMsg = "No Document properties found in:" & vbCrLf & MsgFInfo.FullName
                Return False
            End If
            SummProps.Title = NewTitle
            CurSTransversalTracer = CurSTransversalTracer & "f"
            PropReader.Save()
            CurSTransversalTracer = CurSTransversalTracer & "g"
            MsgFInfo.Refresh()
            CurSTransversalTracer = CurSTransversalTracer & "h"
            MsgFullName = MsgFInfo.FullName
            CurSTransversalTracer = CurSTransversalTracer & "i"
            Return True
        Catch ex As Exception
            Logger.Error_("ModifyTitleProp [f=" & CurSTransversalTracer & "]", ex.Message)
            ErrMsg = "[Modify title] " & ex.Message
            Return False
        Finally
            If SummProps IsNot Nothing Then SummProps = Nothing
            ' Closing in Finally frees the shared reader even after the early returns above.
            If PropReader IsNot Nothing Then PropReader.Close()
            MsgFInfo = Nothing
            RenMsgFileInfo = Nothing
            GC.Collect()
        End Try
    End Function
    ''' <summary>
    ''' Returns a custom property value as text, optionally cut to MaxLen characters, stripped of CR
    ''' and LF and trimmed. Errors come back as text wrapped in "&lt;|...|&gt;" rather than as
    ''' exceptions, so callers must check for that marker; a missing property comes back this way
    ''' too.
    ''' </summary>
    Friend Function ReadCustomProp(ByVal FullName As String, ByVal PropName As String, Optional ByVal MaxLen As Integer = 0) As String
        Dim FInfo As FileInfo = Nothing
        Dim CustProps As DSOFile.CustomProperties
        Try
            FInfo = New FileInfo(FullName)
            If Not FInfo.Exists Then Return "<|file not found|>"
            ' The read-only attribute is cleared even though the file is only read, and it is not
            ' restored.
            FInfo.IsReadOnly = False
            PropReader.Open(FInfo.FullName, False, DSOFile.dsoFileOpenOptions.dsoOptionOpenReadOnlyIfNoWriteAccess)
            If PropReader Is Nothing Then Return "<|PropReader Is Nothing|>"
            CustProps = PropReader.CustomProperties
            If CustProps Is Nothing Then Return "<|CustProps Is Nothing|>"
            If MaxLen = 0 Then Return CustProps.Item(PropName).Value.ToString
            ' A value shorter than MaxLen is returned whole.
            Return Left(CustProps.Item(PropName).Value.ToString, MaxLen).Replace(vbLf, "").Replace(vbCr, "").Trim
        Catch ex As Exception
            Return "<|" & ex.Message & "|>"
        Finally
            CustProps = Nothing
            If PropReader IsNot Nothing Then PropReader.Close()
            FInfo = Nothing
            GC.Collect()
        End Try
    End Function
    ''' <summary>
    ''' Returns True when looking up the name in the collection does not throw.
    ''' </summary>
    Private Function CustPropExists(ByVal CustProps As DSOFile.CustomProperties, ByVal PropName As String) As Boolean
        Try
            CustProps.Item(PropName).ToString()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Moves the file to NewFullName with its extension forced to .m2f, writes the updated name
    ''' back through NewFullName, then stamps creation, write and access times from DateTimeString
    ''' and sets the file read-only. It fails, with a log entry, on a missing file, an empty time
    ''' string, an existing target or an unparsable date.
    ''' </summary>
    Friend Function RenameAndSetMsgDateTime(ByRef MsgFullName As String, ByRef NewFullName As String, ByVal DateTimeString As String) As Boolean
        Dim MsgFInfo As FileInfo = Nothing
        Try
            MsgFInfo = New FileInfo(MsgFullName)
            If Not MsgFInfo.Exists Then
                Logger.Error_("RenameAndSetMsgDateTime", "File not found: " & MsgFInfo.FullName)
                Return False
            End If
            If DateTimeString = "" Then
                Logger.Error_("RenameAndSetMsgDateTime", "No datetime string given")
                Return False
            End If
            MsgFInfo.IsReadOnly = False
            NewFullName = RenameExtension(NewFullName, "m2f") 'mtf krijg je pas na afloop van deze module
            Logger.Value("Old filename", MsgFullName)
            Logger.Value("New filename", NewFullName)
            MsgFInfo.MoveTo(NewFullName)
            ' DateTime.Parse uses the current culture, so the string must come from the same
            ' culture as the one ModifyTitleProp produced.
            Dim vTmpDateTime As DateTime = DateTime.Parse(DateTimeString)
            MsgFInfo.CreationTime = vTmpDateTime
            MsgFInfo.LastWriteTime = vTmpDateTime
            MsgFInfo.LastAccessTime = vTmpDateTime
            MsgFInfo.IsReadOnly = True
            MsgFInfo.Refresh()
            Return True
        Catch ex As Exception
            Logger.Error_("RenameAndSetMsgDateTime", ex.Message)
            Return False
        Finally
            MsgFInfo = Nothing
            GC.Collect()
        End Try
    End Function
    ''' <summary>
    ''' Builds a proposed full path: the file's folder, the sanitized NewTitle, then the tail of the
    ''' current name. The tail starts at " Ref " when DBRef is given and present, and otherwise at
    ''' the first "[". It returns "" with ErrMsg set when the file is missing or the marker is
    ''' absent or at position 0.
    ''' </summary>
    Friend Function GetProposedName(ByVal MsgFullName As String, ByVal NewTitle As String, ByVal TitleLength As Integer, ByVal DBRef As String, ByRef ErrMsg As String) As String
        Dim MsgFInfo As FileInfo = Nothing
        Dim FileNameCandidate As String = ""
        Try
            ErrMsg = ""
            MsgFInfo = New FileInfo(MsgFullName)
            If Not MsgFInfo.Exists Then
                ErrMsg = "File not found: " & MsgFInfo.FullName
                Return ""
            End If
            NewTitle = CheckFilenameTitle(NewTitle)
            'Ga ervan uit dat het er alleen een Is. Deze moet hier met volledig juiste schrijfwijze aanwezig zijn :-)
            Dim StartFileNamePos As Integer = 0
            Dim CharsBeforeRef As String = ""
            If DBRef = "" Then
                StartFileNamePos = MsgFInfo.Name.IndexOf("[")
            Else
                StartFileNamePos = MsgFInfo.Name.IndexOf(" Ref ")
                ' Without " Ref " in the name, the tail starts at "[" as when there is no DBRef.
                If StartFileNamePos <= 0 Then DBRef = "" : StartFileNamePos = MsgFInfo.Name.IndexOf("[")
            End If
            If StartFileNamePos <= 0 Then
                ErrMsg = "Unexpected filename: " & MsgFInfo.Name
                Return ""
            End If
            Dim MaxTitlePos As Integer = 0
            If DBRef = "" Then
                ' Example: "Old subject [2003-01-30].msg" with title "New: topic" gives "New
                ' topic" (colon to space, double space collapsed) plus "[2003-01-30].msg". No
                ' space is added, so the result ends "New topic[2003-01-30].msg".
                MaxTitlePos = MsgFInfo.Name.IndexOf("[")
                If MaxTitlePos > 0 Then
                    FileNameCandidate = CheckLength(GetDir(MsgFInfo.DirectoryName), MsgFInfo.Name.Substring(MaxTitlePos), NewTitle)
                Else
                    ErrMsg = "No '[' found in " & MsgFInfo.Name
                    Return ""
                End If
            Else
                MaxTitlePos = MsgFInfo.Name.IndexOf(" Ref ")
                If MaxTitlePos > 0 Then
                    ' CharsBeforeRef holds whatever text lies between " Ref " and the start of
                    ' DBRef. For "Subj Ref AB123 [x].msg" with DBRef "AB123" that text is empty,
                    ' and the tail is " Ref AB123 [x].msg".
                    CharsBeforeRef = MsgFInfo.Name.Substring(MaxTitlePos + " Ref ".Length)
                    MaxTitlePos = CharsBeforeRef.IndexOf(DBRef)
                    If MaxTitlePos = 0 Then
                        CharsBeforeRef = ""
                    Else
                        CharsBeforeRef = CharsBeforeRef.Substring(0, MaxTitlePos)
                    End If
                End If
                FileNameCandidate = CheckLength(GetDir(MsgFInfo.DirectoryName), " Ref " & CharsBeforeRef & MsgFInfo.Name.Substring(StartFileNamePos + " Ref ".Length + CharsBeforeRef.Length), NewTitle)
            End If
            Return FileNameCandidate
        Catch ex As Exception
            ErrMsg = "(Exception) " & ex.Message
            Return ""
        Finally
            MsgFInfo = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Keeps PathName and Remainder whole and shortens only the title to fit MaxFileLength. With an
    ''' 8-character path, a 20-character remainder and a 300-character title, the title is cut to
    ''' 255-8-20-1 = 226 characters. If nothing is left for the title, it is dropped; on an
    ''' exception the untrimmed join is returned.
    ''' </summary>
    Private Function CheckLength(ByVal PathName As String, ByVal Remainder As String, ByVal TitlePart As String) As String
        Try
            If (PathName & TitlePart & Remainder).Length <= MaxFileLength Then Return PathName & TitlePart & Remainder
            Dim TitleLen As Integer = MaxFileLength - PathName.Length - Remainder.Length - 1
            If TitleLen <= 0 Then Return PathName & Remainder
            Return PathName & TitlePart.Substring(0, TitleLen) & Remainder
        Catch ex As Exception
            Logger.Error_("CheckLength", ex.Message)
            Return PathName & TitlePart & Remainder
        End Try
    End Function
    'This function is no foolproof method to determine whether a file is in use or not
    Friend Function FileInUse(ByVal FullName As String) As Boolean
        ' Clears read-only without restoring it, then opens the file with the FileStream defaults
        ' of read/write access and read sharing. A file that another process holds for writing
        ' makes the open fail. Any exception, including a missing file, counts as in use.
        Try
            Dim CanWrite As Boolean = True
            Dim FInfo As New FileInfo(FullName)
            FInfo.IsReadOnly = False
            Using fs As New IO.FileStream(FullName, IO.FileMode.Open)
                CanWrite = fs.CanWrite
            End Using
            Return Not CanWrite
        Catch ex As Exception
            Logger.Error_("FileInUse", ex.Message)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Replaces the characters Windows forbids in file names, plus ";" and tab, with spaces. It
    ''' then collapses double spaces twice, so runs of up to four spaces become one, and applies the
    ''' reserved-name checks in the order CLOCK$, 3-letter names, then COM/LPT. For example,
    ''' "con.txt" becomes "con_txt". An exception yields "".
    ''' </summary>
    Private Function CheckFilenameTitle(ByVal Title As String) As String
        Try
            Return FixReservedWords(FixReservedWords(FixReservedWords(Title.Replace(Chr(34), Space(1)).Replace(Chr(92), Space(1)).Replace(Chr(47), Space(1)).Replace(Chr(58), Space(1)).Replace(Chr(42), Space(1)).Replace(Chr(63), Space(1)).Replace(Chr(60), Space(1)).Replace(Chr(62), Space(1)).Replace(Chr(124), Space(1)).Replace(Chr(59), Space(1)).Replace(Chr(9), Space(1)).Replace(Space(2), Space(1)).Replace(Space(2), Space(1)), 0), 3), 4)
        Catch ex As Exception
            Logger.Error_("CheckFilenameTitle", ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Swaps everything after the last dot for Extension, so "a [1].msg" with "m2f" becomes "a
    ''' [1].m2f". Without a dot past position 0, "." and the extension are appended and any ".." is
    ''' collapsed. An empty argument just concatenates the two.
    ''' </summary>
    Friend Function RenameExtension(ByVal FileName As String, ByVal Extension As String) As String
        Try
            If FileName = "" Or Extension = "" Then Return FileName & Extension
            If FileName.LastIndexOf(".") <= 0 Then Return (FileName & "." & Extension).Replace("..", ".") 'Soms komt toch iets als "[234234] transaction summary" na de "\E : zonder extensie ? 
            Return FileName.Substring(0, FileName.LastIndexOf(".") + 1) & Extension
        Catch ex As Exception
            Logger.Error_("RenameExtension", ex.Message)
            Return FileName
        End Try
    End Function
    ''' <summary>
    ''' Last exception message from TryDelete or TryMoveTo, written to the log once silent retries
    ''' are used up.
    ''' </summary>
    Private _ErrMsg As String
    ''' <summary>
    ''' Moves SourceFile to TargetFile, and does nothing but return True when the two paths differ
    ''' only in case. Each step is tried once, retried _MaxLoops times 20 ms apart, then repeated
    ''' behind Retry/Cancel prompts until it works or the user cancels. The result is False if any
    ''' step finally failed. SourceFile ends up pointing at the new path after a successful move.
    ''' </summary>
    Friend Function MyMoveTo(ByRef SourceFile As FileInfo, ByVal TargetFile As String, Optional ByVal SetReadOnly As Boolean = True, Optional ByVal DontOverride As Boolean = False, Optional ByRef UserMessage As Boolean = False) As Boolean
        Dim TargetFileInfo As FileInfo
        Dim loopCount As Integer = 0
        Dim OpResult As Boolean
        Dim GlobalResult As Boolean = True
        Try
            Logger.MethodTrace("MyMoveTo", True)
            Logger.Value("SourceFile", SourceFile.FullName)
            Logger.Value("TargetFile", TargetFile)
            If SourceFile.FullName.ToLower = TargetFile.ToLower Then Return True

            TargetFileInfo = New FileInfo(TargetFile)
            If TargetFileInfo.Exists Then
                ' With DontOverride the existing target wins: it is optionally marked read-only,
                ' the source is deleted instead of moved, and the delete result is returned.
                If DontOverride Then
                    If SetReadOnly Then TargetFileInfo.IsReadOnly = True
                    Logger.Log("Deleting SourceFile...")
                    OpResult = TryDelete(SourceFile)
                    While Not OpResult And loopCount < _MaxLoops
                        Threading.Thread.Sleep(20)
                        loopCount = loopCount + 1
                        OpResult = TryDelete(SourceFile)
                    End While
                    If Not OpResult Then
                        Logger.Error_("TryDelete", "Trying to delete _NOT_succeeded: " & _ErrMsg)
                        While Not OpResult
                            If MsgBox(My.Resources.Deleting & _
                                      SourceFile.Name & _
                                      My.Resources.NotSuccessful & " " & _
                                      My.Resources.FileOpened, _
                                      MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, _
                                      My.Application.Info.ProductName) = MsgBoxResult.Cancel Then Exit While
                            OpResult = TryDelete(SourceFile)
                        End While
                    End If
                    GlobalResult = OpResult
                    Return GlobalResult
                End If
                ' Otherwise the existing target is deleted first, since FileInfo.MoveTo does not
                ' overwrite. If the user cancels here, the move is still tried and fails against
                ' the remaining target.
                Logger.Log("Deleting TargetFile...")
                loopCount = 0
                OpResult = TryDelete(TargetFileInfo)
                While Not OpResult And loopCount < _MaxLoops
                    Threading.Thread.Sleep(20)
                    loopCount = loopCount + 1
                    OpResult = TryDelete(TargetFileInfo)
                End While
                If Not OpResult Then
                    Logger.Error_("TryDelete", "Trying to delete _NOT_succeeded: " & _ErrMsg)
                    While Not OpResult
                        If MsgBox(My.Resources.Deleting & _
                                  TargetFileInfo.Name & _
                                  My.Resources.NotSuccessful & " " & _
                                  My.Resources.FileOpened, _
                                  MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, _
                                  My.Application.Info.ProductName) = MsgBoxResult.Cancel Then Exit While
                        OpResult = TryDelete(TargetFileInfo)
                    End While
                End If
                If GlobalResult And Not OpResult Then GlobalResult = False
            End If
            ' Setting read-only on the source before the move makes the moved file arrive
            ' read-only.
            If SetReadOnly Then SourceFile.IsReadOnly = True
            Logger.Log("Moving SourceFile to TargetFile...")
            loopCount = 0
            OpResult = TryMoveTo(SourceFile, TargetFileInfo.FullName)
            While Not OpResult And loopCount < _MaxLoops
                Threading.Thread.Sleep(20)
                loopCount = loopCount + 1
                OpResult = TryMoveTo(SourceFile, TargetFileInfo.FullName)
            End While
            If Not OpResult Then
                Logger.Error_("TryMoveTo", "Trying to move _NOT_succeeded: " & _ErrMsg)
                While Not OpResult
                    If MsgBox(My.Resources.Moving & _
                              SourceFile.Name & _
                              My.Resources.NotSuccessful & " " & _
                              My.Resources.FileOpened, _
                              MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, _
                              My.Application.Info.ProductName) = MsgBoxResult.Cancel Then Exit While
                    OpResult = TryMoveTo(SourceFile, TargetFileInfo.FullName)
                End While
            End If
            If GlobalResult And Not OpResult Then GlobalResult = False
            Return GlobalResult
        Catch ex As Exception
            Logger.Error_("MyMoveTo", ex.Message)
            ' Only on an unexpected exception, and only when UserMessage comes in True, an
            ' OK/Cancel box is shown; UserMessage then returns True only if the user chose OK.
            If UserMessage Then
                UserMessage = MsgBox(My.Resources.ActionWith & _
                                     SourceFile.Name & _
                                     My.Resources.NotSuccessful & " " & _
                                     My.Resources.ErrorMsg & _
                                     vbCrLf & ex.Message & vbCrLf & _
                                     My.Resources.CancelNoMsg, _
                                     MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, _
                                     My.Application.Info.ProductName) = MsgBoxResult.Ok
            End If
            Return False
        Finally
            TargetFileInfo = Nothing
            Logger.MethodTrace("MyMoveTo", False)
        End Try
    End Function
    ''' <summary>
    ''' Setting the attributes to Archive alone clears read-only, hidden and system before the
    ''' delete.
    ''' </summary>
    Private Function TryDelete(ByVal FullName As String) As Boolean
        Try
            IO.File.SetAttributes(FullName, IO.FileAttributes.Archive)
            Threading.Thread.Sleep(1)
            IO.File.Delete(FullName)
            Return True
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Clears only the read-only flag before deleting and stores any failure text in _ErrMsg.
    ''' </summary>
    Private Function TryDelete(ByVal FInfo As FileInfo) As Boolean
        Try
            FInfo.IsReadOnly = False
            Threading.Thread.Sleep(1)
            FInfo.Delete()
            Return True
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Number of silent retries after the first attempt in MyMoveTo; with the 20 ms sleeps, a step
    ''' waits a little over 100 ms before the user is asked.
    ''' </summary>
    Private _MaxLoops As Integer = 5
    ''' <summary>
    ''' The second argument is the full target file path given to FileInfo.MoveTo, which also
    ''' updates FInfo on success.
    ''' </summary>
    Private Function TryMoveTo(ByVal FInfo As FileInfo, ByVal DestinationFolder As String) As Boolean
        Try
            FInfo.MoveTo(DestinationFolder)
            Return True
        Catch ex As Exception
            _ErrMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Inserts "_" after a reserved device name at the start of a title when a dot follows it, so
    ''' the name cannot address a device. Mode 0 handles "clock$." ("CLOCK$.txt" becomes
    ''' "CLOCK$_txt"). Mode 3 handles con, prn, aux and nul. Mode 4 handles com or lpt plus one
    ''' digit ("LPT1.doc" becomes "LPT1_doc"). A bare name with no dot is left alone.
    ''' </summary>
    Private Function FixReservedWords(ByVal SubjectString As String, Optional ByVal ReservedWordsLength As Integer = 0) As String
        Dim WorkString As String = SubjectString
        Dim TempString As String

        If ReservedWordsLength = 0 Then
            If WorkString.Length >= 7 Then
                If WorkString.ToLower.StartsWith("clock$.") Then
                    TempString = WorkString
                    WorkString = WorkString.Substring(0, 6) & "_"
                    If TempString.Length > 7 Then WorkString = WorkString & TempString.Substring(7)
                End If
            End If
            Return WorkString
        End If

        If WorkString.Length >= ReservedWordsLength + 1 Then

            If Mid(WorkString, ReservedWordsLength + 1, 1) Like "." Then
                Select Case WorkString.ToLower.Substring(0, ReservedWordsLength)
                    Case "con", "prn", "aux", "nul"
                        TempString = WorkString
                        WorkString = WorkString.Substring(0, ReservedWordsLength) & "_"
                        If TempString.Length >= ReservedWordsLength + 2 Then WorkString = WorkString & Mid(TempString, ReservedWordsLength + 2)
                End Select
            End If
            If ReservedWordsLength = 4 Then
                Select Case WorkString.ToLower.Substring(0, 3)
                    Case "com", "lpt"
                        ' ASCII 48 to 57 are the digits 0 to 9, so only a single-digit port name
                        ' is matched.
                        If Asc(Mid(WorkString, 4, 1)) >= 48 And Asc(Mid(WorkString, 4, 1)) <= 57 Then
                            If Len(WorkString) >= 5 Then
                                If Mid(WorkString, 5, 1) Like "." Then
                                    TempString = WorkString
                                    WorkString = WorkString.Substring(0, 4) & "_"
                                    If TempString.Length >= 6 Then WorkString = WorkString & Mid(TempString, 6)
                                End If
                            End If
                        End If
                End Select
            End If
        End If
        Return WorkString
    End Function
#Region "SaveFileDialog substitutes"
#Region "Math"
    Friend Function MinVal(ByVal Val1 As Integer, ByVal Val2 As Integer) As Integer
        If Val1 <= Val2 Then Return Val1 Else Return Val2
    End Function

#End Region
#Region "BrowseFolder"
    ''' <summary>
    ''' On Windows major version 6 or later it shows the CFBrowser dialog unless an earlier
    ''' exception disabled it for the rest of the process. If that dialog returns False, its error
    ''' is logged when present and the older dialog is shown, so cancelling the first dialog opens
    ''' the second. It returns "" on cancel.
    ''' </summary>
    Friend Function BrowseFolder(ByVal ParentObject As Form, ByVal BrowserObject As FolderBrowserDialog, ByVal InitialPath As String, ByVal DialogCaption As String) As String
        ' Obligatory call is "BrowserObject.Dispose"
        Static DisableCF2B As Boolean = False
        Dim CF2B As CFBrowser
        'Try the super-new browser if the feature is enabled and Windows Version is Vista or higher
        Try
            If System.Environment.OSVersion.Version.Major < 6 Or DisableCF2B Then Return OldBrowser(ParentObject, BrowserObject, InitialPath, DialogCaption)
            CF2B = New CFBrowser(ParentObject.Handle, InitialPath, DialogCaption)
            'It the Vista of higher call fails, the old browser is used and should not be used the next time.
            If CF2B.ShowDialog Then Return CF2B.SelectedPath
            If CF2B.ErrorMsg <> "" Then Logger.Error_("BrowseFolder", CF2B.ErrorMsg)
            Return OldBrowser(ParentObject, BrowserObject, InitialPath, DialogCaption)
        Catch ex As Exception
            Logger.Error_("BrowseFolder", ex.Message)
            ' The Static flag persists for the process lifetime, so one failure sends every later
            ' call straight to OldBrowser.
            DisableCF2B = True
            Return OldBrowser(ParentObject, BrowserObject, InitialPath, DialogCaption)
        End Try
    End Function
    ''' <summary>
    ''' Runs the standard folder dialog with a New Folder button and returns the chosen path, or ""
    ''' on cancel or error.
    ''' </summary>
    Private Function OldBrowser(ByVal ParentObject As Form, ByVal BrowserObject As FolderBrowserDialog, ByVal InitialPath As String, ByVal DialogCaption As String) As String
        'The old browser, still needed for Win XP
        Try
            With BrowserObject
                .Description = DialogCaption
                .SelectedPath = InitialPath
                .ShowNewFolderButton = True
                If .ShowDialog(ParentObject) = DialogResult.OK Then
                    Return .SelectedPath
                Else
                    Return ""
                End If
            End With
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region
#End Region
#Region "GetDriveInfo"
    Public Sub UpdateDriveInfo(ByRef dList As List(Of IO.DriveInfo))
        Try
            If dList.Count = 0 Then Exit Sub
            Dim SearchProc As New Process
            With SearchProc.StartInfo
                .FileName = "net"
                .UseShellExecute = False
                .RedirectStandardOutput = True
                .CreateNoWindow = True
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs "net use X:" in a hidden window and returns the text after "Remote name" on the
    ''' matching output line, trimmed, for example "\\srv\share". It returns Nothing when no such
    ''' line appears. Only letters A to Z in either case are accepted.
    ''' </summary>
    Public Function GetUncSourcePath(ByVal driveLetter As Char) As String
        If String.IsNullOrEmpty(driveLetter) Then
            Throw New ArgumentNullException("driveLetter")
        End If
        If driveLetter < "a"c OrElse driveLetter > "z" Then
            If driveLetter < "A"c OrElse driveLetter > "Z" Then
                Throw New ArgumentOutOfRangeException("driveLetter", "driveLetter must be a letter from A to Z")
            End If
        End If
        Dim NetProc As New Process
        With NetProc.StartInfo
            .FileName = "net"
            .Arguments = String.Format("use {0}:", driveLetter)
            .UseShellExecute = False
            .RedirectStandardOutput = True
            .CreateNoWindow = True
        End With
        NetProc.Start()
        ' The output is read to the end before WaitForExit, so a full pipe buffer cannot leave
        ' both processes waiting on each other.
        Dim NetOutput As String = NetProc.StandardOutput.ReadToEnd()
        NetProc.WaitForExit()
        NetProc.Dispose()
        ' The match depends on the exact "Remote name" label at the start of a line in the
        ' command's output.
        For Each OutputLine As String In Split(NetOutput, vbCrLf)
            If OutputLine.StartsWith("Remote name") Then
                Return OutputLine.Replace("Remote name", "").Trim()
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Add UNC information by WMI to the existing drive information.
    ''' </summary>
    ''' <param name="dList">Reference to the list of DriveInfo's</param>
    ''' <remarks>Since this routine uses WMI, it requires additional permissions to run.  
    ''' These permissions cannot be granted when FileOpen runs as an Outlook Add-in.  
    ''' Therefore OLE-calls to Outlook 2010 and higher must be avoided</remarks>
    Public Sub AddUncPaths(ByRef dList As List(Of MyDriveInfo))
        ' An empty list returns before any WMI query is made.
        If dList.Count = 0 Then Exit Sub
        ' Letters are appended as the loop progresses, with one "g" for each list entry checked,
        ' and the sequence is logged with any exception to show where it happened.
        Dim smallProcessingStep As String = "a"
        Dim Wmiq7 As New Management.ObjectQuery("select * from Win32_LogicalDisk")
        Dim DriveLetter As String
        Dim UNCPath As String
        Try
            Logger.MethodTrace("AddUncPaths", True)
            Logger.Value("dList.Count", dList.Count.ToString)
            Using objSearcher As New Management.ManagementObjectSearcher(Wmiq7)
                smallProcessingStep = smallProcessingStep & "b"
                For Each disk As Management.ManagementObject In objSearcher.Get()
                    smallProcessingStep = smallProcessingStep & "c"
                    ' WMI DriveType 4 marks network drives; Caption holds the letter with colon,
                    ' such as "Z:", and ProviderName the UNC path.
                    If disk("DriveType").ToString = "4" Then
                        smallProcessingStep = smallProcessingStep & "d"
                        DriveLetter = disk("Caption").ToString()
                        Logger.Value("driveLetter", DriveLetter)
                        smallProcessingStep = smallProcessingStep & "e"
                        UNCPath = disk("ProviderName").ToString()
                        Logger.Value("uncPath", UNCPath)
                        smallProcessingStep = smallProcessingStep & "f"

                        If DriveLetter <> "" Then
                            For i As Integer = 0 To dList.Count - 1
                                smallProcessingStep = smallProcessingStep & "g"
                                ' The first list entry whose name begins with the caption,
                                ' ignoring case, and whose own type is Network receives the UNC
                                ' path; later entries are not checked.
                                If (dList.Item(i).DrvName.ToLower.Substring(0, DriveLetter.Length) = DriveLetter.ToLower And dList.Item(i).DrvType = IO.DriveType.Network) Then
                                    'add the more complete drive information
                                    smallProcessingStep = smallProcessingStep & "h"
                                    dList.Item(i).DrvUNCPath = UNCPath
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
                smallProcessingStep = smallProcessingStep & "i"

            End Using
        Catch ex As Exception
            Logger.Error_("(" & smallProcessingStep & ")", ex.Message)
        Finally
            Logger.MethodTrace("AddUncPaths", False)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Backing field for the one shared DSOFile reader. ModifyTitleProp and ReadCustomProp both
    ''' open and close it, so only one document can be open through it at a time.
    ''' </summary>
    Dim m_PropReader As DSOFile.OleDocumentProperties = Nothing
    ''' <summary>
    ''' Creates the reader on first use and returns the same instance afterward; it returns Nothing
    ''' only when construction throws.
    ''' </summary>
    Friend Function PropReader() As DSOFile.OleDocumentProperties
        Try
            If m_PropReader Is Nothing Then m_PropReader = New DSOFile.OleDocumentProperties
            Return m_PropReader
        Catch ex As Exception
            Logger.Error_("PropReader", ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Closes and drops the shared reader, so the next PropReader call creates a fresh one; errors
    ''' are ignored.
    ''' </summary>
    Friend Sub DestroyReaders()
        Try
            If m_PropReader IsNot Nothing Then
                m_PropReader.Close()
                m_PropReader = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Makes the form topmost for one message-pump pass and always resets it in Finally, so the
    ''' form rises above other windows without staying pinned.
    ''' </summary>
    Friend Sub PushForm(ByVal theForm As Form)
        Try
            theForm.TopMost = True
            Application.DoEvents()
            Logger.Value("theForm.TopMost", theForm.TopMost.ToString)
        Catch ex As Exception
            Logger.Error_("PushForm", ex.Message)
        Finally
            theForm.TopMost = False
        End Try

    End Sub
    Friend Function MyWindowText() As String
        Return "FileOpen"
    End Function
    ''' <summary>
    ''' Cached Outlook application object, created only when OLApp is called with DuringStartup
    ''' True; DestroyOLApp just drops the reference.
    ''' </summary>
    Private m_olAppSess As Object
    ''' <summary>
    ''' Without DuringStartup this only returns the cached object, which is Nothing if startup
    ''' creation never ran or failed.
    ''' </summary>
    Public Function OLApp(Optional DuringStartup As Boolean = False) As Object
        'enable lateBinding with enhanced project save.
        Try
            If DuringStartup Then
                Try
                    m_olAppSess = CreateObject("Outlook.Application")
                Catch ex As Exception
                    Logger.Error_("OLApp", "Creating Outlook application object NOT successful! DisplayHTML disabled")
                    ' A failed creation turns HTML display off both in the stored user settings
                    ' and in memory, so it stays off on the next start.
                    INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", "False")
                    pDisplayHTML = False
                    m_olAppSess = Nothing
                End Try
            End If
            Return m_olAppSess
        Catch ex As Exception
            Logger.Error_(ex.Message, "OLApp")
            Return Nothing
        End Try
    End Function
    Public Sub DestroyOLApp()
        Try
            m_olAppSess = Nothing
        Catch ex As Exception
        End Try
    End Sub
    Private m_OutlookError As Boolean = False
    Private m_TempDir As String = "" 'globale variable omdat Settings.PropSave meerdere malen kan worden aangeroepen
    ''' <summary>
    ''' Resolves the temporary save folder once and caches it. The registry or INI value
    ''' TempSaveFolder wins; otherwise %temp%\mailtofile.tmp\ is used and created if missing. If
    ''' creation fails, the path switches to the system temp path plus the same folder name, without
    ''' trying to create it.
    ''' </summary>
    Friend Function GetTmpSavedir() As String
        If m_TempDir <> "" Then Return m_TempDir
        Dim TempPath As String = INIRegistryLib.GetRegINIValue(INIRegistryLib.RegType.MailToFile_SETTINGS, "TempSaveFolder", "", False)
        Try
            If TempPath = "" Then TempPath = GetDir(System.Environment.ExpandEnvironmentVariables("%temp%")) & "mailtofile.tmp\"
            If Not My.Computer.FileSystem.DirectoryExists(TempPath) Then
                Try
                    My.Computer.FileSystem.CreateDirectory(TempPath)
                Catch ex As Exception
                    Logger.Error_("Create directory '" & TempPath & "'", ex.Message)
                    TempPath = Path.GetTempPath & "mailtofile.tmp\"
                End Try
            End If
            Logger.Value("Temp folder", TempPath)
            ' The value is cached only when the folder exists; otherwise m_TempDir stays "",
            ' GetDir turns it into "", and the next call tries again.
            If My.Computer.FileSystem.DirectoryExists(TempPath) Then m_TempDir = TempPath
            m_TempDir = GetDir(m_TempDir)
            Return m_TempDir
        Catch ex As Exception
            Logger.Error_("GetTmpSavedir '" & TempPath & "'", ex.Message)
            m_TempDir = ""
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Computed once while the module initializes, after m_TempDir because fields initialize in the
    ''' order written, and it does not follow later changes to the temp folder.
    ''' </summary>
    Private m_TempMail As String = GetTmpSavedir() & "temp.msg"
    Public pDisplayHTML As Boolean = False
    Public pMainScreenLeft As Integer = 0
    Public pMainScreenTop As Integer = 0
    Public pTimeDifference As Long = 500000
    ''' <summary>
    ''' Returns the HTML body of a mail file through Outlook's OpenSharedItem. It tries the file
    ''' directly first, then a copy at m_TempMail. If both fail, HTML display is turned off in
    ''' memory, in the main screen's menu check and in user settings. Non-mail items set IsMailItem
    ''' False and return "".
    ''' </summary>
    Friend Function ReadHTMLProperty(ByVal Fullname As String, Optional ByRef ErrorOccurred As Boolean = False, Optional ByRef IsMailItem As Boolean = True) As String
        ' Lowercase letters record steps reached and uppercase letters record failures; the whole
        ' string is logged only by the outer catch.
        Dim ThisStep As String = "a"
        Dim OutlookItem As Object = Nothing
        Try
            ' Returns "" at once when no Outlook object was created at startup.
            If OLApp() Is Nothing Then Return ""
            Try
                ' Removes any leftover copy from an earlier call; a failed delete is logged but
                ' does not stop the read, because the copy below overwrites the file anyway.
                If IO.File.Exists(m_TempMail) Then
                    ThisStep &= "j"
                    Dim tempInfo As New IO.FileInfo(m_TempMail)
                    Dim Success As Boolean = True
                    Try
                        tempInfo.IsReadOnly = False
                        tempInfo.Delete()
                        tempInfo.Refresh()
                    Catch ex As Exception
                        ThisStep &= "H"
                        Success = False
                    End Try
                    tempInfo = Nothing
                    Logger.Log("Removing tempfile" & IIf(Success, "", " NOT") & " succeeded")
                End If
            Catch ex As Exception
                ThisStep &= "I"
            End Try
            Try
                ThisStep &= "b"
                OutlookItem = OLApp().Session.OpenSharedItem(Fullname)
            Catch ex As Exception
                ThisStep &= "C"
                Logger.Error_("ReadHTMLProperty 1", ex.Message)
                ErrorOccurred = True
            End Try
            If ErrorOccurred Then
                Try
                    ThisStep &= "d"
                    Dim MailInfo As New IO.FileInfo(Fullname)
                    ' The copy overwrites m_TempMail, giving Outlook a second chance when the
                    ' original file cannot be opened in place.
                    IO.File.Copy(Fullname, m_TempMail, True)
                    ThisStep &= "e"
                    OutlookItem = OLApp().Session.OpenSharedItem(m_TempMail)
                    ErrorOccurred = False
                Catch ex As Exception
                    ThisStep &= "F"
                    ErrorOccurred = True
                    Logger.Error_("ReadHTMLProperty 2", ex.Message)
                End Try
            End If
            If ErrorOccurred Then
                Logger.Log("==> NOT LONGER SHOWING HTMLBODY, UNABLE TO ACCESS OUTLOOK ITEM OBJECT")
                ThisStep &= "X"
                pDisplayHTML = False
                MainScreen.DisplayHTMLToolStripMenuItem.Checked = False
                INIRegistryLib.SetValue(INIRegistryLib.RegType.FileOpen_USER_SETTINGS, "DisplayHTML", "False")
            End If
            Dim s As String = ""
            If OutlookItem IsNot Nothing Then
                ThisStep &= "g"
                If Not ErrorOccurred Then
                    If IsEmail(OutlookItem) Then
                        s = OutlookItem.HTMLBody
                    Else
                        IsMailItem = False
                    End If
                End If
                Try
                    ' Close with 1 discards changes to the item, and ReleaseComObject frees the
                    ' COM reference at once; failures here are ignored.
                    OutlookItem.Close(1)
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(OutlookItem)
                Catch ex As Exception

                Finally
                    OutlookItem = Nothing
                End Try
                ThisStep &= "h"
            Else
                ThisStep &= "i"
            End If
            Return s
        Catch ex As Exception
            ErrorOccurred = True
            OutlookItem = Nothing
            Logger.Error_("ReadHTMLProperty 3 (" & ThisStep & ")", ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' True when the item's message class starts with "ipm.note", ignoring case, which also covers
    ''' its subclasses; any failure gives False.
    ''' </summary>
    Public Function IsEmail(ByRef MyItem As Object) As Boolean
        Try
            Return MyItem.MessageClass.ToLower.StartsWith("ipm.note")
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private m_GetLogDir As String = ""
    ''' <summary>
    ''' Builds LocalApplicationData\MailToFile\Logs\, creating each level as needed, and reuses the
    ''' stored value on later calls. On an exception it returns the My Documents folder with a
    ''' trailing backslash.
    ''' </summary>
    Friend Function GetLogDir() As String
        Try
            If m_GetLogDir <> "" Then Return m_GetLogDir
            m_GetLogDir = GetDir(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData))
            If Not My.Computer.FileSystem.DirectoryExists(m_GetLogDir & "MailToFile") Then My.Computer.FileSystem.CreateDirectory(m_GetLogDir & "MailToFile")
            m_GetLogDir = m_GetLogDir & "MailToFile\"
            If Not My.Computer.FileSystem.DirectoryExists(m_GetLogDir & "Logs") Then My.Computer.FileSystem.CreateDirectory(m_GetLogDir & "Logs")
            m_GetLogDir = m_GetLogDir & "Logs\"
            Return m_GetLogDir
        Catch ex As Exception
            Logger.Error_("GetLogDir", ex.Message)
            Return GetDir(My.Computer.FileSystem.SpecialDirectories.MyDocuments)
        End Try
    End Function
    Public pLanguage As String = ""
    Public pSaveAsXml As Boolean = False
    ''' <summary>
    ''' Replace environment variables enclosed by %%
    ''' </summary>
    ''' <param name="sPath">%Temp% style argument </param>
    ''' <returns>returns e.g. C:\Users\Username\AppData\Local\Temp\</returns>
    ''' <remarks></remarks>
    Friend Function ResolvePath(ByVal sPath As String) As String
        Dim sPrefix As String = ""
        Dim sSuffix As String = ""
        Dim sMiddle As String = ""
        Dim iPct As Integer = 0
        Dim iPct2 As Integer = 0
        Try
            ' Only the first %NAME% pair is replaced; "%TEMP%\x\%USERNAME%" resolves TEMP and
            ' keeps "%USERNAME%" literally. A lone "%" returns the input unchanged.
            If Not sPath.Contains("%") Then Return sPath
            iPct = sPath.IndexOf("%")
            If iPct < 0 Then Return sPath
            sPrefix = sPath.Substring(0, iPct)
            sMiddle = sPath.Substring(iPct + 1)
            iPct2 = sMiddle.IndexOf("%")
            If iPct2 < 0 Then Return sPath
            sSuffix = sMiddle.Substring(iPct2 + 1)
            sMiddle = sMiddle.Substring(0, iPct2)
            ' An undefined variable returns Nothing, which equals "" in a Visual Basic string
            ' comparison, so the original path comes back unchanged.
            sMiddle = Environment.GetEnvironmentVariable(sMiddle)
            If sMiddle = "" Then Return sPath
            Return sPrefix & sMiddle & sSuffix
        Catch ex As Exception
            Logger.Error_("ResolvePath", ex.Message)
            Return sPath
        End Try
    End Function
End Module
