' Wraps user32 and kernel32 calls that find, inspect and change top-level windows by handle,
' mostly by matching their captions. Lookups run from specific to broad: GetWindowHandle tries
' FindWindow for class "rctrl_renwnd32", then class "OpusApp", then the foreground window, and
' only after that walks the Z-order. GetWindowHandle2 and GetWindowHandle3 instead scan the list
' from GetOpenWindows for a case-insensitive substring. Caption text comes through
' GetWindowCaption, which WindowTitle, LogHandle and the Z-order walk all use. Many members write
' to the shared log, and ActivateWindow toggles the shared LogMuted flag.
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Text
Imports ObvoTor

Module WindowAPICalls


    Public pWordEdit As Boolean

    ''' <summary>
    ''' GetWindow commands: GW_HWNDNEXT steps to the next window below in the Z-order, and GW_OWNER
    ''' returns the owner window, or 0 if there is none.
    ''' </summary>
    Private Const GW_HWNDNEXT As Short = 2
    Private Const GW_OWNER As Short = 4
    Private Const SW_SHOW As Short = 5 'For Dosetfocus
    Private Const SW_RESTORE As Short = 9 'For Dosetfocus
    Private Const LWA_COLORKEY As Integer = &H1
    Private Const LWA_ALPHA As Integer = &H2
    ''' <summary>
    ''' Index values for GetWindowLong/SetWindowLong: GWL_EXSTYLE selects the extended style bits,
    ''' which hold WS_EX_LAYERED, and GWL_STYLE selects the normal style bits, which hold WS_CHILD.
    ''' </summary>
    Private Const GWL_EXSTYLE As Short = -20          'Used to set opacity of window
    Private Const GWL_STYLE As Short = (-16)
    Private Const WS_EX_LAYERED As Integer = &H80000
    Private Const WS_CHILD As Integer = &H40000000  ' window has a child window

    Private Const GWL_HWNDPARENT As Short = (-8)
    Private Const SWP_NOSIZE = &H1
    Private Const SWP_NOMOVE = &H2
    Private Const SWP_NOACTIVATE = &H10
    Private Const SWP_SHOWWINDOW = &H40
    ''' <summary>
    ''' Special hWndInsertAfter values for SetWindowPos. SetWindowTopMost uses -1 to place a window
    ''' in the topmost band.
    ''' </summary>
    Private Const HWND_TOPMOST As Short = -1
    Private Const HWND_NOTOPMOST As Short = -2


    Private Const FORMAT_MESSAGE_FROM_SYSTEM = &H1000
    Private Const LANG_NEUTRAL = &H0

    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer
    Private Declare Function SetFocus Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetParent Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Private Declare Function DestroyWindow Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function CloseWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function GetCurrentProcess Lib "kernel32" () As Integer
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function IsZoomed Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function SetLayeredWindowAttributes Lib "user32" (ByVal hWnd As Integer, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Integer
    Private Declare Function GetActiveWindow Lib "user32" () As Integer
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    <DllImport("user32.dll", SetLastError:=True)>
    Private Function BringWindowToTop(ByVal hWnd As IntPtr) As Boolean
    End Function

    <DllImport("user32")>
    Public Function GetWindow(ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
    End Function

    <DllImport("user32")>
    Public Function GetWindowText(ByVal hWnd As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String, ByVal cch As Integer) As Integer
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="FormatMessageW", CharSet:=CharSet.Unicode, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)>
    Public Function FormatMessage(ByVal dwFlags As Integer, ByRef lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As IntPtr) As Integer
    End Function

    Private Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function IsWow64Process Lib "kernel32" (ByVal hProcess As Integer, ByRef Wow64Process As Integer) As Integer

    <DllImport("kernel32")>
    Private Function GetVersionEx(ByRef osvi As OSVERSIONINFO) As Boolean
    End Function

  
    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure


    Private Enum APIBOOL As Integer
        APIFALSE = 0
        APITRUE = 1
    End Enum


    ''' <summary>
    ''' Version record filled by GetVersionEx. The string is a fixed 128 characters, so Len of a
    ''' value gives a constant size that can go into dwOSVersionInfoSize.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure OSVERSIONINFO

        Public dwOSVersionInfoSize As Integer
        Public dwMajorVersion As Integer
        Public dwMinorVersion As Integer
        Public dwBuildNumber As Integer
        Public dwPlatformId As Integer

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)>
        <VBFixedString(128)>
        Public szCSDVersion As String
        Public wServicePackMajor As Short
        Public wServicePackMinor As Short
        Public wSuiteMask As Short
        Public wProductType As Byte
        Public wReserved As Byte
    End Structure

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Walks every top-level window from the first one FindWindow returns, following GW_HWNDNEXT.
    ''' It stops at the first caption that contains sCaption, sets lWnd and returns True. If nothing
    ''' matches, it returns False and leaves lWnd unchanged.
    ''' </summary>
    Friend Function GetHandleFromPartialCaption _
      (ByRef lWnd As Long, _
       ByVal sCaption As String) As Boolean

        Dim lngHwnd As Long
        Dim sCurCaption As String = String.Empty
        GetHandleFromPartialCaption = False
        ' When both class and caption are null, FindWindow matches any top-level window. The
        ' result is the starting point of the sibling walk.
        lngHwnd = APIs.FindWindow(vbNullString, vbNullString)

        Do While lngHwnd <> 0
            ' Sizes the buffer to the caption length plus one for the terminator. PadRight never
            ' shrinks the string, so a buffer left over from a longer caption is reused as it is.
            sCurCaption = sCurCaption.PadRight(APIs.GetWindowTextLength(lngHwnd) + 1, vbNullChar)
            GetWindowText(lngHwnd, sCurCaption, Len(sCurCaption))
            ' Cuts at the first null, which drops the terminator and any characters left from the
            ' previous, longer caption.
            sCurCaption = sCurCaption.Split(vbNullChar)(0)
            ' If sCaption is empty, InStr returns 1, so the first window walked matches.
            If InStr(1, sCurCaption, sCaption) > 0 Then
                GetHandleFromPartialCaption = True
                lWnd = lngHwnd
                Exit Function
            End If
            lngHwnd = GetWindow(lngHwnd, GW_HWNDNEXT)
        Loop

    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Returns the handle of a window whose caption equals FormTitle, or 0. Only the first 254
    ''' characters of each side are compared. When Quick is set, the slow Z-order walk is skipped
    ''' and the result of the three direct probes is returned, which may be 0.
    ''' </summary>
    Public Function GetWindowHandle(ByVal FormTitle As String, Optional ByRef Quick As Boolean = False) As Integer

        Dim CurrentHWnd As Integer
        Dim FoundHWnd As Integer
        Dim FoundTitle As String

        Dim BadProc As Boolean

        Dim hWnd As Integer = 0

        Try

            LogMethod("GetWindowHandle")
            LogValue("FormTitle", FormTitle)

            ' An empty title returns 0 at once. The Finally block still logs the result and the
            ' method exit.
            If FormTitle = "" Then
                LogMessage("[Met lege Formtitle]")
                GetWindowHandle = 0
                Exit Function
            End If

            ' Both the searched title and every title found are cut to 254 characters. With a
            ' 300-character title, the comparison uses only the first 254 characters of each.
            If Len(FormTitle) > 254 Then
                FormTitle = Left(FormTitle, 254)
                LogMessage("FormTitle gewijzigd in '" & FormTitle & "'")
            End If


            '-------- Largely bewritten (2016-01-18) ------
            If hWnd = 0 Then
                Dim CurrentTitle As String
                Dim t As Object = System.DBNull.Value

                ' FindWindow needs an exact caption. The title is read back and compared again so
                ' that the 254-character truncation applies to the found window too.
                hWnd = APIs.FindWindow("rctrl_renwnd32", FormTitle)
                If hWnd <> 0 Then
                    CurrentTitle = WindowTitle(hWnd)
                    If Len(CurrentTitle) > 254 Then CurrentTitle = Left(CurrentTitle, 254)
                    ' This probe compares with vbTextCompare, so case differences are ignored. The
                    ' later probes use the plain <> operator.
                    If StrComp(CurrentTitle, FormTitle, vbTextCompare) <> 0 Then
                        LogMessage("De gevonden window heeft in de OL-Proc niet dezelfde titel als de gezochte")
                        LogValue("FoundTitle", CurrentTitle)
                        CurrentTitle = ""
                        hWnd = 0
                    End If
                End If


            End If



            '-------- Largely bewritten (2016-01-18) ------
            If hWnd = 0 Then
                Dim CurrentTitle As String

                LogMessage("Word-proc")

                ' The second probe uses the same exact-title lookup, restricted to windows of
                ' class "OpusApp".
                hWnd = APIs.FindWindow("OpusApp", FormTitle)

                If hWnd <> 0 Then
                    CurrentTitle = WindowTitle(hWnd)
                    If Len(CurrentTitle) > 254 Then CurrentTitle = Left(CurrentTitle, 254)
                    If CurrentTitle <> FormTitle Then
                        LogMessage("De gevonden window heeft in de Word-procedure niet dezelfde titel als de gezochte")
                        LogValue("FoundTitle", CurrentTitle)
                        CurrentTitle = ""
                        hWnd = 0
                    Else
                        LogMessage("Word-proc gelukt, hWnd=" & hWnd)
                    End If
                End If
            End If

            If hWnd = 0 Then
                '-------- Largely bewritten (2016-01-18) ------
                Dim CurrentTitle As String

                LogMessage("Foreground proc.")

                ' In async situations, this function should not be used.
                hWnd = APIs.GetForegroundWindow

                If hWnd <> 0 Then
                    CurrentTitle = WindowTitle(hWnd)
                    If Len(CurrentTitle) > 254 Then CurrentTitle = Left(CurrentTitle, 254)
                    If CurrentTitle <> FormTitle Then
                        LogMessage("De gevonden window heeft in de Foreground proc. niet dezelfde titel als de gezochte")
                        LogValue("FoundTitle", CurrentTitle)
                        hWnd = 0
                        CurrentTitle = ""
                    Else
                        LogMessage("Foreground proc. gelukt, hWnd=" & hWnd)
                    End If
                End If
            End If

            '==================================================================
            'If quick exit now...
            '==================================================================
            If Quick Then
                ' Quick mode returns here, so a window that only the Z-order walk could find comes
                ' back as 0.
                LogMessage("[QUICK]")
                GetWindowHandle = hWnd
                Exit Function
            End If


            FoundTitle = ""

            If hWnd = 0 Then

                LogMessage("Noodproc")

                ' The emergency path starts at the foreground window and walks down the Z-order,
                ' reading one caption per step through FindNextWindowInZOrder.
                CurrentHWnd = GetForegroundWindowHandle()
                FoundHWnd = 0

                BadProc = True

                LogMessage("While doorzoeken...")

                ' The loop ends on a title match or when a step returns the same handle it started
                ' from. At the end of the Z-order FoundHWnd becomes 0, CurrentHWnd is set to 0,
                ' and the next GetWindow(0) also yields 0, which equals CurrentHWnd and stops the
                ' walk with hWnd = 0.
                Do While BadProc = True
                    FindNextWindowInZOrder(CurrentHWnd, FoundHWnd, FoundTitle)
                    If Len(FoundTitle) > 254 Then FoundTitle = Left(FoundTitle, 254)
                    If FoundTitle = FormTitle Then
                        BadProc = False
                        hWnd = FoundHWnd
                        LogMessage("GEVONDEN!")
                    Else
                        If CurrentHWnd = FoundHWnd Then
                            BadProc = False
                            hWnd = 0
                        Else
                            CurrentHWnd = FoundHWnd
                        End If
                    End If
                    LogValue("While -> FoundTitel", FoundTitle)
                Loop
            End If
            GetWindowHandle = hWnd

        Catch ex As Exception
            ' On an exception the method returns whatever handle the probes had reached, which may
            ' be 0.
            LogError(ex.Message)
            GetWindowHandle = hWnd
        Finally
            LogValue("GetWindowHandle", hWnd.ToString)
            LogMethod("GetWindowHandle", False)
        End Try

    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Returns the first window in GetOpenWindows order whose caption contains the trimmed
    ''' FormTitle, ignoring case. Next it tries an exact FindWindow on class "rctrl_renwnd32" and
    ''' accepts that handle only if it is also in the list. The result is 0 for a blank title, for
    ''' no match, or on an exception.
    ''' </summary>
    Public Function GetWindowHandle2(ByVal FormTitle As String) As Integer

        Try
            Dim sTitle As String = FormTitle.Trim
            Dim hWnd As Integer
            If sTitle = "" Then
                Return 0
            End If
            Dim hWindows As List(Of OpenWindowList.SingleWindow) = GetOpenWindows()
            For i = 0 To hWindows.Count - 1
                ' This is a substring test, so "Inbox" also matches a caption such as "Inbox -
                ' Folder". Only the first match in list order is returned.
                If hWindows(i).sCaption.ToLower().Contains(sTitle.ToLower()) Then Return hWindows(i).hWnd
            Next

            ' A handle from FindWindow is returned only if it also appears in the open-window
            ' list; otherwise the method returns 0.
            hWnd = APIs.FindWindow("rctrl_renwnd32", sTitle)
            If hWnd <> 0 Then
                For i = 0 To hWindows.Count - 1
                    If hWindows(i).hWnd = hWnd Then
                        LogValue("GetWindowHandle2 Caption", hWindows(i).sCaption)
                        Return hWnd
                    End If
                Next
            End If
            Return 0

        Catch ex As Exception
            LogError(ex.Message, "GetWindowHandle2")
            Return 0
        End Try

    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Collects every open window whose caption contains the trimmed FormTitle, ignoring case, and
    ''' logs every window it checks along the way. The result is Nothing for a blank title or an
    ''' exception, and an empty list when nothing matches, so callers must handle both cases.
    ''' </summary>
    Public Function GetWindowHandle3(ByVal FormTitle As String) As List(Of OpenWindowList.SingleWindow)

        Try
            LogMethod("GetWindowHandle3")

            Dim sTitle As String = FormTitle.Trim
            Dim retList As New List(Of OpenWindowList.SingleWindow)
            LogValue("FormTitle", "'" & sTitle & "'")

            If sTitle = "" Then
                Return Nothing
            End If

            Dim OWindows As List(Of OpenWindowList.SingleWindow) = GetOpenWindows()
            Dim iLoc As Integer = -1

            For i = 0 To OWindows.Count - 1

                ' A non-negative result from OLHandles.InHandles marks the window with "*" in the
                ' log line. It does not affect whether the window is added.
                iLoc = OLHandles.InHandles(OWindows(i).hWnd)
                LogValue("x0473(" & i.ToString("00") & ")", IIf(iLoc >= 0, "*", " ") & "[" & OWindows(i).hWnd.ToString & "] '" & OWindows(i).sCaption & "'")

                If OWindows(i).sCaption.ToLower().Contains(sTitle.ToLower()) Then
                    LogMessage("Window " & i.ToString & " added to list")
                    retList.Add(OWindows(i))
                End If
            Next

            Return retList


        Catch ex As Exception
            LogError(ex.Message, "GetWindowHandle3")
            Return Nothing
        Finally
            LogMethod("GetWindowHandle3", False)
        End Try

    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Logs only the open windows that OLHandles.InHandles reports with a non-negative position. It
    ''' returns nothing and changes no state.
    ''' </summary>
    Friend Sub ListOpenOLWindows()

        Try

            LogMethod("ListOpenOLWindows")

            Dim hWindows As List(Of OpenWindowList.SingleWindow) = GetOpenWindows()
            Dim iLoc As Integer
            For i = 0 To hWindows.Count - 1
                iLoc = OLHandles.InHandles(hWindows(i).hWnd)
                If iLoc >= 0 Then LogValue("x0473(" & i.ToString & ")", "*[" & hWindows(i).hWnd.ToString & "] '" & hWindows(i).sCaption & "'")
            Next

        Catch ex As Exception
            LogError(ex.Message)
        Finally
            LogMethod("ListOpenOLWindows", False)
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Public Function GetForegroundWindowHandle() As Integer
        'Versie 970321

        GetForegroundWindowHandle = CInt(APIs.GetForegroundWindow())

    End Function

    ''' <summary>
    ''' Compares the given handle with the current foreground handle and logs the Boolean result.
    ''' IsInForeground does the same comparison without logging.
    ''' </summary>
    Public Function IsForegroundWindow(hWnd As Integer) As Boolean

        Dim res As Boolean = CInt(hWnd) = APIs.GetForegroundWindow()

        LogValue("IsForegroundWindow", res)
        IsForegroundWindow = res
    End Function
    ''' <summary>
    ''' Activates the window through APIs.SetActiveWindow. A zero or negative handle is ignored.
    ''' With SkipLogging, the "activating" message is still written, because LogMuted is set only
    ''' after it.
    ''' </summary>
    Public Sub ActivateWindow(ByVal hWnd As Integer, Optional ByVal SkipLogging As Boolean = False)

        Try
            If hWnd > 0 Then
                LogMessage("=> Now activating window " & LogHandle(hWnd))
                If SkipLogging Then LogMuted = True
                APIs.SetActiveWindow(hWnd)
            End If

        Catch ex As Exception
            LogError(ex.Message, "ActivateWindow")
        Finally
            ' LogMuted is always reset to False here, even if it was already True before the call.
            LogMuted = False
        End Try

    End Sub


    ''' <summary>
    ''' Makes Parent_hWnd the parent of Child_hWnd. Non-positive handles are rejected before any API
    ''' call. SetParent returns the previous parent on success and 0 on failure, so any nonzero
    ''' result counts as success. Runtime errors are logged with their number and give False.
    ''' </summary>
    Public Function ConnectToOwner(ByRef Child_hWnd As Integer, ByRef Parent_hWnd As Integer) As Boolean
        On Error GoTo errhandler

        LogMessage("Calling ConnectToOwner child=" & Child_hWnd.ToString & " parent=" & Parent_hWnd.ToString)

        If Parent_hWnd <= 0 Then Return False
        If Child_hWnd <= 0 Then Return False

        Dim res As Integer

        res = SetParent(Child_hWnd, Parent_hWnd)

        Return res <> 0

errhandler:

        LogError(Err.Description, Err.Number)
        Return False

    End Function

    ''' <summary>
    ''' If UndoHnd is positive, it is written back as the complete style value and the parent is not
    ''' changed. Otherwise WS_CHILD is added to the style and the window is reparented.
    ''' SetWindowLong returns the previous style, so a caller can keep this result and later pass it
    ''' as UndoHnd to restore the old style bits.
    ''' </summary>
    Public Function DoSetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer, Optional ByRef UndoHnd As Integer = 0) As Integer

        Dim res As Integer

        LogMessage("Calling DoSetParent")

        If UndoHnd > 0 Then
            res = SetWindowLong(hWndChild, GWL_STYLE, UndoHnd)
        Else
            'Versie 960101
            res = SetWindowLong(hWndChild, GWL_STYLE, GetWindowLong(hWndChild, GWL_STYLE) Or WS_CHILD)
            ' The WS_CHILD bit is set before the reparenting, so the window becomes a child of
            ' hWndNewParent rather than an owned top-level window.
            SetParent(hWndChild, hWndNewParent)
        End If


        'Versie 960831

        DoSetParent = res

    End Function


    Public Function DoGetParent(ByVal hWndChild As Integer) As Integer

        'Versie 960917

        Dim res As Integer

        res = GetParent(hWndChild)

        DoGetParent = res

    End Function

    ''' <summary>
    ''' Failures here go only to the debug output, so a problem while logging never reaches the
    ''' caller.
    ''' </summary>
    Public Sub LogForegroundWindow()

        Try
            Dim cHwnd As IntPtr
            cHwnd = APIs.GetForegroundWindow
            LogMessage("Huidige ForegroundWindow = " & cHwnd.ToString() & " (" & GetWindowCaption(cHwnd) & ")")
        Catch ex As Exception
            System.Diagnostics.Debug.Print("LogForegroundwindow " + ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Reads at most the buffer's capacity, 256 characters including the terminator, so longer
    ''' captions come back truncated. WindowTitle, LogHandle and the Z-order walk depend on this
    ''' method.
    ''' </summary>
    Public Function GetWindowCaption(ByVal hWnd As Integer) As String
        Dim strbuff As New StringBuilder(256)
        Dim iChars As Integer

        iChars = APIs.GetWindowText(hWnd, strbuff, strbuff.Capacity)
        GetWindowCaption = strbuff.ToString

    End Function

    ''' <summary>
    ''' Looks the handle up in GetOpenWindows instead of asking the window directly. Returns "??"
    ''' when the handle is not in the list or the lookup throws.
    ''' </summary>
    Public Function GetWindowCaption2(hWnd As Integer) As String
        Try
            Dim lList As List(Of OpenWindowList.SingleWindow) = GetOpenWindows()
            For i As Integer = 0 To lList.Count - 1
                If lList(i).hWnd = hWnd Then Return lList(i).sCaption
            Next
            Return "??"

        Catch ex As Exception
            LogError(ex.Message, "GetWindowCaption2")
            Return "??"
        End Try

    End Function


    Public Sub DoSetFocus(ByRef hWnd As Integer)

        LogMessage("Calling DoSetFocus " & hWnd.ToString)
        SetFocus(hWnd)

    End Sub


    Public Sub DoShowWindow(ByRef hWnd As Integer)

        LogMessage("Calling DoShowWindow " & hWnd.ToString)
        ShowWindow(hWnd, SW_SHOW)

    End Sub


    ''' <summary>
    ''' Runs only when a Logger exists, so the extra GetParent call is skipped when logging is off.
    ''' A parent of 0 is logged as having no parent.
    ''' </summary>
    Public Sub LogParentDescription(ByRef hWndChild As Integer)

        If Not Logger Is Nothing Then
            Dim LogText As String = "Parent van MailToFile window = "

            Dim hWnd As Integer = GetParent(hWndChild)

            If hWnd = 0 Then
                LogText = LogText & " < geen parent>"
            Else
                LogText = LogText & GetWindowCaption(hWnd)
            End If

            LogMessage(LogText)
        End If

    End Sub


    Public Function WindowTitle(ByRef hWnd As Integer) As String
        'Versie 960706

        WindowTitle = GetWindowCaption(hWnd)

    End Function


    ''' <summary>
    ''' IsZoomed returns a nonzero value for a maximized window, and CBool turns that into True.
    ''' </summary>
    Public Function IsMaximized(ByRef hWnd As Integer) As Boolean
        'Versie 960921

        Dim res As Boolean

        res = CBool(IsZoomed(hWnd))

        IsMaximized = res

    End Function


    ''' <summary>
    ''' Starts from the foreground window. With OnlyOLWindows set, it replaces that with a class
    ''' "rctrl_renwnd32" window, preferring an exact WindowCaption match and otherwise taking any
    ''' window of that class. If it ends with 0, it falls back to GetActiveWindow.
    ''' </summary>
    Public Function GetForeGroundOLWindow(Optional ByRef WindowCaption As Object = "", _
                                          Optional ByRef OnlyOLWindows As Boolean = False) As Integer

        Dim hWnd As Integer

        LogMessage("Calling GetForeGroundOLWindow")

        hWnd = GetForegroundWindowHandle()

        If OnlyOLWindows Then
            ' Like with an empty pattern matches only an empty string, so any non-empty caption
            ' goes to the exact-caption lookup first.
            If WindowCaption Like "" Then
                hWnd = APIs.FindWindow("rctrl_renwnd32", vbNullString)
            Else
                hWnd = APIs.FindWindow("rctrl_renwnd32", WindowCaption)
                If hWnd = 0 Then
                    hWnd = APIs.FindWindow("rctrl_renwnd32", vbNullString)
                End If
            End If
        End If

        If hWnd = 0 Then
            hWnd = GetActiveWindow
        End If
        GetForeGroundOLWindow = hWnd

    End Function

    ''' <summary>
    ''' True only if hWnd is the very window FindWindow returns for class "rctrl_renwnd32". A second
    ''' window of that class gives False. SendFromWord works the same way for class "OpusApp".
    ''' </summary>
    Public Function SendFromOLWindow(ByRef hWnd As Integer) As Boolean

        LogMessage("Calling SendFromOLWindow " & hWnd.ToString)
        SendFromOLWindow = (APIs.FindWindow("rctrl_renwnd32", vbNullString) = hWnd)

    End Function


    Public Function SendFromWord(ByRef hWnd As Integer) As Boolean

        SendFromWord = (APIs.FindWindow("OpusApp", vbNullString) = hWnd)

    End Function

    ''' <summary>
    ''' Moves one step down the Z-order from CurrentHwnd, writing the next handle into FoundHwnd and
    ''' its caption into FoundTitle. At the end of the order it returns False with FoundHwnd = 0 and
    ''' the marker title "NoTitleFound".
    ''' </summary>
    Public Function FindNextWindowInZOrder(ByRef CurrentHwnd As Integer, _
                                           ByRef FoundHwnd As Integer, _
                                           ByRef FoundTitle As String) As Boolean

        'Legt FoundTitle vast

        Dim res As Boolean

        LogMessage("Calling FindNextWindowInZOrder")

        FoundHwnd = GetWindow(CurrentHwnd, GW_HWNDNEXT)

        If FoundHwnd = 0 Then
            res = False
            FoundTitle = "NoTitleFound"
        Else
            res = True
            FoundTitle = WindowTitle(FoundHwnd)
        End If

        FindNextWindowInZOrder = res

    End Function


    ''' <summary>
    ''' GetWindowThreadProcessId returns the thread id and writes the process id into pid. Both are
    ''' formatted after the window's caption.
    ''' </summary>
    Public Function GetThreadInfo(ByRef hWnd As Integer) As String
        Dim pid As Integer
        Dim tid As Integer

        tid = GetWindowThreadProcessId(hWnd, pid)

        GetThreadInfo = "'" & WindowTitle(hWnd) & "': ThreadID = " & tid & ", PID = " & pid

    End Function


    ''' <summary>
    ''' A window without an owner gives 0, and its caption is then read from handle 0.
    ''' </summary>
    Public Function GetOwnerInfo(ByRef hWnd As Integer) As String
        Dim OwnHnd As Integer

        OwnHnd = GetWindow(hWnd, GW_OWNER)

        GetOwnerInfo = "'" & WindowTitle(hWnd) & "': Owner = " & OwnHnd & " (" & WindowTitle(OwnHnd) & ")"

    End Function


    ''' <summary>
    ''' SetLayeredWindowAttributes has no effect until the window carries WS_EX_LAYERED, so the
    ''' style is added first. Alpha 0 is fully transparent and 255 is opaque. The color key of 0 is
    ''' ignored because only LWA_ALPHA is passed.
    ''' </summary>
    Public Sub SetOpacity(ByRef hWnd As Integer, ByRef Alpha As Byte)
        Dim wndLong As Integer

        wndLong = GetWindowLong(hWnd, GWL_EXSTYLE)
        wndLong = wndLong Or WS_EX_LAYERED

        SetWindowLong(hWnd, GWL_EXSTYLE, wndLong)
        SetLayeredWindowAttributes(hWnd, 0, Alpha, LWA_ALPHA)

    End Sub


    Public Function IsInForeground(ByRef hWnd As Integer) As Boolean

        Dim res As Boolean

        res = hWnd = APIs.GetForegroundWindow

        IsInForeground = res

    End Function

    ''' <summary>
    ''' Passes OwnedHandle as hWndInsertAfter, which places OwnerHnd directly behind OwnedHandle in
    ''' the Z-order without moving or resizing it. SWP_NOACTIVATE is not passed, so OwnerHnd may
    ''' also be activated.
    ''' </summary>
    Public Sub PositionWindows(ByRef OwnerHnd As Integer, ByRef OwnedHandle As Integer)

        LogMessage("Calling PositionWindows > SetWindowPos")

        SetWindowPos(OwnerHnd, OwnedHandle, 0, 0, 0, 0, (SWP_NOSIZE Or SWP_NOMOVE))
        'Si toutes les fenêtres sont dans la foreground. La fenêtre de derrière passe cachée.

    End Sub

    ''' <summary>
    ''' Puts the window in the topmost band, keeping its size and position. It does not activate the
    ''' window, and it shows it if it is hidden.
    ''' </summary>
    Public Sub SetWindowTopMost(ByRef wHnd As Integer)

        LogMessage("Calling SetWindowTopMost > SetWindowPos")

        SetWindowPos(wHnd, HWND_TOPMOST, 0, 0, 0, 0, (SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW))

    End Sub


    ''' <summary>
    ''' Turns the last Win32 error recorded by the marshaller into system message text. This needs
    ''' to run right after the failing call, before another API call replaces the error. The text is
    ''' limited to the 200-character buffer.
    ''' </summary>
    Public Function APIError() As String
        'Return an API error (Could this be part of WWWError()? )

        Dim AppBuffr As String, AppParam As IntPtr, ExP As Integer
        Dim MsgId As Integer, LangId As Integer, Params As IntPtr
        Dim erNum As Integer
        AppBuffr = Space$(200)                                  'create a buffer, because the DLL needs one
        ExP = FORMAT_MESSAGE_FROM_SYSTEM                        'get the DLL's attention
        AppParam = IntPtr.Zero                                  'no message source
        erNum = Marshal.GetLastWin32Error()                     'get the error we caused...
        MsgId = erNum                                           'I wonder what that var is for...
        LangId = LANG_NEUTRAL                                   'up to the system to pick a language
        Params = IntPtr.Zero                                    'we didn't mess with these
        ' With VBByRefStr, FormatMessage writes into AppBuffr in place, and that same string is
        ' returned.
        FormatMessage(ExP, AppParam, MsgId, LangId, AppBuffr, 200, Params) 'so get us the message
        APIError = AppBuffr                                   'give us the ErrorMessage

    End Function

    ''' <summary>
    ''' Posts nothing. SendMessage delivers WM_CLOSE and waits while the window handles it, so the
    ''' window may still refuse or prompt. The function returns True for any nonzero handle,
    ''' whatever the window does with the message.
    ''' </summary>
    Public Function CloseInspectorViaApi(ByRef hWnd As Long) As Boolean

        Const WM_CLOSE = &H10

        If Not hWnd = 0 Then

            CloseInspectorViaApi = True

            LogMessage("closing window result: " & SendMessage(hWnd, WM_CLOSE, 0, 0))

        Else

            CloseInspectorViaApi = False

        End If
    End Function

    ''' <summary>
    ''' DestroyWindow works only on windows created by the calling thread, so for windows of other
    ''' threads this returns False.
    ''' </summary>
    Public Function DestroyInspector(ByRef hWnd As Integer) As Boolean

        DestroyInspector = CBool(DestroyWindow(hWnd))

    End Function

    ''' <summary>
    ''' Same message lookup as APIError, but the text is shown in an exclamation message box instead
    ''' of being returned.
    ''' </summary>
    Public Sub ShowLastError()

        Dim AppBuffr As String, AppParam As IntPtr, ExP As Integer
        Dim MsgId As Integer, LangId As Integer, Params As IntPtr
        Dim erNum As Integer

        AppBuffr = Space(200)                                   'create a buffer, because the DLL needs one
        ExP = FORMAT_MESSAGE_FROM_SYSTEM                        'get the DLL's attention
        AppParam = IntPtr.Zero                                  'no message source
        erNum = Marshal.GetLastWin32Error()                     'get the error
        MsgId = erNum                                           'Into a message...
        LangId = LANG_NEUTRAL                                   'LangId doesn't matter
        Params = IntPtr.Zero                                    'so it's NEUTRAL
        FormatMessage(ExP, AppParam, MsgId, LangId, AppBuffr, 200, Params) 'Translate the error into a real message
        MsgBox(AppBuffr, MsgBoxStyle.Exclamation, "MailToFile")

    End Sub


    Public Function WindowsMajorVersion() As Integer

        Dim osInfo As OSVERSIONINFO
        ' GetVersionEx uses this size field to know which layout it was given, so it must be set
        ' before the call.
        osInfo.dwOSVersionInfoSize = Len(osInfo)

        If GetVersionEx(osInfo) Then
            WindowsMajorVersion = osInfo.dwMajorVersion
        Else
            ' -1 marks a failed GetVersionEx call, which keeps it apart from any real major
            ' version.
            WindowsMajorVersion = -1
        End If

    End Function


    ''' <summary>
    ''' IsWow64Process sets the flag nonzero when the current process is a 32-bit process on 64-bit
    ''' Windows. A 64-bit process therefore gets False.
    ''' </summary>
    Public Function Is64bit() As Boolean

        Dim iRes As Integer
        Dim ProcessHwnd As Integer
        Dim b64bit As Integer

        ProcessHwnd = GetCurrentProcess()

        iRes = IsWow64Process(ProcessHwnd, b64bit)

        Is64bit = (b64bit <> 0)

    End Function

    ''' <summary>
    ''' Scans the main window titles of all processes in enumeration order and returns the first
    ''' title containing searchWildCard, comparing by case only when MatchCase is set. The text is
    ''' matched as a plain substring, not as a wildcard pattern.
    ''' </summary>
    Friend Function SearchForWindow(ByVal searchWildCard As String, _
                                    Optional ByVal MatchCase As Boolean = False) As String

        Dim process As New System.Diagnostics.Process
        Dim oProc As System.Diagnostics.Process
        Dim processList() As System.Diagnostics.Process
        Dim sTitel As String
        LogMessage("Calling SearchForWindow")
        processList = System.Diagnostics.Process.GetProcesses

        For Each oProc In processList
            sTitel = oProc.MainWindowTitle
            ' Only titles strictly longer than the search text are checked, so searching "abc"
            ' skips a title that is exactly "abc". Processes without a main window have an empty
            ' title and are always skipped.
            If sTitel.Length > searchWildCard.Length Then
                If MatchCase Then
                    If sTitel.Contains(searchWildCard) Then
                        Return oProc.MainWindowTitle
                    End If
                Else
                    If sTitel.ToLower().Contains(searchWildCard.ToLower()) Then
                        Return oProc.MainWindowTitle
                    End If
                End If
            End If
        Next

        'Wrong search title
        Return ""

    End Function

    ''' <summary>
    ''' Formats a handle for log lines as the number followed by the caption in brackets, for
    ''' example "1234 [Caption]".
    ''' </summary>
    Friend Function LogHandle(ByVal hWnd As Integer) As String
        Return hWnd.ToString() & " [" & GetWindowCaption(hWnd) & "]"
    End Function

End Module 'WindowAPICalls
