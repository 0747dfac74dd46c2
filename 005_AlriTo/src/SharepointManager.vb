' Connects to a SharePoint site with an app-only access token and runs list, folder and upload
' operations through the client object model. GetClientContext caches one ClientContext and its
' site URL in module fields, so later calls with the same or an empty URL reuse it, and the other
' functions take that context as an argument. GetSiteURL and DisassembleSPLink split a link into
' site URL, list title and a pipe-separated folder path. LoadSPSubfolders and UploadFileToSP walk
' such paths through GetSubfolder, which creates missing folders on the way. Errors are logged
' through PublicValues.LogError and returned as Nothing, False or an empty string instead of being
' thrown.
Imports Microsoft.SharePoint.Client
Imports SP = Microsoft.SharePoint.Client

Module SharepointManager
    ''' <summary>
    ''' Cached context for m_SiteURL; it is set to Nothing whenever a connection attempt fails.
    ''' </summary>
    Dim m_ClContext As SP.ClientContext = Nothing
    Dim m_SiteURL As String = ""
    Friend pClientID As String = ""
    Friend pClientSecret As String = ""

    Friend Function GetClientContext(Optional SiteURL As String = "") As ClientContext

        Try
            ' A caller passing the URL already cached gets the existing context without a new
            ' token or round trip.
            If Not SiteURL = "" And SiteURL = m_SiteURL AndAlso m_ClContext IsNot Nothing Then
                Return m_ClContext
            End If
            ' An empty URL means the site last used, so whatever is cached is returned.
            If SiteURL = "" And Not m_SiteURL = "" AndAlso m_ClContext IsNot Nothing Then
                Return m_ClContext
            End If

            ' A new URL replaces the cached one before connecting, so after a failure m_SiteURL
            ' keeps it while the context is Nothing, and a later call with an empty URL retries
            ' that site.
            If SiteURL <> "" Then m_SiteURL = SiteURL
            If m_SiteURL = "" Then
                PublicValues.LogError("Missing SiteURL", "GetClientContext")
                Return Nothing
            End If
            ' Client id and secret are read from the settings only while TokenHelper holds none,
            ' so values already set are kept.
            If TokenHelper.ClientId = "" Then TokenHelper.ClientId = AuxiliaryFunctions.Test_AND_Get_CRYPT_VALUE(INIRegistryLib.GetM2FINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SPID", ""))
            If TokenHelper.ClientSecret = "" Then TokenHelper.ClientSecret = AuxiliaryFunctions.Test_AND_Get_CRYPT_VALUE(INIRegistryLib.GetM2FINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SPSec", ""))

            ' The realm comes from the site URL, then an app-only token is requested for the
            ' SharePoint principal at the site's host authority.
            Dim Realm = TokenHelper.GetRealmFromTargetUrl(New Uri(m_SiteURL))
            Dim AccessToken = TokenHelper.GetAppOnlyAccessToken(TokenHelper.SharePointPrincipal, New Uri(m_SiteURL).Authority, Realm).AccessToken
            Dim ClientContext = TokenHelper.GetClientContextWithAccessToken(m_SiteURL, AccessToken)
            ' Loading the web title forces a round trip, so a bad URL or token fails here and no
            ' unusable context gets cached.
            ClientContext.Load(ClientContext.Web, Function(w As Microsoft.SharePoint.Client.Web) w.Title)
            ClientContext.ExecuteQuery()
            m_ClContext = ClientContext
            Return m_ClContext

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetClientContext")
            m_ClContext = Nothing
            ' Besides the log entry, an error message mentioning TLS-1.2 also shows a localized
            ' warning box.
            If ex.Message.Contains("TLS-1.2") Then
                MsgBox(LanReg.GetLanguageString(RES.SHAREPOINT_NOT_SUPPORTS_TLS1_0), MsgBoxStyle.Exclamation, PublicValues.M2F_MSG_TITLE)
            End If
            Return Nothing
        End Try
    End Function

    Friend Function LoadSPLists(ctx As ClientContext) As List(Of String)
        Try
            If ctx Is Nothing Then
                PublicValues.LogError("ClientContext Is Nothing", "LoadSPLists")
                Return Nothing
            End If
            ' Returns the titles of all lists in the web, an empty list if it has none, and
            ' Nothing on a missing context or a failed query.
            Dim RS As New List(Of String)
            Dim Web = ctx.Web
            Dim Lists = Web.Lists
            ctx.Load(Lists)
            ctx.ExecuteQuery()
            For Each list In Lists
                RS.Add(list.Title)
            Next
            Return RS
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "LoadSPLists")
            Return Nothing
        End Try
    End Function


    Friend Function LoadSPListFolders(ByRef ctx As ClientContext, ListName As String) As List(Of String)
        Try
            Dim RS As New List(Of String)
            ' The list and its root folder are fetched only by the ExecuteQuery below, so a wrong
            ' list title or a Nothing context ends in the handler and returns Nothing; only
            ' first-level folder names are collected.
            Dim oList As SP.List = ctx.Web.Lists.GetByTitle(ListName)
            ctx.Load(oList.RootFolder)
            ctx.Load(oList.RootFolder.Folders)
            ctx.ExecuteQuery()
            For Each Folder In oList.RootFolder.Folders
                RS.Add(Folder.Name)
            Next
            Return RS
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "LoadSPListFolders")
            Return Nothing
        End Try
    End Function

    Friend Function LoadSPSubfolders(ByRef ctx As ClientContext, ListName As String, Folders As String) As List(Of String)
        Try
            Dim RS As New List(Of String)
            Dim oList As SP.Folder = ctx.Web.GetListByTitle(ListName).RootFolder

            ' Folders is a pipe-separated path, e.g. "A|B" descends into A and then into B;
            ' GetSubfolder creates any level that is missing, so listing a path also creates it.
            If Folders <> "" Then
                For Each Folder As String In Folders.Split("|")
                    oList = GetSubfolder(ctx, oList, Folder)
                Next
            End If

            Try
                Dim Coll = oList.Folders
                ctx.Load(Coll)
                ctx.ExecuteQuery()
                For Each Folder In Coll
                    RS.Add(Folder.Name)
                Next
                Return RS
            Catch ex As Exception
                Return Nothing
            End Try

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "LoadSPSubfolders")
            Return Nothing
        End Try
    End Function


    Friend Function UploadFileToSP(ByRef ctx As ClientContext, FileToUpload As String, SPDocListName As String, SPListFolderName As String) As Boolean
        ' Declared outside the Try so the Finally can close its stream on every exit path.
        Dim NewFile As New Microsoft.SharePoint.Client.FileCreationInformation
        Try
            If Not IO.File.Exists(FileToUpload) Then
                PublicValues.LogError("File does not exist: " & FileToUpload, "UploadFileToSP")
                Return False
            End If
            If ctx Is Nothing Then
                PublicValues.LogError("Context Is Nothing", "UploadFileToSP")
                Return False
            End If
            If SPDocListName = "" Then
                PublicValues.LogError("DocListName Is Empty", "UploadFileToSP")
                Return False
            End If

            NewFile.ContentStream = New IO.FileStream(FileToUpload, IO.FileMode.Open, IO.FileAccess.Read)
            ' Overwrite replaces a file of the same name, and the bare file name places it in
            ' whichever folder is resolved below.
            NewFile.Overwrite = True
            NewFile.Url = IO.Path.GetFileName(FileToUpload)
            Dim oList As SP.Folder = ctx.Web.GetListByTitle(SPDocListName).RootFolder
            If SPListFolderName <> "" Then
                For Each Folder As String In SPListFolderName.Split("|")
                    oList = GetSubfolder(ctx, oList, Folder)
                Next
            End If
            ' If a path step fails, GetSubfolder returns Nothing and every later step also yields
            ' Nothing, so the upload stops here with False.
            If oList Is Nothing Then Return False
            Try
                Dim UploadedFile As Microsoft.SharePoint.Client.File = oList.Files.Add(NewFile)
                ctx.Load(UploadedFile)
                ctx.ExecuteQuery()
                Return True
            Catch ex As Exception
                PublicValues.LogError(ex.Message, "UploadFileToSP")
                Return False
            End Try
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "UploadFileToSP")
            Return False
        Finally
            ' The source file was opened for reading only and is released here, whether the upload
            ' succeeded or not.
            If NewFile.ContentStream IsNot Nothing Then NewFile.ContentStream.Close()
        End Try
    End Function

    Friend Function GetSiteURL(Link As String) As String
        Try
            ' Only https links are handled; anything else gives an empty string.
            If Not Link.StartsWith("https://") Then Return ""

            If Link.EndsWith("/") Then Link = Link.Substring(0, Link.Length - 1)

            Link = Link.Substring("https://".Length)
            Dim pos As Integer = Link.IndexOf("/sites/")

            If pos > 0 Then
                Dim NewPos As Integer = Link.IndexOf("/", pos + "/sites/".Length)
                If NewPos > 0 Then
                    Return "https://" & Link.Substring(0, NewPos)
                Else
                    Return "https://" & Link
                End If
            End If

            pos = Link.IndexOf("/")
            If pos > 0 Then
                Return "https://" & Link.Substring(0, pos)
            End If
            Return "https://" & Link

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetSiteURL")
            Return ""
        End Try
    End Function

    Friend Function DisassembleSPLink(SPLink As String, Optional ByRef SiteURL As String = "", Optional ByRef ListName As String = "", Optional ByRef FolderNames As String = "") As String
        ' step1 collects one letter per branch reached, so the error log shows how far parsing got
        ' before an exception.
        Dim step1 As String = "a"
        Try
            Dim RL As String = SPLink
            Dim RootFolder As String = ""
            Dim RetLink As String = ""
            ' For a non-https link the ByRef outputs keep the caller's values, since they are
            ' reset only further down.
            If Not RL.StartsWith("https://") Then Return ""
            step1 &= "b"
            If RL.EndsWith("/") Then RL = RL.Substring(0, RL.Length - 1)
            step1 &= "c"
            RetLink = RL
            RL = RL.Substring("https://".Length)
            Dim pos As Integer = RL.IndexOf("/sites/")
            If pos > 0 Then
                step1 &= "d"
                RootFolder = RL.Substring(pos + "/sites/".Length)
                RL = RL.Substring(0, pos + "/sites/".Length)
                pos = RootFolder.IndexOf("/")
                If pos > 0 Then
                    step1 &= "e"
                    RootFolder = RootFolder.Substring(0, pos) & "|" & RootFolder.Substring(pos + 1).Replace("/", "|")
                End If
            Else
                step1 &= "f"
                RootFolder = ""
                pos = RL.IndexOf("/")
                If pos > 0 Then
                    step1 &= "g"
                    RL = RL.Substring(0, pos) & "|" & RL.Substring(pos + 1).Replace("/", "|")
                End If
            End If

            step1 &= "h"
            Dim RS As String = "https://" & RL & RootFolder
            Dim count As Integer = 0
            SiteURL = ""
            ListName = ""
            FolderNames = ""
            For Each subS As String In RS.Split("|")
                step1 &= "i"
                Select Case count
                    Case 0
                        step1 &= "j"
                        SiteURL = subS
                    Case 1
                        step1 &= "k"
                        ListName = subS
                    Case 2
                        step1 &= "l"
                        FolderNames &= subS & "|"
                    Case Else
                        step1 &= "m"
                        FolderNames &= subS & "|"
                End Select
                count += 1
            Next
            step1 &= "n"
            ' Removes the final pipe added by the loop, so a link with no folders leaves
            ' FolderNames empty.
            If Not FolderNames = "" AndAlso FolderNames.EndsWith("|") Then FolderNames = FolderNames.Substring(0, FolderNames.Length - 1)
            step1 &= "o"
            ' Returns the link with any trailing slash removed, not the parsed parts.
            Return RetLink
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "DisassembleSPLink (" & step1 & ")")
            Return ""
        End Try
    End Function

    Private Function GetSubfolder(ByRef ctx As ClientContext, parentFolder As SP.Folder, subFolderName As String) As SP.Folder
        Try
            ' The name is resolved relative to the parent folder; a failed load for a folder that
            ' does not exist is treated as absent.
            Dim subFolder As SP.Folder = parentFolder.Folders.GetByUrl(subFolderName)
            Try
                ctx.Load(subFolder)
                ctx.ExecuteQuery()
            Catch ex As Exception
                subFolder = Nothing
            End Try
            If subFolder Is Nothing Then
                ' A missing folder is created under the parent and loaded, so walking a path
                ' builds it; any failure here logs and returns Nothing.
                subFolder = parentFolder.Folders.Add(subFolderName)
                ctx.Load(subFolder)
                ctx.ExecuteQuery()
            End If
            Return subFolder
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetSubfolder")
            Return Nothing
        End Try
    End Function
End Module
