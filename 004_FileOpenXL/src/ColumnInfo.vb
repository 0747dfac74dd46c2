Friend Class ColumnInfo

    Private Const _DefaultDisplayIndices As String = "0124356"                  ' Default DisplayIndex of each visible column
    ''' <summary>
    ''' The default widths match, in OrderIndex order, the widths given to the seven visible columns
    ''' in New.
    ''' </summary>
    Private Const _DefaultColumnWidths As String = "120;270;200;200;60;60;60"   ' Default ColumnWidths (_ColumnWidths = "{Width1};{Width2} ... {Width7}"
    Private Const _DefaultWidth As Integer = 100                                ' Column Width = 100 if other
    Private _DisplayIndices As String
    Private _ColumnWidths As String
    Private _SortColumn As String = ""
    Private _SortDirection As String = ""
    Private _ErrorMsg As String = ""
    Private _AllColumns As List(Of SingleColumnType) = New List(Of SingleColumnType)
    Private _DisplayOrderColumns As List(Of DisplayColumnType) = New List(Of DisplayColumnType)

    Friend Sub New()
        Try
            _AllColumns.Add(New SingleColumnType("mi_MsgFile", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_MailID", 0, 120, True, My.Resources.ColDate))
            _AllColumns.Add(New SingleColumnType("mi_Title", 1, 270, True, My.Resources.ColSubject))
            _AllColumns.Add(New SingleColumnType("mi_Subject", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_From", 2, 200, True, My.Resources.ColFromTo))
            _AllColumns.Add(New SingleColumnType("mi_To", 4, 200, True, My.Resources.ColBy))
            _AllColumns.Add(New SingleColumnType("mi_CC", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_BCC", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_MailToFile", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_InOut", 3, 60, True, My.Resources.ColInOut))
            _AllColumns.Add(New SingleColumnType("mi_OutlookVersion", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_WindowsVersion", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_Attachments", 5, 60, True, My.Resources.ColAttachments))
            ' In internal mode mi_DBRef is hidden and mi_Conversation takes display index 6. Seven
            ' columns stay visible either way, unless ColDBRef is false, which leaves six.
            If LocalNetwork.GetRegKeyValue("Software\FileOpen\SETTINGS", "ShowInternalID", LocalNetwork.HKeys_Enum.CURRENT_USER, "").ToLower = "true" Then
                _AllColumns.Add(New SingleColumnType("mi_DBRef", 0, 0, False))
            Else
                _AllColumns.Add(New SingleColumnType("mi_DBRef", 6, 60, LocalNetwork.GetRegKeyValue("Software\FileOpen\USER_SETTINGS", "ColDBRef", LocalNetwork.HKeys_Enum.CURRENT_USER, "True").ToLower = "true", My.Resources.ColDBRef))
            End If
            _AllColumns.Add(New SingleColumnType("mi_Database", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_Body", 0, 0, False))
            If LocalNetwork.GetRegKeyValue("Software\FileOpen\SETTINGS", "ShowInternalID", LocalNetwork.HKeys_Enum.CURRENT_USER, "").ToLower = "true" Then          ' In internal mode the conversation column is shown
                _AllColumns.Add(New SingleColumnType("mi_Conversation", 6, 250, True))
            Else
                _AllColumns.Add(New SingleColumnType("mi_Conversation", 0, 0, False))
            End If
            _AllColumns.Add(New SingleColumnType("mi_Location", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_MsgName", 0, 0, False))
            _AllColumns.Add(New SingleColumnType("mi_HTMLBody", 0, 0, False))
            Dim DisplayIndex As Integer = 0
            Dim i As Integer
            ' OrderIndex is the position among visible columns in the order added here.
            ' DisplayIndex comes from the constructor argument. For example, mi_To gets OrderIndex
            ' 3 and DisplayIndex 4.
            For i = 0 To _AllColumns.Count - 1
                If _AllColumns(i).Visible Then
                    _DisplayOrderColumns.Add(New DisplayColumnType(_AllColumns(i).Name, DisplayIndex, _AllColumns(i).DisplayIndex, _AllColumns(i).Width))
                    DisplayIndex += 1
                End If
            Next
        Catch ex As Exception
            _ErrorMsg = ex.Message
        End Try
    End Sub

    Friend Property DisplayIndices() As String
        'Getting _DisplayIndices returns the DisplayIndex of each visible column, sorted on OrderIndex.
        '_DisplayOrderColumns only stores the visible columns.
        'Setting the _DisplayIndices causes a checking of the input, and an update of the
        'DisplayIndex values in _DisplayOrderColumns
        Get
            ' Concatenates one digit per visible column in OrderIndex order, for example "0124356"
            ' for the layout built in New.
            _DisplayOrderColumns.Sort(_OIComparer)      ' Sort on OrderIndex
            _DisplayIndices = ""
            Dim i As Integer
            For i = 0 To _DisplayOrderColumns.Count - 1
                _DisplayIndices &= _DisplayOrderColumns(i).DisplayIndex.ToString
            Next
            Return _DisplayIndices
        End Get

        'Setting _DisplayIndices with input, check the string and use default value if incorrect
        Set(ByVal i_DisplayIndices As String)
            _DisplayIndices = i_DisplayIndices
            CheckDisplayIndices(_DisplayIndices)
            _DisplayOrderColumns.Sort(_OIComparer)
            Dim i As Integer
            For i = 0 To _DisplayOrderColumns.Count - 1
                ' Digit i becomes the DisplayIndex of the column with OrderIndex i. With only six
                ' visible columns, the seventh digit is ignored.
                _DisplayOrderColumns(i).DisplayIndex = CInt(_DisplayIndices.Substring(i, 1))
            Next
        End Set
    End Property

    Friend Property ColumnWidths() As String
        'Getting _ColumnWidths generates a ';' separated ColumnWidths string sorted on OrderIndex
        'Setting _ColumnWidths sets the widths of the visible columns

        Get
            _DisplayOrderColumns.Sort(_OIComparer)      ' Sort on OrderIndex
            _ColumnWidths = ""
            Dim i As Integer
            For i = 0 To _DisplayOrderColumns.Count - 1
                _ColumnWidths &= _DisplayOrderColumns(i).Width.ToString & ";"
            Next
            ' Removes the trailing ";". This assumes at least one visible column, since an empty
            ' string would make Substring throw.
            _ColumnWidths = _ColumnWidths.Substring(0, _ColumnWidths.Length - 1)
            Return _ColumnWidths
        End Get

        'Setting _ColumnWidths from the input (if correct) (Width1;Width2; ... WidthN).
        'Parse input and stores the widths.
        Set(ByVal i_ColumnWidths As String)
            Try
                _ColumnWidths = i_ColumnWidths
                CheckColumnWidths(_ColumnWidths)
                Dim i As Integer
                Dim ColumnInfoItems() As String = _ColumnWidths.Split(";".ToCharArray)

                ' With six visible columns, the seven-item default used for a failed check is
                ' rejected here. Only _ErrorMsg changes and the widths stay as they were.
                If ColumnInfoItems.Length <> _DisplayOrderColumns.Count Then
                    _ErrorMsg = "Invalid ColumnWidths: " & _ColumnWidths
                    Exit Property
                End If

                _DisplayOrderColumns.Sort(_OIComparer)
                For i = 0 To _DisplayOrderColumns.Count - 1
                    ' CInt on a non-numeric item throws into the Catch. Widths already assigned
                    ' before that item keep their new values.
                    _DisplayOrderColumns(i).Width = CInt(ColumnInfoItems(i))
                Next
            Catch ex As Exception
                _ErrorMsg = ex.Message
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Affects only visible columns. Name is matched case-sensitively, and an unknown name is
    ''' ignored.
    ''' </summary>
    Friend Sub SetColumnValues(ByVal Name As String, ByVal DisplayIndex As Integer, ByVal Width As Integer)
        Dim i As Integer
        For i = 0 To _DisplayOrderColumns.Count - 1
            If _DisplayOrderColumns(i).Name = Name Then
                _DisplayOrderColumns(i).DisplayIndex = DisplayIndex
                _DisplayOrderColumns(i).Width = Width
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' A hidden or unknown column reports _DefaultWidth (100).
    ''' </summary>
    Friend Function GetColumnWidth(ByVal Name As String) As Integer
        Try
            Dim i As Integer
            For i = 0 To _DisplayOrderColumns.Count - 1
                If _DisplayOrderColumns(i).Name = Name Then
                    Return _DisplayOrderColumns(i).Width
                End If
            Next
            Return _DefaultWidth
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return _DefaultWidth
        End Try
    End Function

    Friend Property SortColumn() As String
        Get
            Return _SortColumn
        End Get
        Set(ByVal value As String)
            _SortColumn = value
        End Set
    End Property

    Friend Property SortDirection() As String
        Get
            Return _SortDirection
        End Get
        Set(ByVal value As String)
            _SortDirection = value
        End Set
    End Property

    ''' <summary>
    ''' Holds only the last error. Nothing in this class resets it.
    ''' </summary>
    Friend Property ErrorMsg() As String
        Get
            Return _ErrorMsg
        End Get
        Set(ByVal value As String)
            _ErrorMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so changes made by callers affect this instance.
    ''' </summary>
    Friend ReadOnly Property Columns() As List(Of SingleColumnType)
        Get
            Return _AllColumns
        End Get
    End Property

    Friend ReadOnly Property DisplayOrderColumns() As List(Of String) 'Return all visible columns in the sequence of the DisplayIndex
        Get
            Try
                Dim DisplayOrderColNames As List(Of String) = New List(Of String)
                ' Sorts the shared list in place by DisplayIndex. For this reason DisplayIndices
                ' and ColumnWidths sort it back by OrderIndex before reading it.
                _DisplayOrderColumns.Sort(_DIComparer)
                For i = 0 To _DisplayOrderColumns.Count - 1
                    DisplayOrderColNames.Add(_DisplayOrderColumns(i).Name)
                Next i
                Return DisplayOrderColNames
            Catch ex As Exception
                _ErrorMsg = ex.Message
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Lists every name in _AllColumns, hidden columns and mi_Body included.
    ''' </summary>
    Friend ReadOnly Property AllColumnsExceptBody() As List(Of String)
        Get
            Try
                Dim AllColNames As List(Of String) = New List(Of String)
                For i = 0 To _AllColumns.Count - 1
                    AllColNames.Add(_AllColumns(i).Name)
                Next i
                Return AllColNames
            Catch ex As Exception
                _ErrorMsg = ex.Message
                Return Nothing
            End Try
        End Get
    End Property

    Private Sub CheckDisplayIndices(ByRef m_DisplayIndices As String)
        ' A string with one character per visible column, containing every digit from 0 to the
        ' column count minus one, is a permutation of them, for example "6543210". Anything else
        ' falls back to the default.
        If m_DisplayIndices.Length <> _DisplayOrderColumns.Count Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If Not m_DisplayIndices.Contains("0") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If Not m_DisplayIndices.Contains("1") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If Not m_DisplayIndices.Contains("2") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If Not m_DisplayIndices.Contains("3") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If Not m_DisplayIndices.Contains("4") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If Not m_DisplayIndices.Contains("5") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If _DisplayOrderColumns.Count > 6 AndAlso Not m_DisplayIndices.Contains("6") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If m_DisplayIndices.Contains("7") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If m_DisplayIndices.Contains("8") Then m_DisplayIndices = _DefaultDisplayIndices : Exit Sub
        If m_DisplayIndices.Contains("9") Then m_DisplayIndices = _DefaultDisplayIndices
    End Sub

    Private Sub CheckColumnWidths(ByRef m_ColumnWidths As String)
        If m_ColumnWidths = "" Then m_ColumnWidths = _DefaultColumnWidths : Exit Sub
        ' One semicolon fewer than the visible columns, for example "120;270;200;200;60;60;60" for
        ' seven. "120;270" has one and falls back to the default. The items themselves are not checked to be numbers.
        If (m_ColumnWidths.Length - m_ColumnWidths.Replace(";", "").Length) <> _DisplayOrderColumns.Count - 1 Then m_ColumnWidths = _DefaultColumnWidths : Exit Sub
    End Sub

    '_DisplayOrderColumns stores the visible columns with their name, OrderIndex, DisplayIndex and width
    'The sorting can be done on:
    ' a) the OrderIndex, the sequence in which the visible columns were added
    ' b) the DisplayIndex, the sequence in the column view

    'Objects for comparing on DisplayIndex
    Private Class DIColumnComparer
        Implements IComparer(Of DisplayColumnType)
        Private Function Compare(ByVal x As DisplayColumnType, ByVal y As DisplayColumnType) As Integer Implements IComparer(Of DisplayColumnType).Compare
            ' Compares the indices as text. This matches numeric order only while every index is a
            ' single digit, which holds for the seven visible columns (0 to 6). List.Sort is not
            ' stable, so columns with equal indices come out in no fixed order.
            Return x.DisplayIndex.ToString.CompareTo(y.DisplayIndex.ToString)
        End Function
    End Class
    Private _DIComparer As DIColumnComparer = New DIColumnComparer       ' Initialisation of Object for comparing on DisplayIndex

    'Objects for comparing on OrderIndex
    Private Class OIColumnComparer
        Implements IComparer(Of DisplayColumnType)
        Private Function Compare(ByVal x As DisplayColumnType, ByVal y As DisplayColumnType) As Integer Implements IComparer(Of DisplayColumnType).Compare
            Return x.OrderIndex.ToString.CompareTo(y.OrderIndex.ToString)
        End Function
    End Class

    Private _OIComparer As OIColumnComparer = New OIColumnComparer

    Friend Class SingleColumnType
        Friend Name As String
        Friend DisplayIndex As Integer
        Friend Width As Integer
        Friend Visible As Boolean
        Friend HeaderText As String
        Friend OrderIndex As Integer

        Friend Sub New(ByVal scName As String, ByVal scDisplayIndex As Integer, ByVal scWidth As Integer, ByVal scVisible As Boolean, Optional ByVal scHeaderText As String = "")
            Name = scName
            DisplayIndex = scDisplayIndex
            Width = scWidth
            Visible = scVisible
            HeaderText = scHeaderText
        End Sub
    End Class

    Friend Class DisplayColumnType
        Friend OrderIndex As Integer
        Friend Name As String
        Friend DisplayIndex As Integer
        Friend Width As Integer
        Friend Sub New(ByVal dtName As String, ByVal dtOrderIndex As Integer, ByVal dtDisplayIndex As Integer, ByVal dtWidth As Integer)
            Name = dtName
            OrderIndex = dtOrderIndex
            DisplayIndex = dtDisplayIndex
            Width = dtWidth
        End Sub
    End Class

End Class
