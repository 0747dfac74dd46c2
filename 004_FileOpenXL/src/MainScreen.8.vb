' Filters rows of message data by search words and by a date range, exports the filtered rows to a
' new Excel workbook, shows one grid row's body as HTML or rich text, and reloads the grid when a
' tree node is chosen. ContainsWords and WithinRange test one DataRow at a time, and word tests go
' through MyContains for case-insensitive matching. Export2Excel loads _SaveQuery into _DataTable,
' writes a header row and then the data rows, and shares _BusyExporting and _Interrupt with other
' code of the form. DisplaySingleRow passes cell values through FixFilename and CleanRtbText
' before filling the display controls. SelectPath clears _DataTable, reads the messages for the
' selected node's path, then binds the grid again.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO

Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class MainScreen
    Inherits System.Windows.Forms.Form

    ' ----------------------------------------------------------------
    ' non-framework fuctions
    ' ----------------------------------------------------------------
    Private Function ContainsWords(r As System.Data.DataRow, Fields As System.Collections.Generic.List(Of String),
                                SearchString As String, Condition As Search.ConditionType) As Boolean

        ' Decides whether row r matches SearchString in any of the given Fields. A single word
        ' matches if any field contains it. For several words, Condition chooses the whole phrase,
        ' any word, or every word, where each word may be found in a different field. Step_
        ' collects letters as the code moves on, and the outer Catch logs that trail to show where
        ' a failure happened.
        Const Method As String = "ContainsWords"
        Dim Step_ As String = "a"
        Dim Result As Boolean = False

        Try
            If r Is Nothing Then
                Logger.Value("r Is Nothing", "True")
                Return False
            End If

            ' An empty field list or an empty search string never matches.
            If Fields.Count = 0 Or SearchString = "" Then
                Return False
            End If

            Step_ &= "b"
            Dim FieldValue As String
            Dim Words() As String
            Dim j As Integer

            ' No space means a single word, so for example "invoice" is looked for in each field
            ' in turn, and the first field that contains it ends the search with True.
            If InStr(SearchString, " ") = 0 Then
                Step_ &= "c"
                For j = 0 To Fields.Count - 1
                    Step_ &= j.ToString

                    Logger.Value("Fields.Item(" & j.ToString & ").Name", Fields.Item(j))

                    FieldValue = ""
                    Try
                        Dim s As String = Fields.Item(j)
                        ' A missing column or a value that is not a string throws here. The Catch
                        ' leaves FieldValue as "", and MyContains never matches "", so that field
                        ' simply counts as not matching.
                        FieldValue = r.Field(Of String)(s)
                        Step_ &= "x"
                    Catch ex As Exception
                        Logger.Error_(Method & " > fldValue", ex.Message)
                    End Try
                    Step_ &= "y"

                    If MyContains(FieldValue, SearchString) Then
                        Step_ &= "!"
                        Result = True
                        Return Result
                    End If

                Next j
                Result = False

            Else
                ' The split is on single spaces, so two spaces in a row give an empty word, and
                ' MyContains never finds an empty word.
                Words = SearchString.Split(" ".ToCharArray)
                Step_ &= "c2"

                If Condition.Cond_Whole Then
                    Step_ &= "d"
                    Dim CompleteString As String = ""

                    For j = 0 To Words.Length - 1
                        Step_ &= "e"
                        CompleteString &= Words(j) & " "
                    Next j
                    Step_ &= "f"
                    ' The words are joined again with one space each and the trailing space is cut
                    ' off, so "tax invoice" becomes "tax invoice " and then "tax invoice". The
                    ' whole phrase must then appear in one field.
                    CompleteString = CompleteString.Substring(0, CompleteString.Length - 1)
                    Step_ &= "g"

                    For j = 0 To Fields.Count - 1
                        Step_ &= "1"
                        FieldValue = ""
                        Try
                            Dim s As String = Fields.Item(j)
                            FieldValue = r.Field(Of String)(s)
                            Step_ &= "x"
                        Catch ex As Exception
                            Logger.Error_(Method & " > fldValue", ex.Message)
                        End Try

                        If MyContains(FieldValue, CompleteString) Then
                            Step_ &= "!"
                            Result = True
                            Return Result
                        End If
                    Next j
                    Result = False

                ElseIf Condition.Cond_Or Then
                    Step_ &= "h"
                    ' Any word in any field is enough. For "tax invoice", a row whose subject
                    ' holds only "tax" returns True at the first hit.
                    For i = 0 To Words.Length - 1
                        For j = 0 To Fields.Count - 1
                            Step_ &= j.ToString
                            FieldValue = ""
                            Try
                                Dim s As String = Fields.Item(j)
                                FieldValue = r.Field(Of String)(s)
                                Step_ &= "x"
                            Catch ex As Exception
                                Logger.Error_(Method & " > fldValue", ex.Message)
                            End Try
                            Logger.Value("Fields.Item(" & j.ToString & ").Value", FieldValue)

                            If MyContains(FieldValue, Words(i)) Then
                                Step_ &= "!"
                                Result = True
                                Return Result
                            End If
                        Next j
                    Next i
                    Result = False

                ElseIf Condition.Cond_And Then
                    Dim AllWordsFound As Boolean
                    Step_ &= "i"
                    ' Each word must be found in at least one field. AllWordsFound is reset for
                    ' every word, and the loop stops at the first word found in no field. For "tax
                    ' invoice", a subject with "tax" and a body with "invoice" gives True. An
                    ' empty word gives False.
                    For i = 0 To Words.Length - 1
                        AllWordsFound = False
                        For j = 0 To Fields.Count - 1
                            Step_ &= j.ToString
                            FieldValue = ""
                            Try
                                Dim s As String = Fields.Item(j)
                                FieldValue = r.Field(Of String)(s)
                                Step_ &= "x"
                            Catch ex As Exception
                                Logger.Error_(Method & " > fldValue", ex.Message)
                            End Try

                            If MyContains(FieldValue, Words(i)) Then
                                Logger.Value("Field " & Fields(j) & " contains words", "True")
                                Step_ &= "y"
                                AllWordsFound = True
                                Step_ &= "!"
                                Exit For
                            End If
                        Next j
                        If Not AllWordsFound Then
                            Exit For
                        End If
                    Next i
                    Return AllWordsFound

                Else
                    ' When no condition flag is set there is no match. This branch and the
                    ' single-word branch end without a Return, so the function yields the default
                    ' False.
                    Step_ &= "j"
                    Result = False
                End If
            End If

        Catch ex As Exception
            ' The "2" and the Step_ trail identify this outer handler in the log.
            Logger.Error_(Method & "2 (" & Step_ & ")", ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Compares the first 10 characters of the field with DateFrom and DateTill as plain strings,
    ''' with both ends included. This works as a date test only when all three use the same sortable
    ''' layout, such as year-month-day with fixed-width numbers. Values shorter than 10 characters
    ''' give False, and a null field throws and gives False through the Catch.
    ''' </summary>
    Private Function WithinRange(r As System.Data.DataRow, Field As String, DateFrom As String, DateTill As String) As Boolean

        Dim InputStr As String

        Try
            InputStr = r.Field(Of String)(Field)

            If InputStr.Length < 10 Then
                Return False
            Else
                Return (InputStr.Substring(0, 10) >= DateFrom And InputStr.Substring(0, 10) <= DateTill)
            End If
        Catch ex As Exception
            Logger.Error_("WithinRange", ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Tests whether String2 occurs anywhere in String1, ignoring case under the current culture.
    ''' In VB, Nothing compares equal to "", so Nothing or empty on either side gives False.
    ''' </summary>
    Private Function MyContains(String1 As String, String2 As String) As Boolean

        Const IgnoreCase1 As StringComparison = StringComparison.CurrentCultureIgnoreCase

        Try
            If String1 = "" OrElse String2 = "" Then
                Return False
            Else
                Return (String1.IndexOf(String2, 0, IgnoreCase1) > -1)
            End If
        Catch ex As Exception
            Logger.Error_("MyContains", ex.Message)
            Return False
        End Try

    End Function

    Private Sub Export2Excel()

        Const Method As String = "Export2Excel"

        ' The thread culture is saved here so the Finally block can restore it on every exit path.
        Dim CurCult As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Logger.Log("Exporting names to Excel (Extra)")
        Dim XL_App As Object = Nothing

        Try
            ' Exit Sub inside the Try still runs the Finally block, so the flags and the culture
            ' are reset here as well.
            If Not INIRegistryLib.ExcelInstalled Then
                Logger.Log("Excel not installed!")
                MsgBox(My.Resources.InstallExcel, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                Exit Sub

            Else
                _BusyExporting = True
                Cursor = System.Windows.Forms.Cursors.WaitCursor

                Dim XL_Books As Object
                Dim mySheets As Object
                Dim mySheet As Object
                Dim r As Integer
                Dim c As Integer

                Dim KolOms As List(Of String)
                Dim HeaderName As String

                Dim XLValue As String
                Dim TotCellChange As Integer

                ' Loads the rows of _SaveQuery into the existing _DataTable, which is then the
                ' only source of the exported rows.
                System.Data.DataTableExtensions.CopyToDataTable(_SaveQuery, _DataTable, System.Data.LoadOption.PreserveChanges)

                ' The COM calls to Excel run under this culture while the workbook is written, and
                ' the saved culture is put back in Finally.
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                ' Excel is created by late binding, so every member used on these Object variables
                ' is resolved at run time.
                XL_App = CreateObject("Excel.Application")
                XL_Books = XL_App.Workbooks.Add
                mySheets = XL_Books.Worksheets
                ' mySheet is the A1 range of the first worksheet. Cells(r, c) on that range counts
                ' from A1, so r and c are sheet row and column numbers starting at 1.
                mySheet = XL_Books.Worksheets.Item(1).Range("A1")
                r = 1
                c = 1

                XL_App.Visible = False
                ' With UserControl True, Excel stays open for the user once this code lets go of
                ' it; it is made visible after all rows are written, or when the export fails.
                XL_App.UserControl = True

                Focus()

                ' The position i in KolOms is also used as the column index into
                ' _DataTable.Rows(RowNr).Item(i), so this list must be in the same column order as
                ' _DataTable.
                KolOms = dgvColInfo.AllColumnsExceptBody

                Dim c1 As Integer = _DataTable.Rows.Count

                ' The header row leaves out the body columns, so c counts only the columns that
                ' are actually written.
                For i = 0 To KolOms.Count - 1
                    If KolOms.Item(i) <> "mi_Body" And KolOms.Item(i) <> "mi_HTMLBody" Then
                        HeaderName = dgvMsgData.Columns(KolOms.Item(i)).HeaderText.ToString
                        mySheet.Cells(r, c).Value = Fatsoeneer(HeaderName)
                        c += 1
                    End If
                Next i

                r = 2
                TotCellChange = 0

                For RowNr = 0 To c1 - 1
                    ' At this point r equals RowNr + 2, so r - 1 is the number of the row being
                    ' written, for example 3 of 10.
                    tsStatusLabel.Text = My.Resources.BusyExporting & " (" & (r - 1).ToString & "/" & c1.ToString & ")"
                    c = 1
                    For i = 0 To KolOms.Count - 1
                        XLValue = _DataTable.Rows(RowNr).Item(i).ToString

                        Select Case KolOms.Item(i)
                            Case "mi_Body", "mi_HTMLBody"
                                ' Together with the c += 1 below, this leaves c unchanged, so the
                                ' next value goes into the same Excel column and the data stays
                                ' under the matching headers.
                                c -= 1
                            Case "mi_MailID"
                                ' #### wrong datatype in Excel source ?
                                TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, XLValue.Substring(0, 19))
                            Case "mi_DBRef"
                                ' The leading apostrophe makes Excel keep the value as text
                                ' instead of turning it into a number.
                                TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, "'" & XLValue)
                            ' Only the presence of attachments is exported, as the yes text, and
                            ' an empty value stays empty.
                            Case "mi_Attachments"
                                If XLValue = "" Then
                                    TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, "")
                                Else
                                    TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, My.Resources.ColYes)
                                End If
                            Case "mi_InOut"
                                ' "In" and "Out" are mapped to display texts, and any other value
                                ' is written as "<?>".
                                If XLValue = "In" Then
                                    TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, My.Resources.ColIn)
                                ElseIf XLValue = "Out" Then
                                    TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, My.Resources.ColOut)
                                Else
                                    TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, "<?>")
                                End If
                            Case Else
                                TotCellChange += SetXlValue(KolOms.Item(i), mySheet, r, c, XLValue)
                        End Select
                        c += 1
                    Next i
                    ' The stop request is checked only after a whole row has been written, so the
                    ' sheet never holds a half-written row.
                    If _Interrupt Then Exit For
                    r += 1
                Next RowNr

                tsStatusLabel.Text = My.Resources.Ready
                ' After a full run r ends at c1 + 2, so r - 2 is the number of exported rows. For
                ' example, 5 rows leave r at 7, and the message says 5.
                DisplaySearchResults(_SaveStartDir, (r - 2).ToString & " emailgegevens geëxporteerd naar Excel")

                ' Excel is shown only once all rows are written, then brought to the front.
                XL_App.Visible = True
                ActivateProcess("excel")

                ShowInTaskbar = True
                Application.DoEvents()
            End If
        Catch ex As Exception
            ' On failure Excel is made visible, if it was started, so the partly filled workbook
            ' stays in the user's hands. The inner empty Catch keeps a failed COM call from hiding
            ' the original error.
            Logger.Error_("tsBtnExcel_Click", ex.Message)
            If XL_App IsNot Nothing Then
                Try
                    XL_App.Visible = True
                Catch
                End Try
            End If
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.ProductName)

        Finally
            ' This runs on every exit, including the early Exit Sub, and clears the export flags
            ' and puts back the culture and the cursor.
            _BusyExporting = False
            _Interrupt = False
            Logger.Value("_Interrupt (Excel)", "False")
            System.Threading.Thread.CurrentThread.CurrentCulture = CurCult
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Function Fatsoeneer(InputStr As String) As String

        ' fatsoeneer=tokkeneer...
        Fatsoeneer = InputStr
        ' Removes the "mi_" column prefix for display, so "mi_Subject" becomes "Subject". Other
        ' names are returned unchanged.
        If Fatsoeneer.StartsWith("mi_") Then
            Fatsoeneer = Fatsoeneer.Substring(3)
        End If

    End Function

    ''' <summary>
    ''' Returns Fullname relative to RootPath when it starts with that root, compared without regard
    ''' to case after both go through GetDir. The cut keeps the root's last character. With RootPath
    ''' "D:\Root\" (8 characters), "D:\Root\a.msg" becomes "\a.msg". An empty name or root gives "",
    ''' a root longer than the name returns the name unchanged, and any exception returns Fullname.
    ''' </summary>
    Private Function StripFullname(Fullname As String, RootPath As String) As String

        Const Method As String = "StripFullname"

        Try
            If Fullname.ToString.Trim = "" Then
                Return ""
            ElseIf RootPath.ToString.Trim = "" Then
                Return ""
            ElseIf RootPath.Length > Fullname.Length Then
                Return Fullname
            ElseIf GetDir(Fullname.ToLower.Substring(0, RootPath.Length), True) = GetDir(RootPath.ToLower, True) Then
                Return Fullname.Substring(RootPath.Length - 1)
            Else
                Return Fullname
            End If
        Catch ex As Exception
            Return Fullname
        End Try

    End Function

    Private Sub DisplaySingleRow(RowIndex As Integer)

        Const Method As String = "DisplaySingleRow"
        Dim Step_ As String = "a"
        Dim DiffStr As String
        ' Despite its name, True in HTMLFailed means the body is shown as HTML in brwHTMLBody, and
        ' False means rich text in rtbBody. It starts from pDisplayHTML.
        Dim HTMLFailed As Boolean = pDisplayHTML

        Try
            With dgvMsgData
                ' BlankBody is True when this text is exactly "Blank" followed by a CRLF or LF
                ' line break.
                DiffStr = .Rows(RowIndex).Cells("mi_Body").EditedFormattedValue.ToString
                ' thanks to Redemption, we need not check for bodyformat and subject
                Dim BlankBody As Boolean = (DiffStr = "Blank" & vbCrLf) Or (DiffStr = "Blank" & vbLf)

                Try
                    ' HTML is attempted only when HTML display is on and OLApp(False) returns an
                    ' object.
                    If HTMLFailed AndAlso (Not OLApp(False) Is Nothing) Then
                        Step_ &= "c"
                        Dim MsgFile As String
                        MsgFile = FixFilename(.Rows(RowIndex).Cells("mi_MsgFile").Value.ToString)
                        If File.Exists(MsgFile) Then
                            Step_ &= "d"
                            Dim HTMLBody As String = .Rows(RowIndex).Cells("mi_HTMLBody").Value.ToString
                            Dim EncodingError As Boolean = False
                            Dim NoSpecificFlag As Boolean = True
                            If BlankBody Then
                                Try
                                    ' For a blank body, the "Blank" marker is removed from the
                                    ' stored HTML too.
                                    HTMLBody = HTMLBody.Replace("Blank", "")
                                Catch ex As Exception
                                    ' nix
                                End Try
                            End If
                            ' The msg file is read only when there is no cached HTML and the body
                            ' is not blank. A read that throws is treated like an encoding error,
                            ' so the view falls back to rich text.
                            If HTMLBody = "" And Not BlankBody Then
                                Step_ &= "e"
                                Try
                                    Step_ &= "g"
                                    HTMLBody = ReadHTMLProperty(MsgFile, EncodingError, NoSpecificFlag)
                                    Step_ &= "h"
                                Catch ex As Exception
                                    Step_ &= "I"
                                    Logger.Error_(ex.Message, Method & " > read HTML from msg file (" & Step_ & ")")
                                    EncodingError = True
                                End Try
                            End If

                            If (Not EncodingError) And NoSpecificFlag Then

                                ' The HTML is written back into the grid cell, so showing this row
                                ' again uses the cached value and skips the file read.
                                .Rows(RowIndex).Cells("mi_HTMLBody").Value = HTMLBody
                                Step_ &= "k"
                                FillWebbrowser(HTMLBody)
                                rtbBody.Visible = False
                                brwHTMLBody.Visible = True
                                HTMLFailed = True
                                Step_ &= "n"
                            Else
                                ' html corrupted
                                HTMLFailed = False
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Step_ &= "O"
                    Logger.Error_("DisplaySingleRow [1]", ex.Message)
                End Try

                Step_ &= "p"
                ' A blank body is shown as empty text instead of the marker.
                If BlankBody Then
                    DiffStr = ""
                End If

                DiffStr = CleanRtbText(DiffStr)
                If HTMLFailed = False Then
                    Step_ &= "q"
                    rtbBody.Visible = True
                    brwHTMLBody.Visible = False
                    FillRichtext(DiffStr)
                Else
                    Step_ &= "r"
                    ' While HTML is shown, rtbBody is hidden but still gets the cleaned text.
                    rtbBody.Text = DiffStr
                End If
                Step_ &= "s"
                lblAttachments.Text = .Rows(RowIndex).Cells("mi_Attachments").Value.ToString
                tsStatusLabel.Text = FixFilename(.Rows(RowIndex).Cells("mi_MsgFile").Value.ToString)
                Step_ &= "t"
            End With
        Catch ex As Exception
            Logger.Error_("DisplaySingleRow [2] (" & Step_ & ")", ex.Message)
        End Try

    End Sub

    Private Function CleanRtbText(sInput As String) As String

        Const Method As String = "CleanRtbText"

        Try
            Dim Result As String
            Result = sInput

            Result = RemoveStartingWith(Result, "<file:")
            Result = RemoveStartingWith(Result, "<http")
            '#139
            Result = RemoveStartingWith(Result, "<mailto:")

            Return Result

        Catch ex As Exception
            Logger.Error_(Method, ex.Message)
            Return sInput
        End Try

    End Function

    ''' <summary>
    ''' Removes every segment that starts with ToRemove and ends at the next "&gt;". The search is
    ''' case-sensitive. p2 is counted from p1, so the cut covers p1 through p1 + p2. After each cut
    ''' the search starts again from the beginning, and the loop ends because each cut makes the
    ''' string shorter. If a segment has no closing "&gt;", the error is logged and the text as cut
    ''' so far is returned, with that segment and any later ones left in.
    ''' </summary>
    Private Function RemoveStartingWith(sInput As String, ToRemove As String) As String

        Const Method As String = "RemoveStartingWith"

        Try
            Dim Result As String
            Dim p1 As Integer = -1
            Dim p2 As Integer = 0

            Result = sInput
            p1 = Result.IndexOf(ToRemove)

            Do While p1 >= 0
                p2 = Result.Substring(p1).IndexOf(">")
                If p2 > 0 Then
                    Result = Result.Substring(0, p1) & Result.Substring(p1 + p2 + 1)
                Else
                    Logger.Error_(Method & ": clusing '>' not found", -2456)
                    Return Result
                End If
                p1 = Result.IndexOf(ToRemove)
            Loop

            Return Result
        Catch ex As Exception
            Logger.Error_(Method, ex.Message)
            Return sInput
        End Try

    End Function

    ''' <summary>
    ''' A name ending in ".m2f", in any case, gets its last four characters replaced, so "a.M2F"
    ''' becomes "a.msg". Any other name is returned unchanged.
    ''' </summary>
    Private Function FixFilename(OriginalName As String) As String

        'mi_MsgFile may contain a filename with .m2f.
        'For opening the msg file an extra check has to be made for this
        If OriginalName.ToLower.EndsWith(".m2f") Then
            Return (OriginalName.Substring(0, OriginalName.Length - 4) & ".msg")
        Else
            Return OriginalName
        End If

    End Function

    ''' <summary>
    ''' Builds a date format pattern from the first 10 characters. Each digit is replaced by the
    ''' current letter, which starts as "y", and each non-digit is copied as it is and moves the
    ''' letter on from y to M, then to d, then to h, and then to "?". For example, "1234-56-78"
    ''' gives "yyyy-MM-dd" and "12/34/5678" gives "yy/MM/dddd". Input shorter than 10 characters
    ''' gives "".
    ''' </summary>
    Private Function InferDTFormat(ColumnData As String) As String

        Const Parsechars As String = "#dMyhms"
        Dim Str1 As String = ColumnData
        Dim Result As String = ""
        Dim c1 As Char
        Dim PrevChar As Char = "y"

        If Str1.Length < 10 Then
            Return ""
        Else
            Str1 = Str1.Substring(0, 10)
            For i = 1 To 10
                c1 = Str1.Substring(i - 1, 1)
                If c1 >= "0" And c1 <= "9" Then
                    Result &= PrevChar

                Else
                    Result &= c1
                    Select Case PrevChar
                        Case "M"
                            PrevChar = "d"
                        Case "d"
                            PrevChar = "h"
                        Case Else
                            Select Case PrevChar
                                Case "y"
                                    PrevChar = "M"
                                Case Else
                                    PrevChar = "?"
                            End Select
                    End Select
                End If
            Next i
            Return Result
        End If

    End Function

    '#45
    Private Function ContainsSubdir(ByRef SearchString As String, ByRef Subdir As String) As Boolean

        ' Only a search string of two or more words is changed. It is lowercased and split on
        ' spaces, any word starting with "\" becomes Subdir (the last such word wins), and the
        ' other words become the new SearchString. For example, "Invoice \archive" gives
        ' SearchString "invoice", Subdir "\archive" and True. A single word returns False and
        ' leaves both arguments unchanged. Several words without a "\" still lowercase
        ' SearchString and return False.
        Try
            Dim sArray() As String
            Dim tempSubdir As String
            Dim Found As Boolean

            tempSubdir = SearchString.ToLower.Trim
            sArray = tempSubdir.Split(" ".ToCharArray)
            Found = False

            'check for subdir if searchstring has more than one word
            If sArray.Length <= 1 Then
                Return False

            Else
                tempSubdir = ""
                Subdir = ""
                For j = 0 To sArray.Length - 1
                    If sArray(j).StartsWith("\") Then
                        Subdir = sArray(j)
                        Found = True
                    Else
                        tempSubdir &= sArray(j) & " "
                    End If
                Next j

                SearchString = tempSubdir.Trim
                Return Found
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    '#32
    Private Sub SelectPath()

        Const Method As String = "SelectPath"
        Dim Step_ As String = "a"

        Try
            Logger.MethodTrace(Method, True)
            ' Clearing _Interrupt keeps an earlier stop request from cutting this load short.
            _Interrupt = False

            Step_ &= "b"
            DisplayScreenHeader(My.Resources.Reading)

            Step_ &= "c"
            Application.DoEvents()

            Step_ &= "d"
            ' Column order changes are saved before the grid is bound again.
            If _DisplayIndexChanged Then
                Step_ &= "e"
                UpdateColumnValues()
            End If

            ' The grid is bound to the emptied table, so it shows no rows while the messages are
            ' read.
            _DataTable.Rows.Clear()
            Step_ &= "f"
            SetDgvDataSource(_DataTable, False)
            _RoamingFiles.Clear()

            ' Selecting the root node reads nothing and leaves the grid empty.
            If tv.SelectedNode Is tv.Nodes(0) Then
                Step_ &= "g"
                DisplayScreenHeader("")

            Else
                Dim x As Integer = 1
                ' ReadMsgs is called again for the same path for as long as it returns False, and
                ' each retry is logged with its count.
                While (ReadMsgs(Node2Path(tv.SelectedNode, False, False), False)) = False
                    Logger.Value("loop", x.ToString)
                    x += 1
                End While
            End If

            ClearAppdataRoamingDir()

            tsStatusLabel.Text = ""
            Step_ &= "h"
            ' The grid is bound to the result of SwitchFromTo on a copy of _DataTable, so any
            ' changes SwitchFromTo makes do not reach _DataTable.
            SetDgvDataSource(SwitchFromTo(_DataTable.Copy), False)

            Step_ &= "i"
            DisplayScreenHeader("")

            Step_ &= "j"

            If dgvMsgData.Rows.Count > 0 Then
                Step_ &= "k"
                dgvMsgData.Rows(0).Selected = True
            End If

            ' Focus returns to whichever control started the load: the tree view or the grid.
            If _ViaTreeview Then
                dgvMsgData_LostFocus(Nothing, Nothing)
                Step_ &= "l"
                tv.Focus()
            End If

            If _ViaDirCombo Then
                Step_ &= "m"
                dgvMsgData.Focus()
            End If

            Step_ &= "n"

        Catch ex As System.Data.ConstraintException
            Step_ &= "n"
            DisplayScreenHeader("")
            Logger.Error_(Method & " - Constraint Error in map", ex.Message)
            MsgBox(My.Resources.XmlError, MsgBoxStyle.Critical, My.Application.Info.ProductName)

        Catch ex As Exception
            Step_ &= "o"
            Logger.Error_(Method, ex.Message)

        Finally
            ' The flags are cleared on every path, and the method trace is closed with the Step_
            ' trail.
            _Interrupt = False
            _SkipEvent = False
            Logger.MethodTrace(Method & " (" & Step_ & ")", False)
        End Try

    End Sub

    Private Function GetHigherNode(aNode As TreeNode) As TreeNode

        Dim StartPath As String
        ' Moves up the node's path one folder at a time until the folder exists on disk. Each cut
        ' of the path also moves aNode to its parent, so the node stays in step with the path. It
        ' returns Nothing when the path is cut down to a leading "\" or when an exception is
        ' raised. A path with no "\" returns the node unchanged.
        StartPath = Node2Path(aNode, False, False)

        Try
            Dim p As Integer
            p = StartPath.LastIndexOf("\")

            Do While p > 0 And Not FileIO.FileSystem.DirectoryExists(StartPath)
                StartPath = StartPath.Substring(0, p)
                p = StartPath.LastIndexOf("\")
                aNode = aNode.Parent
            Loop

            If p = 0 Then
                GetHigherNode = Nothing
            Else
                GetHigherNode = aNode
            End If
        Catch
            GetHigherNode = Nothing
        End Try

    End Function

    Private Sub RemoveAllFromList(FolderName As String)

        Const Method As String = "RemoveAllFromList"
        Dim FolderData As DataSet
        Dim i As Integer
        Dim DirName As String

        ' Every dataset whose name starts with this folder's directory, compared without regard to
        ' case, is removed, so datasets of its subfolders go too.
        DirName = GetDir(FolderName, True)

        Try
            FolderData = New DataSet
            ' The loop runs from the last index down, so removing entry i does not move the
            ' entries still to be visited.
            For i = _DSList.Count - 1 To 0 Step -1
                FolderData = _DSList.GetDS(i)
                If FolderData IsNot Nothing Then
                    If FolderData.DataSetName.ToLower.StartsWith(DirName.ToLower) Then
                        _DSList.RemoveDS(i)
                    End If
                End If
            Next i

        Catch ex As Exception
            Logger.Error_(Method, ex.Message)

        Finally
            FolderData = Nothing
        End Try

    End Sub

End Class
