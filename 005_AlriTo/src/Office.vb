' Declares enumerations for two Word document kinds and for Outlook special folders and mail body
' formats; the module contains only these declarations.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports M2F_Datatype_definitions

Module Office

#Region "Word"

    Friend Enum WrdDocType
        Doc
        M2FDoc
    End Enum


#End Region

#Region "Outlook"

    Friend Enum OlSpecialFolder
        Inbox
        Sentbox
        Outbox
        Calendar
    End Enum



    Friend Enum OlMailFormat
        HTML
        RTF
        TEXT
    End Enum

#End Region

End Module
