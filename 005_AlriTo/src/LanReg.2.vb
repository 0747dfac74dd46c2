''' <summary>
''' Strings of the SharePoint screens, named rather than numbered. Their texts are not in the
''' string tables, so each reads as nothing.
''' </summary>
Friend Enum RES
    SHAREPOINT_NOT_SUPPORTS_TLS1_0
End Enum

Partial Module LanReg
    Friend Function GetLanguageString(ByVal ID As RES) As String
        Dim text As String = My.Resources.ResourceManager.GetString(ID.ToString)
        Return If(text, "")
    End Function
End Module
