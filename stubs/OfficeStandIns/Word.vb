' Stand-in for Word (Microsoft.Office.Interop.Word), a host program that can't be had here. It opens
' .docx documents through DocumentFormat.OpenXml and gives their tables, rows and cells, each cell's
' text ending as Word ends it (CR and Chr(7)). There is no editing window: a document that is
' opened or added for the user to edit is only opened.
Imports DocumentFormat.OpenXml.Packaging
Imports OXml = DocumentFormat.OpenXml.Wordprocessing

Namespace Microsoft.Office.Interop.Word
    Public Enum WdWindowState
        wdWindowStateNormal = 0
        wdWindowStateMaximize = 1
        wdWindowStateMinimize = 2
    End Enum

    Public Class Application
        Private ReadOnly m_Documents As New Documents()
        Public Property Visible As Boolean
        Public Property WindowState As WdWindowState
        Public ReadOnly Property Caption As String
            Get
                Return "Word"
            End Get
        End Property
        Public ReadOnly Property Documents As Documents
            Get
                Return m_Documents
            End Get
        End Property
        ''' <summary>Nothing runs behind this stand-in, so quitting has nothing to end.</summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Documents
        Private m_Count As Integer
        Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Document
            Return New Document(CStr(FileName), Path.GetFileName(CStr(FileName)))
        End Function
        ''' <summary>A new document based on a template: its content, under a new name.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Document
            m_Count += 1
            Return New Document(If(Template Is Nothing, Nothing, CStr(Template)), "Document" & m_Count)
        End Function
    End Class

    Public Class Document
        Private ReadOnly m_Tables As New List(Of Table)
        Friend Sub New(ByVal FileName As String, ByVal Name As String)
            Me.Name = Name
            If FileName Is Nothing Then Return
            Using Doc As WordprocessingDocument = WordprocessingDocument.Open(FileName, False)
                For Each T As OXml.Table In Doc.MainDocumentPart.Document.Body.Elements(Of OXml.Table)()
                    m_Tables.Add(New Table(T))
                Next
            End Using
        End Sub
        Public ReadOnly Property Name As String
        ''' <summary>The document's top-level tables, 1-based.</summary>
        Public ReadOnly Property Tables(ByVal Index As Integer) As Table
            Get
                Return m_Tables(Index - 1)
            End Get
        End Property
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Table
        Friend Sub New(ByVal Source As OXml.Table)
            Rows = Source.Elements(Of OXml.TableRow)().Select(Function(r) New Row(r)).ToList()
        End Sub
        Public ReadOnly Property Rows As List(Of Row)
    End Class

    Public Class Row
        Friend Sub New(ByVal Source As OXml.TableRow)
            Cells = Source.Elements(Of OXml.TableCell)().Select(Function(c) New Cell(c)).ToList()
        End Sub
        Public ReadOnly Property Cells As List(Of Cell)
    End Class

    Public Class Cell
        Friend Sub New(ByVal Source As OXml.TableCell)
            Dim Paragraphs As IEnumerable(Of String) = Source.Elements(Of OXml.Paragraph)().Select(Function(p) p.InnerText)
            Range = New Range(String.Join(vbCr, Paragraphs) & vbCr & Chr(7))
        End Sub
        Public ReadOnly Property Range As Range
    End Class

    Public Class Range
        Friend Sub New(ByVal Text As String)
            Me.Text = Text
        End Sub
        Public ReadOnly Property Text As String
    End Class
End Namespace
