' Stand-in for DAO (Microsoft.Office.Interop.Access.Dao: DBEngine, Database, Recordset, Fields),
' which can't be had here. It works on a real database file through Microsoft.Data.Sqlite: a
' recordset holds the rows of its query; Edit, setting field values and Update write the changed
' values of the current row back to the table (or view) that the query reads; AddNew and Update
' insert a row.
Imports System.Data
Imports Microsoft.Data.Sqlite

Namespace Microsoft.Office.Interop.Access.Dao
    ''' <summary>
    ''' Options and Connect are ignored here, so a database is never opened exclusively or through a
    ''' connect string, unlike DAO.
    ''' </summary>
    Public Class DBEngine
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = False, Optional ByVal Connect As Object = Nothing) As Database
            If Not File.Exists(Name) Then Throw New IOException("Could not find file '" & Name & "'.")
            Dim Builder As New SqliteConnectionStringBuilder() With {.DataSource = Name, .Mode = If(CBool([ReadOnly]), SqliteOpenMode.ReadOnly, SqliteOpenMode.ReadWrite)}
            Dim Connection As New SqliteConnection(Builder.ToString())
            Connection.Open()
            Return New Database(Connection, Name)
        End Function
    End Class

    Public Class Database
        Private ReadOnly m_Connection As SqliteConnection
        Friend Sub New(ByVal Connection As SqliteConnection, ByVal Name As String)
            m_Connection = Connection
            Me.Name = Name
        End Sub
        Public ReadOnly Property Name As String

        ''' <summary>
        ''' Type, Options and LockEdit are ignored, so every recordset here takes Edit and AddNew,
        ''' where DAO refuses them on a snapshot or read-only recordset.
        ''' </summary>
        Public Function OpenRecordset(ByVal Source As String, Optional ByVal Type As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal LockEdit As Object = Nothing) As Recordset
            Dim Sql As String = Source
            If Not Sql.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then Sql = "SELECT * FROM [" & Source & "]"
            Return New Recordset(m_Connection, Sql)
        End Function

        Public Sub Execute(ByVal Query As String, Optional ByVal Options As Object = Nothing)
            Using Command As New SqliteCommand(Query, m_Connection)
                Command.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            m_Connection.Close()
        End Sub
    End Class

    Public Class Recordset
        Private ReadOnly m_Connection As SqliteConnection
        Private ReadOnly m_Sql As String
        Private ReadOnly m_Table As New DataTable()
        Private ReadOnly m_Sizes As New List(Of Integer)
        Private m_Position As Integer
        Private m_Original() As Object

        Friend Sub New(ByVal Connection As SqliteConnection, ByVal Sql As String)
            m_Connection = Connection
            m_Sql = Sql
            Using Command As New SqliteCommand(Sql, Connection)
                Using Reader As SqliteDataReader = Command.ExecuteReader()
                    For i As Integer = 0 To Reader.FieldCount - 1
                        m_Table.Columns.Add(Reader.GetName(i), GetType(Object))
                        
                    Next
                    While Reader.Read()
                        Dim Values(Reader.FieldCount - 1) As Object
                        Reader.GetValues(Values)
                        m_Table.Rows.Add(Values)
                    End While
                End Using
            End Using
            ' The declared column types of the source ("VARCHAR(50)") give the fields' sizes.
            Dim Declared As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Using Command As New SqliteCommand("PRAGMA table_info(" & SourceName() & ")", Connection)
                Using Reader As SqliteDataReader = Command.ExecuteReader()
                    While Reader.Read()
                        Declared(Reader.GetString(1)) = If(Reader.IsDBNull(2), "", Reader.GetString(2))
                    End While
                End Using
            End Using
            For Each Column As DataColumn In m_Table.Columns
                Dim TypeName As String = ""
                Declared.TryGetValue(Column.ColumnName, TypeName)
                m_Sizes.Add(DeclaredSize(TypeName))
            Next
        End Sub

        ' The table or view that the query reads.
        Private Function SourceName() As String
            Return Text.RegularExpressions.Regex.Match(m_Sql, "\bFROM\s+(\[[^\]]+\]|\S+)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value
        End Function

        ' The length of a text column as declared ("VARCHAR(50)"); 255, DAO's text size, when none is.
        Private Shared Function DeclaredSize(ByVal TypeName As String) As Integer
            Dim Match As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(If(TypeName, ""), "\((\d+)\)")
            If Match.Success Then Return CInt(Match.Groups(1).Value)
            Return 255
        End Function

        ''' <summary>
        ''' Counts every row of the query at once, where DAO counts only the records visited so far
        ''' in a dynaset or snapshot until MoveLast.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                Return m_Table.Rows.Count
            End Get
        End Property
        Public ReadOnly Property BOF As Boolean
            Get
                Return m_Table.Rows.Count = 0 OrElse m_Position < 0
            End Get
        End Property
        Public ReadOnly Property EOF As Boolean
            Get
                Return m_Position >= m_Table.Rows.Count
            End Get
        End Property
        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property
        Friend ReadOnly Property Table As DataTable
            Get
                Return m_Table
            End Get
        End Property
        Friend ReadOnly Property Sizes As List(Of Integer)
            Get
                Return m_Sizes
            End Get
        End Property
        Friend ReadOnly Property CurrentRow As DataRow
            Get
                If EOF OrElse m_Position < 0 Then Throw New InvalidOperationException("No current record.")
                Return m_Table.Rows(m_Position)
            End Get
        End Property

        ''' <summary>
        ''' On an empty recordset this raises nothing, where DAO raises "No current record".
        ''' </summary>
        Public Sub MoveFirst()
            m_Position = 0
        End Sub
        ''' <summary>
        ''' Past the last record this raises nothing, where DAO raises "No current record".
        ''' </summary>
        Public Sub MoveNext()
            m_Position += 1
        End Sub

        ''' <summary>Starts changing the current row; Update writes the changes.</summary>
        Public Sub Edit()
            m_Original = CurrentRow.ItemArray
        End Sub

        Private m_Adding As Boolean
        Private m_LastModified As Object

        ''' <summary>Starts a new record at the end; Update inserts it.</summary>
        Public Sub AddNew()
            ' The new row counts in RecordCount before Update and stays current after it; in DAO
            ' it appears only after Update, which returns to the record that was current before
            ' AddNew.
            m_Table.Rows.Add(m_Table.NewRow())
            m_Position = m_Table.Rows.Count - 1
            m_Adding = True
        End Sub

        ''' <summary>The bookmark of the record added or changed last.</summary>
        Public ReadOnly Property LastModified As Object
            Get
                Return m_LastModified
            End Get
        End Property

        ''' <summary>The current record's place; setting it makes that record current.</summary>
        Public Property Bookmark As Object
            Get
                Return m_Position
            End Get
            Set(ByVal value As Object)
                m_Position = CInt(value)
            End Set
        End Property

        ' Inserts the added row with the values that were set, then reads it back as the table holds it
        ' (an AutoNumber column gets its value).
        Private Sub Insert()
            Dim Row As DataRow = CurrentRow
            Using Command As New SqliteCommand() With {.Connection = m_Connection}
                Dim Names As New List(Of String)
                For i As Integer = 0 To m_Table.Columns.Count - 1
                    If Row(i) IsNot DBNull.Value Then
                        Names.Add("[" & m_Table.Columns(i).ColumnName & "]")
                        Command.Parameters.AddWithValue("@v" & Names.Count, Row(i))
                    End If
                Next
                Command.CommandText = "INSERT INTO " & SourceName() & If(Names.Count = 0, " DEFAULT VALUES", " (" & String.Join(", ", Names) & ") VALUES (" & String.Join(", ", Enumerable.Range(1, Names.Count).Select(Function(i) "@v" & i)) & ")") & "; SELECT * FROM " & SourceName() & " WHERE rowid = last_insert_rowid()"
                Using Reader As SqliteDataReader = Command.ExecuteReader()
                    If Reader.Read() Then
                        For i As Integer = 0 To Reader.FieldCount - 1
                            If m_Table.Columns.Contains(Reader.GetName(i)) Then Row(Reader.GetName(i)) = Reader.GetValue(i)
                        Next
                    End If
                End Using
            End Using
            m_Adding = False
            m_LastModified = m_Position
        End Sub

        ''' <summary>Writes the changed fields of the current row to the table or view that the query reads.</summary>
        Public Sub Update()
            If m_Adding Then Insert() : Return
            If m_Original Is Nothing Then Throw New InvalidOperationException("Update without Edit.")
            m_LastModified = m_Position
            Dim Row As DataRow = CurrentRow
            Using Command As New SqliteCommand() With {.Connection = m_Connection}
                Dim Sets As New List(Of String)
                Dim Wheres As New List(Of String)
                For i As Integer = 0 To m_Table.Columns.Count - 1
                    Dim Column As String = "[" & m_Table.Columns(i).ColumnName & "]"
                    ' The row is found by all its original values, so any other row holding the
                    ' same values changes too, where DAO changes only the current record.
                    If Not Object.Equals(Row(i), m_Original(i)) Then
                        Sets.Add(Column & " = @v" & i)
                        Command.Parameters.AddWithValue("@v" & i, If(Row(i), DBNull.Value))
                    End If
                    If m_Original(i) Is DBNull.Value OrElse m_Original(i) Is Nothing Then
                        Wheres.Add(Column & " IS NULL")
                    Else
                        Wheres.Add(Column & " = @o" & i)
                        Command.Parameters.AddWithValue("@o" & i, m_Original(i))
                    End If
                Next
                If Sets.Count > 0 Then
                    Command.CommandText = "UPDATE " & SourceName() & " SET " & String.Join(", ", Sets) & " WHERE " & String.Join(" AND ", Wheres)
                    Command.ExecuteNonQuery()
                End If
            End Using
            m_Original = Nothing
        End Sub

        Public Sub Close()
            m_Table.Clear()
        End Sub
    End Class

    Public Class Fields
        Implements IEnumerable(Of Field)
        Private ReadOnly m_Recordset As Recordset
        Friend Sub New(ByVal Recordset As Recordset)
            m_Recordset = Recordset
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_Recordset.Table.Columns.Count
            End Get
        End Property
        ''' <summary>The field by number (0-based) or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim Ordinal As Integer
                If TypeOf Index Is String Then
                    Ordinal = m_Recordset.Table.Columns.IndexOf(CStr(Index))
                    If Ordinal < 0 Then Throw New ArgumentException("Item not found in this collection: " & CStr(Index))
                Else
                    Ordinal = CInt(Index)
                End If
                Return New Field(m_Recordset, Ordinal)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Field) Implements IEnumerable(Of Field).GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Field(m_Recordset, i)).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Ordinal As Integer
        Friend Sub New(ByVal Recordset As Recordset, ByVal Ordinal As Integer)
            m_Recordset = Recordset
            m_Ordinal = Ordinal
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return m_Recordset.Table.Columns(m_Ordinal).ColumnName
            End Get
        End Property
        Public ReadOnly Property Size As Integer
            Get
                ' A column without a declared length gives 255 here whatever its type, where DAO
                ' gives a number field's size in bytes.
                Return m_Recordset.Sizes(m_Ordinal)
            End Get
        End Property
        ''' <summary>The value of the current record; DAO gives a missing value as DBNull.</summary>
        Public Property Value As Object
            Get
                Return m_Recordset.CurrentRow(m_Ordinal)
            End Get
            Set(ByVal value As Object)
                ' Setting a value needs no Edit or AddNew and checks no length here; DAO raises an
                ' error for either.
                m_Recordset.CurrentRow(m_Ordinal) = If(value, DBNull.Value)
            End Set
        End Property
    End Class
End Namespace
