''' <summary>
''' The shortcut files (.lnk) offered in the shortcuts box: their full names, the names shown, and
''' the folders they point at.
''' </summary>
Friend Class ShortcutList
    Private _FullNames As New List(Of String)

    Friend Property ListOfFullNames As List(Of String)
        Get
            Return _FullNames
        End Get
        Set(value As List(Of String))
            ' Nothing, which Shortcuts() returns on an error, leaves the list empty.
            _FullNames = If(value, New List(Of String))
        End Set
    End Property

    Friend Sub Clear()
        _FullNames.Clear()
    End Sub

    Friend ReadOnly Property Count As Integer
        Get
            Return _FullNames.Count
        End Get
    End Property

    ''' <summary>
    ''' The name shown for shortcut Index: its file name without ".lnk", e.g. "Clients" for
    ''' "C:\Shortcuts\Clients.lnk".
    ''' </summary>
    Friend ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            Dim Name As String = _FullNames(Index).Substring(_FullNames(Index).LastIndexOfAny({"\"c, "/"c}) + 1)
            If Name.ToLower.EndsWith(".lnk") Then Name = Name.Substring(0, Name.Length - 4)
            Return Name
        End Get
    End Property

    ''' <summary>The folder that shortcut Index points at, or "" when it can't be resolved.</summary>
    Friend ReadOnly Property Path(ByVal Index As Integer) As String
        Get
            Return Library.ResolveShortcut(_FullNames(Index))
        End Get
    End Property
End Class
