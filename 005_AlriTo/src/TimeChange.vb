''' <summary>
''' Formats a DateTime as year, month, day, hour, minute and second digits in that order,
''' zero-padding each part after the year through VoorloopVullen so that, for four-digit years, text
''' order matches time order.
''' </summary>
Friend Module TimeChange
    Public Function DateToSortableString(ByRef InputDate As DateTime) As String
        DateToSortableString = Year(InputDate) & VoorloopVullen(Month(InputDate), 0, 2) &
            VoorloopVullen(DateAndTime.Day(InputDate), 0, 2) & VoorloopVullen(Hour(InputDate), 0, 2) &
            VoorloopVullen(Minute(InputDate), 0, 2) & VoorloopVullen(Second(InputDate), 0, 2)
    End Function
    '
    Private Function VoorloopVullen(ByRef InputVariant As Object, ByRef InvulChar As Integer, ByRef TotaalChar As Integer) As String
        ' Prepends InvulChar as text until TotaalChar characters are reached and never truncates:
        ' 7 with 0 and 2 gives "07", while 12 stays "12".
        Dim TotInputVariant As Object
        TotInputVariant = CStr(InputVariant)
        Do While Len(TotInputVariant) < TotaalChar
            TotInputVariant = InvulChar & TotInputVariant
        Loop
        VoorloopVullen = TotInputVariant
    End Function
End Module
