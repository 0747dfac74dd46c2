''' <summary>
''' Keeps a list of integer window handles in which each handle appears at most once. AddToHandles
''' refuses zero and duplicates and logs each handle it adds, InHandles gives a handle's position or
''' -1, and RemoveFromHandles finds the handle through InHandles before removing it. Exceptions are
''' logged, not passed to the caller.
''' </summary>
Friend Class HwndPool
    Private m_Handles As List(Of Integer) = New List(Of Integer)

    Function InHandles(ByRef hWnd As Integer) As Integer
        Try
            If m_Handles.Contains(hWnd) Then
                Return m_Handles.IndexOf(hWnd)
            Else
                Return -1
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "InHandles")
            Return -1
        End Try
    End Function
 
    Sub AddToHandles(ByRef hWnd As Integer)
        Try
            If hWnd = 0 Then
                PublicValues.LogError("hWnd is 0", "")
                Exit Sub
            End If

            If m_Handles.Contains(hWnd) = False Then
                m_Handles.Add(hWnd)
                PublicValues.LogMessage("OLHANDLES => Added new Handle: " & WindowAPICalls.LogHandle(hWnd), CLogger.LogCommandType.StandardLog_Command)
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "AddToHandles")
        End Try

    End Sub

    Sub RemoveFromHandles(ByRef hWnd As Integer)
        ' InHandles gives -1 both for an absent handle and after a logged exception, so in either
        ' case nothing is removed.
        Dim index As Integer = InHandles(hWnd)
        If index >= 0 Then
            PublicValues.LogMessage("OLHANDLES => Removing Handle: " & WindowAPICalls.LogHandle(hWnd), CLogger.LogCommandType.StandardLog_Command)
            m_Handles.RemoveAt(index)

        End If
    End Sub

    Sub New()
    End Sub
    Sub ClearHandles()
        Try
            m_Handles.Clear()
        Catch
        End Try
    End Sub
End Class
