''' <summary>
''' Extends DataSet with a settable Moment date; each constructor also fills a private inner
''' DataSet, named by DirName when given.
''' </summary>
Class M2FDataset
    Inherits DataSet
    Private _ds As DataSet
    Private _Moment As Date

    Public Sub New()
        _ds = New DataSet
    End Sub
    Public Sub New(DirName As String)
        _ds = New DataSet(DirName)
    End Sub

    Friend Property Moment As Date
        Get
            Return _Moment
        End Get
        Set(value As Date)
            _Moment = value
        End Set
    End Property

End Class
