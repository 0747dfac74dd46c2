' Builds, stores and rechecks SharePoint contexts for high-trust apps, keyed to the Windows logon
' identity of the request. A context is created only for an authenticated, non-guest identity with
' a SID. It is kept in session state under one fixed key, and the load and save overrides read and
' write that entry. A loaded context is accepted again only while the request's host URL and logon
' SID match the ones it was created with.
Imports System.Security.Principal
Imports System.Web
Imports Microsoft.SharePoint.Client

Public Class SharePointHighTrustContextProvider
    Inherits SharePointContextProvider

    Private Const SPContextKey As String = "SPContext"

    Protected Overrides Function CreateSharePointContext(ByVal spHostUrl As Uri, ByVal spAppWebUrl As Uri, ByVal spLanguage As String, ByVal spClientTag As String, ByVal spProductNumber As String, ByVal httpRequest As HttpRequestBase) As SharePointContext

        Dim logonUserIdentity As WindowsIdentity = httpRequest.LogonUserIdentity
        ' Anonymous, guest or SID-less identities get Nothing, because validation later compares
        ' the User SID, which must be present.
        If logonUserIdentity Is Nothing OrElse Not logonUserIdentity.IsAuthenticated OrElse logonUserIdentity.IsGuest OrElse logonUserIdentity.User Is Nothing Then Return Nothing

        Return New SharePointHighTrustContext(spHostUrl, spAppWebUrl, spLanguage, spClientTag, spProductNumber, logonUserIdentity)
    End Function

    Protected Overrides Function ValidateSharePointContext(ByVal spContext As SharePointContext, ByVal httpContext As HttpContextBase) As Boolean

        Dim spHighTrustContext As SharePointHighTrustContext = TryCast(spContext, SharePointHighTrustContext)
        If spHighTrustContext IsNot Nothing Then
            Dim spHostUrl As Uri = SharePointContext.GetSPHostUrl(httpContext.Request)
            Dim logonUserIdentity As WindowsIdentity = httpContext.Request.LogonUserIdentity

            ' A stored context stays valid only if the request still targets the same host URL and
            ' comes from the same authenticated, non-guest Windows account, judged by SID.
            Return spHostUrl = spHighTrustContext.SPHostUrl AndAlso
                logonUserIdentity IsNot Nothing AndAlso
                logonUserIdentity.IsAuthenticated AndAlso
                Not logonUserIdentity.IsGuest AndAlso
                logonUserIdentity.User = spHighTrustContext.LogonUserIdentity.User
        End If

        Return False
    End Function

    Protected Overrides Function LoadSharePointContext(ByVal httpContext As HttpContextBase) As SharePointContext
        ' TryCast gives Nothing when the session entry is missing or holds another type, so
        ' callers see no stored context.
        Return TryCast(httpContext.Session(SPContextKey), SharePointHighTrustContext)
    End Function

    Protected Overrides Sub SaveSharePointContext(ByVal spContext As SharePointContext, ByVal httpContext As HttpContextBase)

        Dim spHighTrustContext As SharePointHighTrustContext = TryCast(spContext, SharePointHighTrustContext)
        ' A context that is not high-trust is stored as Nothing, which clears the session entry.
        httpContext.Session(SPContextKey) = spHighTrustContext

    End Sub
End Class
