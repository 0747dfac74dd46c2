Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Access.Dao

''' <summary>
''' Holds a single DAO Database handle in DBObj: OpenDB sets it, CloseDB and IsOpen = False clear
''' it, and GetERecord and UpdERecord only query while it is set, so OpenDB must succeed before
''' either returns data.
''' </summary>
Friend Class CDatabase
    'Class CDatabase, voor de Access databaseklasse. Velden van dit object.

    'Een Database is idd anders dan de Database-klasse!
    Dim DBObj As Microsoft.Office.Interop.Access.Dao.Database

    ''' <summary>
    ''' OpenDB refuses to open anything while this is empty, so it must be assigned before the first
    ''' OpenDB call.
    ''' </summary>
    Public DBPath As String
    'Geef aan of de databasevariabele de beveiligde database is
    Public x0788 As Boolean

    ''' <summary>
    ''' Leaves DBPath empty, the value OpenDB treats as not configured.
    ''' </summary>
    Private Sub Class_Initialize()
        DBPath = ""
    End Sub

    ''' <summary>
    ''' Closes the handle before releasing it, choosing Unregister_Object when x0788 is set and
    ''' Logged_Unregister_Object otherwise; any exception is logged rather than rethrown.
    ''' </summary>
    Private Sub Class_Terminate()
        Try
            CloseDB()
            If x0788 Then
                Unregister_Object(DBObj)
            Else
                Logged_Unregister_Object(DBObj, "CDatabase.DBObj")
            End If
        Catch ex As Exception
            LogError(ex.Message, "CDatabase>Class_Terminate")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing in three cases (database not open, no matching row, or an exception) and
    ''' otherwise the open recordset from QryDocGeg filtered on IDColumn; callers must test for
    ''' Nothing.
    ''' </summary>
    Public Function GetERecord(TableName As String, IDColumn As String, ID As String) As Microsoft.Office.Interop.Access.Dao.Recordset
        Dim rs As Recordset = Nothing
        Dim strError As String

        Try
            LogMethod("GetERecord", True)
            If IsOpen Then
                Dim criteria As String = ID
                ' Numeric IDs go into the SQL bare, other IDs are quoted with embedded quotes
                ' doubled, e.g. ab'c becomes 'ab''c' and 42 stays 42.
                If Not IsNumeric(ID) Then criteria = "'" & Replace(ID, "'", "''") & "'"
                rs = DBObj.OpenRecordset("SELECT * FROM QryDocGeg WHERE " & IDColumn & "=" & criteria)
                ' BOF and EOF both true means the recordset has no rows.
                If rs.BOF And rs.EOF Then
                    'Er is geen record gevonden
                    GetERecord = Nothing
                    Exit Function
                End If
                GetERecord = rs
            Else
                'Me.IsOpen = False, Foutafhandeling: Database openen?
                LogValue("Me.IsOpen", "False")
                GetERecord = Nothing
            End If
        Catch ex As Exception
            strError = ex.Message
            LogError(strError, "")
            GetERecord = Nothing
        Finally
            ' Clearing the local rs does not affect the reference already assigned as the return
            ' value.
            rs = Nothing
            LogMethod("GetERecord", False)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the stored row by the ID value held in RecSet and copies RecSet's values into it
    ''' field by field; it returns True only when the row exists and both recordsets have the same
    ''' field count, and False otherwise.
    ''' </summary>
    Public Function UpdERecord(TableName As String, IDColumn As String, RecSet As Microsoft.Office.Interop.Access.Dao.Recordset) As Boolean
        Dim rs As Microsoft.Office.Interop.Access.Dao.Recordset
        Dim strError As String

        ' deb gains one letter per step reached and is logged in Finally, so the log shows how far
        ' the method got before an exception or early exit, e.g. "abcdefgh" stops before Update.
        Dim deb As String = "a"

        Try
            LogMethod("UpdERecord", True)
            rs = GetERecord(TableName, IDColumn, RecSet.Fields(IDColumn).Value)
            deb &= "b"
            If rs Is Nothing Then
                UpdERecord = False
                Exit Function
            End If
            deb &= "c"

            ' When the field counts differ nothing is edited and the return value stays at its
            ' default False.
            If rs.Fields.Count = RecSet.Fields.Count Then
                deb &= "d"
                rs.Edit()
                deb &= "e"
                Dim i As Long
                For i = 0 To rs.Fields.Count - 1
                    ' Fields are paired by position, and a position is copied only when both names
                    ' are identical; a position whose names differ is skipped without notice.
                    If StrComp(rs.Fields(i).Name, RecSet.Fields(i).Name) = 0 Then 'column names must be equal
                        deb &= "f"
                        ' The ID column, Archief and DatumDocument keep their stored values and
                        ' are never copied from RecSet.
                        If StrComp(rs.Fields(i).Name, IDColumn) <> 0 AndAlso (StrComp(rs.Fields(i).Name, "Archief") <> 0 And StrComp(rs.Fields(i).Name, "DatumDocument") <> 0) Then 'don't update ID
                            deb &= "g"
                            rs.Fields(i).Value = RecSet.Fields(i).Value
                        End If
                    End If
                Next i
                deb &= "h"
                rs.Update()
                deb &= "i"
                ' The recordset returned by GetERecord is closed here, so it cannot be reused
                ' afterwards.
                rs.Close()
                UpdERecord = True
            End If
            deb &= "j"
            rs = Nothing
        Catch ex As Exception
            strError = ex.Message
            LogError(strError, "")
            UpdERecord = False
        Finally
            LogMethod("UpdERecord (" & deb & ")", False)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when no database is open; if Close throws, the error is logged and DBObj stays
    ''' set.
    ''' </summary>
    Public Sub CloseDB()
        Try
            If Not DBObj Is Nothing Then
                DBObj.Close()
                DBObj = Nothing
            End If
        Catch ex As Exception
            LogError(ex.Message, "CloseDB")
        End Try
    End Sub

    ''' <summary>
    ''' Reads True whenever DBObj is set; assigning False closes and clears the handle like CloseDB,
    ''' while assigning True has no effect because opening only happens in OpenDB.
    ''' </summary>
    Public Property IsOpen() As Boolean
        Get
            Return DBObj IsNot Nothing
        End Get

        Set(NewValue As Boolean)
            If Not NewValue Then
                Try
                    LogValue("IsOpen>DBObj Is Nothing", (DBObj Is Nothing).ToString())
                    If DBObj IsNot Nothing Then
                        DBObj.Close()
                        DBObj = Nothing
                    End If
                Catch ex As Exception
                    LogError(ex.Message, "IsOpen [SET]")
                End Try
            End If
            'There's no other option to set this attribute in other way
        End Set
    End Property

    ''' <summary>
    ''' Opens DBPath when no handle is held, or always when Force is True after closing the current
    ''' one; open failures are logged, and the user sees at most one failure message for the
    ''' session, never for a forced open.
    ''' </summary>
    Public Sub OpenDB(Optional Force As Boolean = False)
        Dim MsgTxt As String

        ' dr records the steps reached, like deb in UpdERecord, and is logged in Finally.
        Dim dr As String = "a"

        Try
            LogValue("OpenDB>DBPath", DBPath)
            If DBPath = "" Then
                'Een waarde voor [DBPath] moet voordat de database geopend kan worden!
                dr &= "b"
                If Not pLegacyRunning Then 'Show messages
                    dr &= "c"
                    MsgTxt = LanReg.LAN().ResString(27, ILang.ResStringType.RSErrors, Nothing)
                    LogMessage("Critical User message display: " & MsgTxt, CLogger.LogCommandType.StandardLog_Command)
                    dr &= "d"
                    MsgBox(MsgTxt, vbOKOnly + vbCritical, LanReg.LAN().ResString(11, ILang.ResStringType.RSErrors, Nothing))
                End If
                Exit Sub
            End If
            ' Or evaluates both sides; with Force True an already open handle is closed and
            ' reopened.
            If DBObj Is Nothing Or Force Then
                dr &= "e"
                LogMessage("OpenDB 1", CLogger.LogCommandType.StandardLog_Command)
                If DBObj IsNot Nothing Then
                    LogMessage("OpenDB 2", CLogger.LogCommandType.StandardLog_Command)
                    DBObj.Close()
                End If
                dr &= "f"
                DBObj = Nothing
                LogMessage("OpenDB 3", CLogger.LogCommandType.StandardLog_Command)
                dr &= "g"
                Try
                    ' The existence check only feeds the log: OpenDatabase is attempted whether or
                    ' not the file exists, and an error in the check does not stop it.
                    Dim findex = System.IO.File.Exists(DBPath)
                    dr &= "1"
                    LogValue("Database exists", findex.ToString())
                Catch ex As Exception
                    dr &= "2"
                    LogError(ex.Message, "Database exists")
                End Try
                LogMessage("OpenDB 4 (voor Open '" & DBPath & "'", CLogger.LogCommandType.StandardLog_Command)
                dr &= "h"
                DBObj = DatabaseController.DBE().OpenDatabase(DBPath)
                LogMessage("OpenDB 5", CLogger.LogCommandType.StandardLog_Command)
                dr &= "i"
            End If
        Catch ex As Exception
            If Not pLegacyRunning Then 'Show messages
                dr &= "J"
                ' Once pDBErrorShown is True, later open failures are only logged.
                If Not pDBErrorShown And Not Force Then
                    MsgTxt = LanReg.LAN().ResString(13, ILang.ResStringType.RSErrors, ex.HResult.ToString()) & vbNewLine & ex.Message & vbNewLine & vbNewLine & LanReg.LAN().ResString(186, ILang.ResStringType.RSCaptions, Nothing)
                    LogMessage("Exclamation User message display: " & MsgTxt, CLogger.LogCommandType.StandardLog_Command)
                    MsgBox(MsgTxt, vbOKOnly + vbExclamation, "AlleVik")
                    pDBErrorShown = True
                End If
            End If
            LogError(ex.Message, "OpenDB")
        Finally
            dr &= "k"
            LogMessage("OpenDB (" & dr & ")", CLogger.LogCommandType.StandardLog_Command)
        End Try
    End Sub
End Class
