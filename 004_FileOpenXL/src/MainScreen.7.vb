' Runs a message search over folders of .msg and .eml files and shows the matches in the grid.
' DoSearch reloads _DataTable from disk through ReadMsgs and ReadFromDataTable, copies it and
' empties it, then narrows a LINQ query over the copy with one Where clause per active criterion.
' It stores that query, still unevaluated, in _SaveQuery, along with the start folder, find text
' and condition. QueryToDatagrid has to run afterwards: it runs the saved query into _DataTable,
' binds the grid and sets _FindText. ContainsWords tests one column of a row against the search
' words, and AddFields builds a list of field names.
Imports FileOpenXL.Library
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

#Region "Definitions"
    ''' <summary>
    ''' Deferred query: none of its row predicates run until QueryToDatagrid enumerates it with
    ''' CopyToDataTable, so exceptions from MatchFrom, SearchBody and the others are raised there,
    ''' not in DoSearch.
    ''' </summary>
    Private _SaveQuery As EnumerableRowCollection(Of DataRow)
    ''' <summary>
    ''' Find-form values captured at search time, so QueryToDatagrid uses what was searched even if
    ''' the form changes later.
    ''' </summary>
    Private _SaveStartDir As String
    Private _SaveFindText As String
    Private _SaveCondition As String

#End Region


#Region "Search"

    ''' <summary>
    ''' Rebuilds the saved search query from the current criteria without touching the grid;
    ''' QueryToDatagrid shows the result.
    ''' </summary>
    Private Sub DoSearch()
        Try
            ' The toolbar combos stay disabled while the folders are read; the Finally block turns
            ' them back on even after an error.
            tscbDirectories.Enabled = False
            tscbShortcuts.Enabled = False
            Me.SuspendLayout()

            '-- User changed column order in datagrid manually, save updated column order and widths
            If _DisplayIndexChanged Then UpdateColumnValues()

            '-- Shortcut: Copy most used Criteria fields
            Dim Criteria As Search.CriteriaType = _Search.Criteria
            ' Local copies of the criteria. The address and attachment texts are only tested for
            ' being empty here, while the predicates such as MatchFrom do the actual matching.
            Dim FindText As String = Criteria.CTText
            Dim FindFrom As String = Criteria.CTFrom
            Dim FindTo As String = Criteria.CTTo
            Dim FindCC As String = Criteria.CTCC
            Dim FindBCC As String = Criteria.CTBCC
            Dim FindAny As Boolean = Criteria.CTAny
            Dim FindAttachNames As String = Criteria.CTAttachNames
            Dim FindFromTime As String = Criteria.CTFromTime
            Dim FindTillTime As String = Criteria.CTTillTime
            Dim Condition As Search.ConditionType = Criteria.CTCondition
            Dim AnyCondition As Search.ConditionType
            Dim FindSent As Boolean = Criteria.CTSent
            Dim FindRcvd As Boolean = Criteria.CTRcvd
            Dim FindAllFields As Boolean = Criteria.CTAllFields

            '-- Shortcut: Search checkboxes
            Dim SearchAll As Boolean = (LocalNetwork.GetRegKeyValue("Software\FileOpen\USER_SETTINGS", "SearchAll", LocalNetwork.HKeys_Enum.CURRENT_USER, "False").ToLower = "true")
            Dim FindSubject As Boolean = Criteria.CTSubject
            Dim FindSubdirs As Boolean = Criteria.CTSubdirs
            Dim FindBody As Boolean = Criteria.CTBody

            '-- Search the disk folders for all .msg and .eml files and add the data to _DataTable
            Dim Query As EnumerableRowCollection(Of DataRow)
            Dim SubDir As String = ""
            tsStatusLabel.Text = My.Resources.Resources.ReadingFolder & " " & _FindForm.txtDirectory.Text
            ' Both collections are emptied first so ReadMsgs fills them from scratch and rows from
            ' an earlier search cannot remain.
            _DataTable.Rows.Clear()
            _RoamingFiles.Clear()
            ReadMsgs(_FindForm.txtDirectory.Text, FindSubdirs)
            '-- _DataTable now contains all data for the files in the selected folders
            ClearAppdataRoamingDir() ' remove all .msg and .eml files read from the OUTLOOK_Roaming folder
            tsStatusLabel.Text = ""

            ' _DataTable is replaced by whatever ReadFromDataTable returns for this folder and
            ' subfolder setting.
            _DataTable = ReadFromDataTable(_DataTable, _FindForm.txtDirectory.Text, FindSubdirs)
            ' The query reads from this copy because _DataTable is cleared next to receive the
            ' results. Without the copy, clearing would also empty the source of the deferred
            ' query.
            Dim DataTableCopy As DataTable = _DataTable.Copy
            _DataTable.Rows.Clear()

            ' Starts with every row. Each block below wraps the query in one more Where, so all
            ' active filters must hold together.
            Query =
                From msgRow In DataTableCopy
                Select msgRow

            ' The subfolder filter applies only when find text is given, the condition is And, and
            ' ContainsSubdir reports that the text names a subfolder.
            If FindText <> "" Then
                If Condition.Cond_And Then
                    If ContainsSubdir(FindText, SubDir) Then
                        Query =
                        From q In Query
                        Where SearchSubdir(q)
                        Select q
                    End If
                End If
            End If

            If _FindForm.chkBetween.Checked Then
                Query =
                    From q In Query
                    Where FromDateMatch(q)
                    Select q
            End If

            ' Filters on direction only when exactly one box is ticked. Sent alone keeps "Out"
            ' rows and Received alone keeps "In" rows, while both or neither keep everything.
            If Not (FindSent And FindRcvd) = True Then
                If FindSent Then
                    Query =
                        From q In Query
                        Where q.Field(Of String)("mi_InOut").ToString = "Out"
                        Select q
                End If
                If FindRcvd Then
                    Query =
                        From q In Query
                        Where q.Field(Of String)("mi_InOut").ToString = "In"
                        Select q
                End If
            End If

            AnyCondition.Cond_And = False
            AnyCondition.Cond_Or = True
            AnyCondition.Cond_Whole = False

            ' "Any" replaces the separate address filters with one SearchAnyString test. Otherwise
            ' each non-empty address field adds its own filter, so From "a" plus To "b" needs both
            ' to match.
            If FindAny Then
                Query =
                    From q In Query
                    Where SearchAnyString(q)
                    Select q
            Else
                If FindFrom <> "" Then
                    Query =
                        From q In Query
                        Where MatchFrom(q)
                        Select q
                End If
                If FindTo <> "" Then
                    Query =
                        From q In Query
                        Where MatchTo(q)
                        Select q
                End If
                If FindCC <> "" Then
                    Query =
                        From q In Query
                        Where MatchCC(q)
                        Select q
                End If
                If FindBCC <> "" Then
                    Query =
                        From q In Query
                        Where MatchBCC(q)
                        Select q
                End If
            End If

            '-- Attachments
            If Criteria.CTAttachments.ATWithout Then
                ' "Without" is checked first and wins over "With"; a row has no attachments when
                ' its mi_Attachments text is empty.
                Query =
                    From q In Query
                    Where q.Field(Of String)("mi_Attachments").ToString = ""
                    Select q
            ElseIf Criteria.CTAttachments.ATWith Then
                ' With no attachment name given, any row whose attachment column is non-empty
                ' passes.
                If FindAttachNames = "" Then
                    Query = ' find any attachment if no specific attachment name is specified 
                    From q In Query
                    Where q.Field(Of String)("mi_Attachments").ToString <> ""
                    Select q
                Else
                    Query =
                        From q In Query
                        Where MatchAttachmentName(q)
                        Select q
                End If
            End If

            ' Only one text predicate is chosen, in priority order: the SearchAll registry
            ' setting, then all fields, subject and body, body, subject. If none of these flags is
            ' set, the find text does not filter rows.
            If FindText <> "" Then
                If SearchAll Then
                    Query =
                        From q In Query
                        Where SearchSubjectBodySenderSubdir(q)
                        Select q
                ElseIf FindAllFields Then
                    Query =
                        From q In Query
                        Where SearchAllFields(q)
                        Select q
                ElseIf FindSubject And FindBody Then
                    Query =
                        From q In Query
                        Where SearchSubjectBody(q)
                        Select q
                ElseIf FindBody Then
                    Query =
                        From q In Query
                        Where SearchBody(q)
                        Select q
                ElseIf FindSubject Then
                    Query =
                        From q In Query
                        Where SearchSubject(q)
                        Select q
                End If
            End If

            ' Stored unevaluated; the filters run only when QueryToDatagrid enumerates it.
            _SaveQuery = Query
            _SaveStartDir = _FindForm.txtDirectory.Text
            _SaveFindText = _FindForm.txtFind.Text
            _SaveCondition = _FindForm.cboCondition.Text
            Criteria = Nothing ' release memory
        Catch ex As Exception
            ' Errors are logged and not rethrown. A failure before the saved fields are set leaves
            ' the previous search's values in place.
            Logger.Error_("DoSearch", ex.Message)
        Finally
            tscbDirectories.Enabled = True
            tscbShortcuts.Enabled = True
            ' Pairs with SuspendLayout at the start, on both normal and failed paths.
            Me.ResumeLayout()
        End Try
    End Sub

#End Region


#Region "Utilities"
    ''' <summary>
    ''' Add fields to Fields list
    ''' </summary>
    ''' <param name="Field1">First field to add</param>
    ''' <param name="Field2">Second field to add</param>
    ''' <param name="Field3">Third field to add</param>
    ''' <param name="Field4">Fourth field to add</param>
    ''' <param name="Field5">Fifth field to add</param>
    ''' <param name="Field6">Sixth field to add</param>
    ''' <param name="Field7">Seventh field to add</param>
    ''' <param name="Field8">Eighth field to add</param>
    ''' <param name="Field9">Ninth field to add</param>
    ''' <param name="Field10">Tenth field to add</param>
    ''' <param name="Field11">Eleventh field to add</param>
    ''' <param name="Field12">Twelfth field to add</param>
    ''' <param name="Field13">Thirteenth field to add</param>
    ''' <returns>List of strings containing added fields</returns>
    Private Function AddFields(ByVal Field1 As String, Optional ByVal Field2 As String = "", Optional ByVal Field3 As String = "", Optional ByVal Field4 As String = "", Optional ByVal Field5 As String = "",
                               Optional ByVal Field6 As String = "", Optional ByVal Field7 As String = "", Optional ByVal Field8 As String = "", Optional ByVal Field9 As String = "", Optional ByVal Field10 As String = "",
                               Optional ByVal Field11 As String = "", Optional ByVal Field12 As String = "", Optional ByVal Field13 As String = "") As List(Of String)
        ' Field1 is always added, even when empty, but later fields only when non-empty, so gaps
        ' are skipped: ("a", "", "c") gives ["a", "c"].
        Dim Fields As New List(Of String)
        Try
            Fields.Add(Field1)
            If Field2 <> "" Then Fields.Add(Field2)
            If Field3 <> "" Then Fields.Add(Field3)
            If Field4 <> "" Then Fields.Add(Field4)
            If Field5 <> "" Then Fields.Add(Field5)
            If Field6 <> "" Then Fields.Add(Field6)
            If Field7 <> "" Then Fields.Add(Field7)
            If Field8 <> "" Then Fields.Add(Field8)
            If Field9 <> "" Then Fields.Add(Field9)
            If Field10 <> "" Then Fields.Add(Field10)
            If Field11 <> "" Then Fields.Add(Field11)
            If Field12 <> "" Then Fields.Add(Field12)
            If Field13 <> "" Then Fields.Add(Field13)
            Return Fields
        Catch ex As Exception
            Logger.Error_("AddFields", ex.Message)
            Return Fields
        End Try
    End Function

    ''' <summary>
    ''' Case-insensitive substring test. SubDir is trimmed but PathString is not, so "C:\Mail\Work"
    ''' with " work " gives True. An empty SubDir matches every path.
    ''' </summary>
    Private Function FindInSubdir(ByVal PathString As String, ByRef SubDir As String) As Boolean
        Try
            Return PathString.ToLower.Contains(SubDir.ToLower.Trim)
        Catch ex As Exception
            Logger.Error_("FindInSubdir", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the results of the last DoSearch in the grid and picks the text to highlight.
    ''' </summary>
    Private Sub QueryToDatagrid()
        Try
            Try
                ' This is where the deferred query is enumerated. PreserveChanges merges its rows
                ' into _DataTable, which DoSearch left empty. The inner Try logs a failure here so
                ' the grid is still bound.
                If _SaveQuery IsNot Nothing Then _SaveQuery.CopyToDataTable(_DataTable, LoadOption.PreserveChanges)
            Catch ex As Exception
                Logger.Error_("Error in Query.CopyToDataTable", ex.Message)
            End Try
            SetDgvDataSource(SwitchFromTo(_DataTable), False)
            DisplaySearchResults(_SaveStartDir, "")
            ' Clears the interrupt flag after the results are displayed.
            _Interrupt = False
            Logger.Value("_Interrupt", "False (Q2D)")
            ' _FindText is changed only when the search found rows.
            If dgvMsgData.RowCount > 0 Then
                ' Multi-word text is kept whole only when the condition equals the FindCond3
                ' entry. Otherwise just the first word is used, so "budget report" gives "budget".
                If InStr(Trim(_SaveFindText), " ") > 0 Then
                    If _SaveCondition = My.Resources.Resources.FindCond3 Then ' string
                        _FindText = _SaveFindText
                    Else
                        ' After Trim the first element is non-empty, because the text contains a
                        ' space and does not start with one.
                        Dim SaveFindTexts() As String = Trim(_SaveFindText).Split(" "c)
                        If SaveFindTexts.Length > 0 Then _FindText = SaveFindTexts(0)
                    End If
                Else
                    _FindText = _SaveFindText
                End If
            End If
        Catch ex As Exception
            Logger.Error_("QueryToDatagrid", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tests one column of the row against the search string under the Whole, Or or And rule,
    ''' checked in that order. TracePath collects a letter for each branch taken, such as "a1bc" for
    ''' a single word, and it is logged on exit.
    ''' </summary>
    Private Function ContainsWords(ByVal r As DataRow, ByVal FieldName As String, ByVal SearchString As String, ByVal Condition As Search.ConditionType) As Boolean
        Dim TracePath As String = "a"
        Dim Result As Boolean = False
        Dim FieldValue As String = ""
        Dim ColumnName As String = ""
        Dim DoLog As Boolean = True
        Try
            ColumnName = FieldName
            FieldValue = r.Field(Of String)(ColumnName)
            TracePath &= "1"
            ' Rows with an empty value in the column skip logging, which keeps the trace short.
            DoLog = (FieldValue <> "")
            If DoLog Then Logger.MethodTrace("ContainsWords", True)
            If DoLog Then Logger.Value("FieldName", ColumnName)
            If DoLog Then Logger.Value("FieldValue", FieldValue)
            If DoLog Then Logger.Value("SearchString", SearchString)
            ' An empty field or an empty search string never matches.
            If FieldValue = "" Or SearchString = "" Then
                Return False
            End If
            TracePath &= "b"
            ' A search string without spaces is one word, so a single MyContains call decides.
            If InStr(SearchString, " ") = 0 Then
                TracePath &= "c"
                Result = MyContains(FieldValue, SearchString)
                Return Result
            End If
            ' Splits on single spaces, so two spaces in a row produce an empty word.
            Dim Words() As String = SearchString.Split(" ".ToCharArray)
            TracePath &= "c2"
            If Condition.Cond_Whole Then
                TracePath &= "d"
                Dim Phrase As String = ""
                For i As Integer = 0 To Words.Length - 1
                    TracePath &= "e"
                    Phrase = Phrase & Words(i) & " "
                Next
                TracePath &= "f"
                ' Joining the words with single spaces and dropping the trailing one rebuilds the
                ' search string exactly, so "big deal" is looked up as the phrase "big deal".
                Phrase = Phrase.Substring(0, Phrase.Length - 1)
                TracePath &= "g"
                Result = MyContains(FieldValue, Phrase)
                Return Result
            End If
            ' Or returns True at the first word found in the field.
            If Condition.Cond_Or Then
                TracePath &= "h"
                For i As Integer = 0 To Words.Length - 1
                    If MyContains(FieldValue, Words(i)) Then
                        Result = True
                        Return True
                    End If
                Next
                Return False
            End If
            ' And returns False at the first missing word; only when every word is present is the
            ' result True.
            If Condition.Cond_And Then
                TracePath &= "i"
                For i As Integer = 0 To Words.Length - 1
                    If Not MyContains(FieldValue, Words(i)) Then
                        Return False
                    End If
                Next
                Result = True
                Return True
            End If
            ' No condition flag set means no match.
            TracePath &= "j"
            Return False
        Catch ex As Exception
            Logger.Error_("ContainsWords", ex.Message)
            Return False
        Finally
            ' Result keeps its default of False on the early returns that do not set it, and that
            ' default is the value the early return gives back.
            If DoLog Then Logger.Value("Return value", Result.ToString)
            If DoLog Then Logger.MethodTrace("ContainsWords (" & TracePath & ")", False)
        End Try
    End Function

#End Region

End Class
