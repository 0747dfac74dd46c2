''' <summary>
''' Keeps a cache of M2FDataset objects, one per directory, in a list sorted case-insensitively on
''' DataSetName so that lookups can use BinarySearch. Most methods build a template dataset named by
''' GetDir(DirName, False) to find the directory's dataset. They then scan its first table row by
''' row for the row whose first column holds the file's full path, and add, return, rename or delete
''' that row. AddDS keeps the list in order as it inserts; if a stored DataSetName is changed
''' elsewhere, Sort must be called before the next search. GetDS(String) instead uses a linear Find,
''' passing the name through the shared _DirName field. Most methods swallow exceptions and then
''' return Nothing or do nothing.
''' </summary>
Friend Class DatasetList

    'Declaration of Dataset List dsList
    'Objects can be created,removed and counted on specified index (i)
    'Objects can be found by searching for Directory Name (DirName)

    Private _DatasetList As List(Of M2FDataset)
    ''' <summary>
    ''' The one comparer is used for BinarySearch, insertion and Sort, so all of them agree on a
    ''' single case-insensitive order.
    ''' </summary>
    Private _Comparer As DSComparer = New DSComparer
    ''' <summary>
    ''' Holds the search key for FindDS, because the Predicate passed to List.Find receives only the
    ''' dataset; GetDS sets it just before calling Find.
    ''' </summary>
    Private _DirName As String

    Public Sub New()
        _DatasetList = New List(Of M2FDataset)
        ' Sorting the empty list has no effect; the order is actually kept by AddDS inserting at
        ' the BinarySearch position.
        _DatasetList.Sort(_Comparer)
    End Sub

    Friend Sub AddDS(ByVal DS As M2FDataset)
        Dim found As Integer
        ' A negative result is the bitwise complement of the index where DS would go, so an insert
        ' there keeps the list sorted.
        found = _DatasetList.BinarySearch(DS, _Comparer)
        If found < 0 Then
            ' Xor -1 flips every bit, the same as Not; for example, -3 Xor -1 = 2, so DS is
            ' inserted at index 2.
            found = found Xor -1
            _DatasetList.Insert(found, DS)
        Else
            ' A dataset whose name matches in any letter case is replaced, so each directory name
            ' appears at most once.
            _DatasetList(found) = DS
        End If
        ' The stored dataset, whether new or a replacement, is stamped with the current time.
        _DatasetList(found).Moment = Now()
    End Sub

    Friend Sub AddDSMsg(ByVal DirName As String, ByVal MsgArray() As Object)
        Try
            If MsgArray Is Nothing Then Exit Sub
            ' The template serves only as the search key, since DSComparer compares DataSetName
            ' alone.
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)
            Dim found As Integer
            found = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                Exit Sub
            Else
                Try
                    Dim dRow As DataRow
                    For Each dRow In _DatasetList(found).Tables(0).Rows
                        ' Only the first row whose path ends in "\" plus element 19 is removed;
                        ' the backslash keeps "b.msg" from matching "...\ab.msg".
                        If dRow.ItemArray(0).ToString.ToLower.EndsWith("\" & MsgArray(19).ToString.ToLower) Then
                            dRow.Delete()
                            ' Leaving the loop straight after Delete means enumeration does not
                            ' continue over the changed collection.
                            Exit For
                        End If
                    Next
                    ' Column 0 is rebuilt as GetDir(DirName, True) plus the file name, the same
                    ' form that GetDSRow and the row removals compare against.
                    MsgArray(0) = GetDir(DirName, True) & MsgArray(19)
                    ' Rows.Add() appends an empty row, and assigning ItemArray then fills its
                    ' columns in order from MsgArray.
                    _DatasetList(found).Tables(0).Rows.Add().ItemArray = MsgArray
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Function GetDS(ByVal DirName As String) As M2FDataset
        If _DatasetList.Count = 0 Then
            GetDS = Nothing
        Else
            _DirName = DirName
            ' Unlike the other lookups, this is a linear search, and DirName is compared as given,
            ' without passing through GetDir.
            GetDS = _DatasetList.Find(AddressOf FindDS)
        End If
    End Function

    Friend Function GetDSRow(ByVal DirName As String, ByVal Filename As String) As DataRow
        Try
            If _DatasetList.Count = 0 Then
                GetDSRow = Nothing
                Exit Function
            End If
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)
            Dim found As Integer
            found = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                GetDSRow = Nothing
            Else
                ' The key is lower-cased once here, and each row's column 0 is lower-cased in
                ' turn, making the match case-insensitive.
                Dim fname As String = (GetDir(DirName, True) & Filename).ToLower
                Dim dRow As DataRow
                For Each dRow In _DatasetList(found).Tables(0).Rows
                    If dRow.ItemArray(0).ToString.ToLower = fname Then
                        ' This is the live row in the table, so changes made to it change the
                        ' cached dataset.
                        Return dRow
                    End If
                Next
                GetDSRow = Nothing
            End If
        Catch ex As Exception
            GetDSRow = Nothing
        End Try
    End Function

    Friend Sub RenameFile(ByVal FullnameOld As String, ByVal FullnameNew As String)
        Try
            If _DatasetList.Count = 0 Then Exit Sub
            FullnameOld = RenameExtension(FullnameOld, "msg")
            ' The path as the rows hold it (Mono hands back its file paths with "/").
            FullnameOld = GetDir(FullnameOld, False)
            ' A name with no "\" makes Substring(0, -1) throw; the exception is caught and nothing
            ' is renamed.
            Dim DirName As String = FullnameOld.Substring(0, FullnameOld.LastIndexOf("\"))
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)
            Dim found As Integer
            found = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                Exit Sub
            Else
                ' Takes the text after the last "\", so "C:\a\b.msg" gives "b.msg"; with no "\" at
                ' all, the whole string is used.
                Dim MsgNameNew = FullnameNew.Substring(FullnameNew.LastIndexOf("\") + 1)
                Dim dRow As DataRow
                For Each dRow In _DatasetList(found).Tables(0).Rows
                    If dRow("mi_MsgFile").ToString.ToLower = FullnameOld.ToLower Then
                        ' The new full name is stored exactly as passed, while the old one was
                        ' matched after GetDir and RenameExtension.
                        dRow("mi_MsgFile") = FullnameNew
                        dRow("mi_MsgName") = MsgNameNew
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function FindDS(ByVal dsFind As DataSet) As Boolean
        ' Compares case-insensitively, matching the ordering rule that DSComparer uses.
        If dsFind.DataSetName.ToLower = _DirName.ToLower Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Function GetDS(ByVal Index As Integer) As DataSet
        Try
            ' Any index outside 0 to Count - 1 returns Nothing instead of throwing.
            If Index < 0 Then
                GetDS = Nothing
                Exit Function
            End If
            If Index >= _DatasetList.Count Then
                GetDS = Nothing
                Exit Function
            End If
            GetDS = _DatasetList(Index)
        Catch ex As Exception
            GetDS = Nothing
        End Try
    End Function

    Friend Sub RemoveDS(ByVal DirName As String)
        'Remove by name
        '(If Dataset present then deletion)
        Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
        DSTemplate.DataSetName = GetDir(DirName, False)
        Dim found As Integer
        found = _DatasetList.BinarySearch(DSTemplate, _Comparer)

        If found >= 0 Then
            Try
                ' The rename breaks the list's sort order only for an instant, because RemoveAt at
                ' the same index follows. Other holders of this object will see the name
                ' "<remove>".
                _DatasetList(found).DataSetName = "<remove>"
            Catch ex As Exception
            End Try
            _DatasetList.RemoveAt(found)
        End If
    End Sub

    Friend Sub RemoveDS(ByVal DirName As String, ByVal FileName As String)
        'Remove by name
        '(If Dataset present then deletion)
        Try
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)

            Dim found As Integer = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                Exit Sub
            Else
                Try
                    Dim dRow As DataRow
                    For Each dRow In _DatasetList(found).Tables(0).Rows
                        ' Matches on the file-name ending, so FileName needs no directory; only
                        ' the first such row is deleted.
                        If dRow.ItemArray(0).ToString.ToLower.EndsWith("\" & FileName.ToLower) Then
                            dRow.Delete()
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Function RemoveDSRow(ByVal DirName As String, ByVal FullName As String) As DataRow
        Try
            ' The path as the rows hold it (Mono hands back its file paths with "/").
            FullName = GetDir(FullName, False)
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)
            Dim found As Integer
            found = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                Return Nothing
            Else
                Try
                    Dim dRow As DataRow
                    For Each dRow In _DatasetList(found).Tables(0).Rows
                        If dRow.ItemArray(0).ToString.ToLower = FullName.ToLower Then                   ' Case-insensitive comparison
                            ' Row is a detached copy of dRow's values, so it can still be read
                            ' after dRow is deleted.
                            Dim Row As DataRow = dRow.Table.NewRow()
                            Row.ItemArray = dRow.ItemArray
                            dRow.Delete()
                            Return Row
                        End If
                    Next
                Catch ex As Exception
                End Try
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Friend Function CopyDSRow(ByVal DirName As String, ByVal FullName As String) As DataRow
        Try
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)
            Dim found As Integer
            found = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                Return Nothing
            Else
                Try
                    Dim dRow As DataRow
                    For Each dRow In _DatasetList(found).Tables(0).Rows
                        If dRow.ItemArray(0).ToString.ToLower = FullName.ToLower Then                   ' Case-insensitive comparison
                            ' Unlike RemoveDSRow, this returns the live row itself rather than a
                            ' detached copy, and FullName is not passed through GetDir first.
                            Return dRow
                        End If
                    Next
                Catch ex As Exception
                End Try
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Friend Sub RemoveDS(ByVal FullName As String, ByVal RemoveFile As Boolean)
        'Remove by name of Full Name of File
        'Set RemoveFile True if Dataset Row is to be removed too
        Try
            ' The directory is everything before the last "\"; a name without one throws, and the
            ' exception is swallowed.
            Dim DirName As String = FullName.Substring(0, FullName.LastIndexOf("\"))
            Dim DSTemplate As New M2FDataset(GetDir(DirName, False))
            DSTemplate.DataSetName = GetDir(DirName, False)

            Dim found As Integer
            found = _DatasetList.BinarySearch(DSTemplate, _Comparer)
            If found < 0 Then
                Exit Sub
            Else
                Try
                    Dim dRow As DataRow
                    For Each dRow In _DatasetList(found).Tables(0).Rows
                        ' Requires the whole path to match in any case; only the first matching
                        ' row is deleted.
                        If dRow.ItemArray(0).ToString.ToLower = FullName.ToLower Then
                            dRow.Delete()
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub RemoveDS(ByVal Index As Integer)
        'Remove by number
        Try

            ' Out-of-range indices are ignored silently.
            If Index < 0 Then
                Exit Sub
            End If

            If Index >= _DatasetList.Count Then
                Exit Sub
            End If
            _DatasetList.RemoveAt(Index)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub RemoveAll()
        ' Once the list is empty, GetDS and GetDSRow return Nothing at once.
        _DatasetList.Clear()
    End Sub

    Friend Sub Sort()
        ' Must be called after a stored DataSetName changes, since every BinarySearch here assumes
        ' sorted order.
        _DatasetList.Sort(_Comparer)
    End Sub

    Friend ReadOnly Property Count() As Integer
        Get
            Return _DatasetList.Count
        End Get
    End Property

    Private Class DSComparer
        Implements IComparer(Of M2FDataset)
        Friend Function Compare(ByVal x As M2FDataset, ByVal y As M2FDataset) As Integer Implements IComparer(Of M2FDataset).Compare
            ' ToLower on both names makes "C:\A" and "c:\a" equal, so the two refer to the same
            ' dataset.
            Return x.DataSetName.ToLower.CompareTo(y.DataSetName.ToLower)
        End Function
    End Class

End Class
