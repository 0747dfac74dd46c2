Imports Microsoft.Office.Interop.Access.Dao

Partial Friend Class CDatabase
    ''' <summary>
    ''' Adds an empty record to TableName and returns the value that the database gave its
    ''' IDColumn (an AutoNumber); "" when the database is closed or the add fails.
    ''' </summary>
    Public Function AddERecord(TableName As String, IDColumn As String) As String
        Dim rs As Object = Nothing
        Try
            LogMethod("AddERecord", True)
            If Not IsOpen Then
                LogValue("Me.IsOpen", "False")
                Return ""
            End If
            rs = DBObj.OpenRecordset(TableName)
            rs.AddNew()
            rs.Update()
            rs.Bookmark = rs.LastModified
            Return CStr(rs.Fields(IDColumn).Value)
        Catch ex As Exception
            LogError(ex.Message, "AddERecord")
            Return ""
        Finally
            If rs IsNot Nothing Then rs.Close()
            LogMethod("AddERecord", False)
        End Try
    End Function
End Class
