' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook), a host program that
' can't be had here. Application carries Outlook's ProgId, so CreateObject("Outlook.Application")
' makes it; Session.OpenSharedItem reads a .msg file through MsgReader.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook
    <ProgId("Outlook.Application")>
    Public Class Application
        Private m_Session As [NameSpace]

        Public ReadOnly Property Session As [NameSpace]
            Get
                If m_Session Is Nothing Then m_Session = New [NameSpace](Me)
                Return m_Session
            End Get
        End Property
    End Class

    Public Class [NameSpace]
        Private ReadOnly m_Application As Application
        Friend Sub New(ByVal App As Application)
            m_Application = App
        End Sub

        ''' <summary>The mail stored in a .msg file, read through MsgReader.</summary>
        Public Function OpenSharedItem(ByVal Path As String) As Object
            Using Msg As New MsgReader.Outlook.Storage.Message(Path)
                Return New SharedItem(Msg)
            End Using
        End Function
    End Class

    Public Class SharedItem
        Public ReadOnly Property HTMLBody As String
        Public ReadOnly Property MessageClass As String
        Friend Sub New(ByVal Msg As MsgReader.Outlook.Storage.Message)
            HTMLBody = Msg.BodyHtml
            MessageClass = CStr(Msg.GetMapiProperty("001A"))
        End Sub
    End Class
End Namespace
