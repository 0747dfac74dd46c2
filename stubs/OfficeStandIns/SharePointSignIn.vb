Imports System.Security.Principal
Imports System.Web
Imports Microsoft.SharePoint.Client

' Stand-in for the SharePoint add-in sign-in helpers (TokenHelper, SharePointContext and its
' providers), which fetch OAuth tokens from the SharePoint sign-in service. That service can't
' be had here, so the token is empty and the client context goes to the site without one.
' Only the members that the add-in calls are given.

Public Class TokenHelper
    Public Shared ClientId As String = ""
    Public Shared ClientSecret As String = ""
    Public Const SharePointPrincipal As String = "00000003-0000-0ff1-ce00-000000000000"

    Public Class AccessTokenResponse
        Public AccessToken As String = ""
    End Class

    ''' <summary>The realm of the site: here always empty, as no sign-in service answers.</summary>
    Public Shared Function GetRealmFromTargetUrl(ByVal targetApplicationUri As Uri) As String
        Return ""
    End Function

    Public Shared Function GetAppOnlyAccessToken(ByVal targetPrincipalName As String, ByVal targetHost As String, ByVal targetRealm As String) As AccessTokenResponse
        Return New AccessTokenResponse
    End Function

    Public Shared Function GetClientContextWithAccessToken(ByVal targetUrl As String, ByVal accessToken As String) As ClientContext
        Return New ClientContext(targetUrl)
    End Function
End Class

''' <summary>The context of a SharePoint add-in request: its host web and add-in web.</summary>
Public MustInherit Class SharePointContext
    Public Const SPHostUrlKey As String = "SPHostUrl"
    Public ReadOnly Property SPHostUrl As Uri
    Public ReadOnly Property SPAppWebUrl As Uri
    Public ReadOnly Property SPLanguage As String
    Public ReadOnly Property SPClientTag As String
    Public ReadOnly Property SPProductNumber As String

    Protected Sub New(ByVal spHostUrl As Uri, ByVal spAppWebUrl As Uri, ByVal spLanguage As String, ByVal spClientTag As String, ByVal spProductNumber As String)
        Me.SPHostUrl = spHostUrl
        Me.SPAppWebUrl = spAppWebUrl
        Me.SPLanguage = spLanguage
        Me.SPClientTag = spClientTag
        Me.SPProductNumber = spProductNumber
    End Sub

    ''' <summary>The host web URL from the request's SPHostUrl query value; Nothing if it is not an http(s) URL.</summary>
    Public Shared Function GetSPHostUrl(ByVal httpRequest As HttpRequestBase) As Uri
        Dim spHostUrl As Uri = Nothing
        Dim value As String = httpRequest.QueryString(SPHostUrlKey)
        If value Is Nothing Then Return Nothing
        If Uri.TryCreate(value.TrimEnd("/"c) & "/", UriKind.Absolute, spHostUrl) AndAlso (spHostUrl.Scheme = Uri.UriSchemeHttp OrElse spHostUrl.Scheme = Uri.UriSchemeHttps) Then
            Return spHostUrl
        End If
        Return Nothing
    End Function
End Class

Public Class SharePointHighTrustContext
    Inherits SharePointContext
    Public ReadOnly Property LogonUserIdentity As WindowsIdentity

    Public Sub New(ByVal spHostUrl As Uri, ByVal spAppWebUrl As Uri, ByVal spLanguage As String, ByVal spClientTag As String, ByVal spProductNumber As String, ByVal logonUserIdentity As WindowsIdentity)
        MyBase.New(spHostUrl, spAppWebUrl, spLanguage, spClientTag, spProductNumber)
        Me.LogonUserIdentity = logonUserIdentity
    End Sub
End Class

''' <summary>Makes, checks, loads and stores the SharePointContext of a request.</summary>
Public MustInherit Class SharePointContextProvider
    Protected MustOverride Function CreateSharePointContext(ByVal spHostUrl As Uri, ByVal spAppWebUrl As Uri, ByVal spLanguage As String, ByVal spClientTag As String, ByVal spProductNumber As String, ByVal httpRequest As HttpRequestBase) As SharePointContext
    Protected MustOverride Function ValidateSharePointContext(ByVal spContext As SharePointContext, ByVal httpContext As HttpContextBase) As Boolean
    Protected MustOverride Function LoadSharePointContext(ByVal httpContext As HttpContextBase) As SharePointContext
    Protected MustOverride Sub SaveSharePointContext(ByVal spContext As SharePointContext, ByVal httpContext As HttpContextBase)
End Class
