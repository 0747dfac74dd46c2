Partial Module SaveProcedures
    ''' <summary>
    ''' A .msg saved in this session (PublicValues.x0808); CheckSavedMsgs sets its file times
    ''' right until a pass finds them correct.
    ''' </summary>
    Friend Class SavedMsg
        Friend FullDestinationName As String = ""
        Friend DateTimeValue As Date
        Friend HasBeenPositiveChecked As Boolean = False
    End Class

    ''' <summary>The file formats a mail can be saved in (GetExt gives each its extension).</summary>
    Friend Enum SaveAsOption
        saoMSG = 0
        saoPDF = 1
        saoRTF = 2
        saoTXT = 3
        saoHTM = 4
    End Enum

    ''' <summary>A file name split into its name and its extension (with the dot).</summary>
    Friend Structure FNParts
        Dim Name As String
        Dim Ext As String
    End Structure
End Module
