' Adds, removes and detects one custom text column in the table view of an Outlook folder.
' SetOLFolder must run first: it takes the current folder of an Outlook Explorer, and
' AddM2FColumn, RemoveM2FColumn and M2FColumnVisible each return False while no folder is held or
' while the folder's current view is not a table view. The column is found by its XML schema name,
' vfSchema, and not by its label. Errors are stored in ErrorMsg and logged, not thrown.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class cViewColumns

    ''' <summary>
    ''' Set only by SetOLFolder. Nothing means not connected, and Connected reports exactly this.
    ''' </summary>
    Dim m_OLFolder As Outlook.MAPIFolder

    Dim vfName As String = UserProp_ArchOK()
    Dim vfNr As String = UserProp_ArchNr()

    ''' <summary>
    ''' Each lookup of the column compares against this fixed schema name. Insert uses the property
    ''' name vfName instead.
    ''' </summary>
    Private Const vfSchema = "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/Arch.%20OK"

    Dim m_ErrorMsg As String
    ''' <summary>
    ''' The default width is 4, and AddM2FColumn resets any value that is not positive back to 4.
    ''' </summary>
    Dim m_M2FColumnWidth As Integer

    Public Sub New()
        Try
            m_ErrorMsg = ""
            m_M2FColumnWidth = 4
        Catch ex As Exception
            m_ErrorMsg = ex.HResult.ToString & ": " & ex.Message
        End Try
    End Sub

    Public Function Connected() As Boolean
        Connected = Not (m_OLFolder Is Nothing)
    End Function

    ''' <summary>
    ''' Any failed check sets m_OLFolder to Nothing, so later calls report not connected. Success
    ''' does not clear m_ErrorMsg, so a message from an earlier call can remain.
    ''' </summary>
    Public Sub SetOLFolder(ByRef oExplorer As Object)
        Try
            Dim olExpl As Outlook.Explorer
            If TypeOf oExplorer Is Outlook.Explorer Then
                olExpl = oExplorer
            Else
                m_ErrorMsg = "Object is not an Outlook.Explorer"
                m_OLFolder = Nothing
                Exit Sub
            End If

            If olExpl.CurrentFolder IsNot Nothing Then
                m_OLFolder = olExpl.CurrentFolder
            Else
                m_ErrorMsg = "Current ExplorerFolder Is Nothing"
                m_OLFolder = Nothing
            End If
        Catch ex As Exception
            ' Appends to the existing message instead of replacing it, so it follows any message
            ' set before the exception.
            m_ErrorMsg &= ". " & ex.HResult.ToString & ": " & ex.Message
            LogError(ex.Message, "SetOLFolder")
        End Try
    End Sub

    Public ReadOnly Property ErrorMsg As String
        Get
            ErrorMsg = m_ErrorMsg
        End Get
    End Property

    Public Property M2FColumnWidth As Integer
        Get
            M2FColumnWidth = m_M2FColumnWidth
        End Get
        Set(ByVal value As Integer)
            m_M2FColumnWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Each step checks before it adds, so repeated calls are harmless and return True when the
    ''' column already exists. ColLabel is applied only when the field is newly inserted.
    ''' </summary>
    Public Function AddM2FColumn(ByRef ColLabel As String) As Boolean
        Dim ColNotFound As Boolean
        Dim itmView As Outlook.TableView
        Try
            If m_OLFolder Is Nothing Then
                AddM2FColumn = False
                Exit Function
            End If

            If m_OLFolder.CurrentView.ViewType <> Outlook.OlViewType.olTableView Then
                m_ErrorMsg = "ViewType of CurrentView is not TableView!!!"
                AddM2FColumn = False
                Exit Function
            End If
            ' Cleared only after both checks pass, so the no-folder exit leaves any earlier
            ' message in place.
            m_ErrorMsg = ""

            ' check whether we have a UserProperty
            ColNotFound = True
            Dim UserPropName As String
            UserPropName = vfName
            itmView = m_OLFolder.CurrentView
            ' Matching ignores case. The folder must hold the user-defined property before a view
            ' field can show it, so the property is created first.
            For Each itmUserDefPropDef As Outlook.UserDefinedProperty In m_OLFolder.UserDefinedProperties
                If StrComp(itmUserDefPropDef.Name, UserPropName, CompareMethod.Text) = 0 Then
                    ColNotFound = False
                    Exit For
                End If
            Next

            If ColNotFound Then
                ' no user property exists with same name => add it now
                m_OLFolder.UserDefinedProperties.Add(UserPropName, Outlook.OlUserPropertyType.olText)
            End If

            ' check whether we have a view field with this label in it
            ColNotFound = True

            For Each itmViewField As Outlook.ViewField In itmView.ViewFields
                If StrComp(itmViewField.ViewXMLSchemaName, vfSchema, CompareMethod.Text) = 0 Then
                    ColNotFound = False
                    Exit For
                End If
            Next

            If ColNotFound Then
                ' For example, a width of 0 or -3 becomes 4, and the property value changes as
                ' well.
                If m_M2FColumnWidth <= 0 Then m_M2FColumnWidth = 4
                Dim itmViewField As Outlook.ViewField
                ' Position 1 puts the column first. Save stores the changed view and Apply shows
                ' it in the Explorer.
                itmViewField = itmView.ViewFields.Insert(vfName, 1)
                itmViewField.ColumnFormat.Width = m_M2FColumnWidth
                itmViewField.ColumnFormat.Label = ColLabel
                itmView.Save()
                itmView.Apply()
            End If

            AddM2FColumn = True
        Catch ex As Exception
            m_ErrorMsg = ex.HResult.ToString & ": " & ex.Message
            LogError(ex.Message, "AddM2FColumn")
            AddM2FColumn = False
        Finally
            itmView = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True whether or not the column was present. The early exits return False without
    ''' setting ErrorMsg.
    ''' </summary>
    Public Function RemoveM2FColumn() As Boolean
        Dim ColIdx As Short
        Dim ColPresent As Boolean
        Dim itmView As Outlook.TableView
        Try
            If m_OLFolder Is Nothing Then
                RemoveM2FColumn = False
                Exit Function
            End If

            If m_OLFolder.CurrentView.ViewType <> Outlook.OlViewType.olTableView Then
                RemoveM2FColumn = False
                Exit Function
            End If
            m_ErrorMsg = ""

            ColPresent = False
            itmView = m_OLFolder.CurrentView

            If itmView.ViewFields Is Nothing Then
                RemoveM2FColumn = False
                Exit Function
            End If

            ' The loop walks the 1-based collection from the end. The pattern contains none of the
            ' Like wildcards ? * # [, so it acts as a plain comparison.
            For ColIdx = itmView.ViewFields.Count To 1 Step -1
                If itmView.ViewFields.Item(ColIdx).ViewXMLSchemaName Like vfSchema Then
                    ColPresent = True
                    Exit For
                End If
            Next

            If ColPresent Then
                ' Removes the field by its schema name, the same key that the loop matched.
                itmView.ViewFields.Remove(vfSchema)
                itmView.Save()
                itmView.Apply()
            End If

            RemoveM2FColumn = True
        Catch ex As Exception
            m_ErrorMsg = ex.HResult.ToString & ": " & ex.Message
            LogError(ex.Message, "RemoveM2FColumn")
            RemoveM2FColumn = False
        Finally
            itmView = Nothing
        End Try
    End Function

    ''' <summary>
    ''' True only when the field is in the current table view's field list. A missing folder or a
    ''' non-table view gives False.
    ''' </summary>
    Public Function M2FColumnVisible() As Boolean
        Dim ColIdx As Integer
        Dim itmView As Outlook.TableView
        Try
            If m_OLFolder Is Nothing Then
                M2FColumnVisible = False
                Exit Function
            End If

            If m_OLFolder.CurrentView.ViewType <> Outlook.OlViewType.olTableView Then
                M2FColumnVisible = False
                Exit Function
            End If

            m_ErrorMsg = ""
            itmView = m_OLFolder.CurrentView
            ColIdx = itmView.ViewFields.Count
            Do While ColIdx >= 1
                ' Case-insensitive, like the check in AddM2FColumn, and it returns as soon as a
                ' match is found.
                If StrComp(itmView.ViewFields.Item(ColIdx).ViewXMLSchemaName, vfSchema, CompareMethod.Text) = 0 Then
                    M2FColumnVisible = True
                    Exit Function
                End If
                ColIdx = ColIdx - 1
            Loop

            M2FColumnVisible = False
        Catch ex As Exception
            m_ErrorMsg = ex.HResult.ToString & ": " & ex.Message
            LogError(ex.Message, "M2FColumnVisible")
            M2FColumnVisible = False
        Finally
            ' Drops only the local reference to the view and does not release the COM object
            ' explicitly.
            itmView = Nothing
        End Try
    End Function

End Class
