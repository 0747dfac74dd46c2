Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' The window functions of the add-in: the user32 calls (APIs) and the list of the open top-level
''' windows (OpenWindowList). Outside Windows user32 is missing and the calls throw; the callers
''' catch that.
''' </summary>
Namespace Global.ObvoTor
    Public Module APIs
        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
        End Function
        <DllImport("user32.dll")>
        Public Function GetForegroundWindow() As IntPtr
        End Function
        <DllImport("user32.dll")>
        Public Function SetForegroundWindow(ByVal hWnd As Integer) As Boolean
        End Function
        ''' <summary>
        ''' Copies at most nMaxCount characters, the terminating null included, into lpString, and
        ''' returns the number of characters copied.
        ''' </summary>
        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Public Function GetWindowText(ByVal hWnd As Integer, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
        End Function
        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Public Function GetWindowTextLength(ByVal hWnd As Integer) As Integer
        End Function
        <DllImport("user32.dll")>
        Public Function SetActiveWindow(ByVal hWnd As Integer) As Integer
        End Function
        <DllImport("user32.dll")>
        Friend Function EnumWindows(ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
        End Function
        <DllImport("user32.dll")>
        Friend Function IsWindowVisible(ByVal hWnd As Integer) As Boolean
        End Function
        ''' <summary>
        ''' Returning False from this callback ends EnumWindows' walk early; GetOpenWindows never
        ''' does.
        ''' </summary>
        Friend Delegate Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As IntPtr) As Boolean
    End Module

    Public Module OpenWindowList
        ''' <summary>One open window: its handle and its caption.</summary>
        Public Class SingleWindow
            ''' <summary>
            ''' The handle exactly as EnumWindows reported it, usable with the other APIs calls.
            ''' </summary>
            Public hWnd As Integer
            Public sCaption As String = ""
        End Class

        ''' <summary>The visible top-level windows that have a caption, in z-order.</summary>
        Public Function GetOpenWindows() As List(Of SingleWindow)
            Dim result As New List(Of SingleWindow)
            ' EnumWindows calls this lambda once for each top-level window before it returns, so
            ' result is complete by then; every path returns True, which keeps the walk going to
            ' the last window.
            APIs.EnumWindows(Function(hWnd As Integer, lParam As IntPtr) As Boolean
                                 ' A hidden window is left out, but returning True still moves on
                                 ' to the next one.
                                 If Not APIs.IsWindowVisible(hWnd) Then Return True
                                 Dim length As Integer = APIs.GetWindowTextLength(hWnd)
                                 ' Windows whose caption is empty are left out of the list.
                                 If length = 0 Then Return True
                                 ' GetWindowText counts the terminating null in nMaxCount, so the
                                 ' buffer gets one extra place. For example, a 5-character caption
                                 ' gives capacity 6, and all 5 characters come through.
                                 Dim caption As New StringBuilder(length + 1)
                                 APIs.GetWindowText(hWnd, caption, caption.Capacity)
                                 result.Add(New SingleWindow With {.hWnd = hWnd, .sCaption = caption.ToString})
                                 Return True
                             End Function, IntPtr.Zero)
            Return result
        End Function
    End Module
End Namespace
