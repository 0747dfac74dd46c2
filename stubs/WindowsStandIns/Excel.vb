' Stand-in for Excel's automation object (ProgId "Excel.Application"), which can't be had here. It
' keeps the cells that the callers set (Workbooks.Add, Worksheets(1).Range("A1").Cells(r, c).Value)
' and writes each workbook through ClosedXML: when the application is made visible, as the
' callers do at the end of an export, every workbook is saved as an .xlsx file (FullName), by
' default in the folder "ExcelStandIn" under the temp folder.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Excel
    <ProgId("Excel.Application")>
    Public Class Application
        Private m_Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks
        Public Property UserControl As Boolean

        ''' <summary>Making the application visible writes out every workbook it holds.</summary>
        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                If value Then
                    For Each Book As Workbook In Workbooks
                        Book.Save()
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' Does nothing, unlike Excel, whose Quit shuts the application down.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Implements System.Collections.IEnumerable
        Private Shared s_Number As Integer
        Private ReadOnly m_Books As New List(Of Workbook)

        Public Function Add() As Workbook
            s_Number += 1
            Dim Folder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ExcelStandIn")
            Dim Book As New Workbook(System.IO.Path.Combine(Folder, "Book" & s_Number & "_" & System.Diagnostics.Process.GetCurrentProcess().Id & ".xlsx"))
            m_Books.Add(Book)
            Return Book
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Books.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Workbook
            Get
                Return m_Books(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return m_Books.GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Book As New XLWorkbook
        Public ReadOnly Property Worksheets As Sheets
        Public Property FullName As String

        Friend Sub New(ByVal FileName As String)
            FullName = FileName
            Worksheets = New Sheets(Me)
            Worksheets.Add()
        End Sub

        Public Sub Save()
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(FullName))
            Book.SaveAs(FullName)
        End Sub

        Public Sub SaveAs(ByVal Filename As Object)
            FullName = CStr(Filename)
            Save()
        End Sub

        ''' <summary>
        ''' Ignores SaveChanges and keeps the workbook in Workbooks, unlike Excel, which closes it
        ''' and drops it from the collection.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly m_Book As Workbook
        Private ReadOnly m_Sheets As New List(Of Worksheet)
        Friend Sub New(ByVal Book As Workbook)
            m_Book = Book
        End Sub

        Public Function Add() As Worksheet
            Dim Sheet As New Worksheet(m_Book.Book.Worksheets.Add("Sheet" & (m_Sheets.Count + 1)))
            m_Sheets.Add(Sheet)
            Return Sheet
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Sheets.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then Return m_Sheets.First(Function(s) s.Name = CStr(Index))
                Return m_Sheets(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Sheet As IXLWorksheet
        Friend Sub New(ByVal Sheet As IXLWorksheet)
            Me.Sheet = Sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Sheet.Name
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object) As Range
            Get
                Dim Address = Sheet.Cell(CStr(Cell1)).Address
                Return New Range(Me, Address.RowNumber, Address.ColumnNumber)
            End Get
        End Property

        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Return New Range(Me, RowIndex, ColumnIndex)
            End Get
        End Property
    End Class

    ''' <summary>One cell; Cells(r, c) counts from this cell as row 1, column 1.</summary>
    Public Class Range
        Private ReadOnly m_Sheet As Worksheet
        Private ReadOnly m_Row As Integer, m_Column As Integer
        Friend Sub New(ByVal Sheet As Worksheet, ByVal Row As Integer, ByVal Column As Integer)
            m_Sheet = Sheet
            m_Row = Row
            m_Column = Column
        End Sub

        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Return New Range(m_Sheet, m_Row + RowIndex - 1, m_Column + ColumnIndex - 1)
            End Get
        End Property

        ''' <summary>Text that starts with an apostrophe is kept as text, without the apostrophe.</summary>
        Public Property Value As Object
            Get
                ' Always gives the cell's content as a string, where Excel gives a number, date or
                ' text as its own type.
                Return m_Sheet.Sheet.Cell(m_Row, m_Column).Value.ToString()
            End Get
            Set(value As Object)
                ' Every value is kept as text; Excel would store 12 or "12" as a number.
                Dim Text As String = If(value Is Nothing, "", value.ToString())
                If Text.StartsWith("'") Then
                    m_Sheet.Sheet.Cell(m_Row, m_Column).SetValue(Text.Substring(1))
                Else
                    m_Sheet.Sheet.Cell(m_Row, m_Column).SetValue(Text)
                End If
            End Set
        End Property
    End Class
End Namespace
