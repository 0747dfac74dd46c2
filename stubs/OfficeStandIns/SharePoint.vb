' Stand-in for the SharePoint client library (Microsoft.SharePoint.Client: ClientContext, Web, List,
' Folder, File, FileCreationInformation), a server that can't be had here. A "site" is a folder on
' this machine: the site URL https://host/sites/name is the folder host/sites/name below the folder
' that the environment setting SHAREPOINT_SITES names (by default "SharePoint" in the user's local
' application data). Its subfolders are the document libraries; uploads land in them. As with the
' real client, Load only asks for an object and ExecuteQuery carries out what was asked.
Imports System.Linq.Expressions

Namespace Microsoft.SharePoint.Client
    Public Class ServerException
        Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class ClientContext
        Implements IDisposable
        Private ReadOnly m_Web As Web
        Private ReadOnly m_Loaded As New List(Of Object)
        Friend ReadOnly PendingFiles As New List(Of File)
        Private m_Disposed As Boolean

        Public Sub New(ByVal WebFullUrl As String)
            Url = WebFullUrl
            Dim Site As New Uri(WebFullUrl)
            Dim Root As String = Environment.GetEnvironmentVariable("SHAREPOINT_SITES")
            If String.IsNullOrEmpty(Root) Then Root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SharePoint")
            Dim SiteFolder As String = Path.Combine({Root, Site.Host}.Concat(Site.AbsolutePath.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).Select(AddressOf Uri.UnescapeDataString)).ToArray())
            m_Web = New Web(Me, SiteFolder)
        End Sub

        Public ReadOnly Property Url As String
        ''' <summary>
        ''' Credentials are kept but never sent or checked in this stub, unlike the real client,
        ''' which authenticates its requests with them.
        ''' </summary>
        Public Property Credentials As Net.ICredentials

        Public ReadOnly Property Web As Web
            Get
                Return m_Web
            End Get
        End Property

        ''' <summary>
        ''' The property expressions are ignored in this stub, since every property is read straight
        ''' from disk, while the real client retrieves only the properties they name.
        ''' </summary>
        Public Sub Load(Of T)(ByVal ClientObject As T, ByVal ParamArray Retrievals() As Expression(Of Func(Of T, Object)))
            m_Loaded.Add(ClientObject)
        End Sub

        ''' <summary>Checks that what was loaded exists and writes the files that were added.</summary>
        Public Sub ExecuteQuery()
            Dim Asked As List(Of Object) = m_Loaded.ToList()
            m_Loaded.Clear()
            If m_Disposed Then Throw New ObjectDisposedException("ClientContext")
            If Not Directory.Exists(m_Web.LocalPath) Then Throw New Net.WebException("The remote name could not be resolved: site " & Url)
            For Each Item As Object In Asked
                If TypeOf Item Is Folder AndAlso Not Directory.Exists(CType(Item, Folder).LocalPath) Then Throw New ServerException("File Not Found.")
                If TypeOf Item Is List AndAlso Not Directory.Exists(CType(Item, List).RootFolder.LocalPath) Then Throw New ServerException("List '" & CType(Item, List).Title & "' does not exist at site with URL '" & Url & "'.")
            Next
            For Each Pending As File In PendingFiles.ToList()
                PendingFiles.Remove(Pending)
                Pending.Write()
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Disposed = True
        End Sub
    End Class

    Public Class Web
        Private ReadOnly m_Context As ClientContext
        Friend ReadOnly LocalPath As String
        Friend Sub New(ByVal Context As ClientContext, ByVal LocalPath As String)
            m_Context = Context
            Me.LocalPath = LocalPath
        End Sub
        ''' <summary>
        ''' The title here is the site folder's name and can be read without Load, unlike the real
        ''' Web, whose Title is a separate site property that throws until it has been loaded.
        ''' </summary>
        Public ReadOnly Property Title As String
            Get
                Return Path.GetFileName(LocalPath)
            End Get
        End Property
        Public ReadOnly Property Lists As ListCollection
            Get
                Return New ListCollection(Me, m_Context)
            End Get
        End Property
        Public Function GetListByTitle(ByVal Title As String) As List
            Return Lists.GetByTitle(Title)
        End Function
    End Class

    Public Class ListCollection
        Implements IEnumerable(Of List)
        Private ReadOnly m_Web As Web
        Private ReadOnly m_Context As ClientContext
        Friend Sub New(ByVal Web As Web, ByVal Context As ClientContext)
            m_Web = Web
            m_Context = Context
        End Sub
        Public Function GetByTitle(ByVal Title As String) As List
            Return New List(Title, New Folder(m_Context, Path.Combine(m_Web.LocalPath, Title)))
        End Function
        ''' <summary>
        ''' Enumerating reads the folder at once, with no Load or ExecuteQuery, unlike the real
        ''' collection, which throws until it has been loaded.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of List) Implements IEnumerable(Of List).GetEnumerator
            If Not Directory.Exists(m_Web.LocalPath) Then Return New List(Of List)().GetEnumerator()
            Return Directory.GetDirectories(m_Web.LocalPath).OrderBy(Function(d) d).Select(Function(d) GetByTitle(Path.GetFileName(d))).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A document library: a folder of the site.</summary>
    Public Class List
        Friend Sub New(ByVal Title As String, ByVal RootFolder As Folder)
            Me.Title = Title
            Me.RootFolder = RootFolder
        End Sub
        Public ReadOnly Property Title As String
        Public ReadOnly Property RootFolder As Folder
    End Class

    Public Class Folder
        Private ReadOnly m_Context As ClientContext
        Friend ReadOnly LocalPath As String
        Friend Sub New(ByVal Context As ClientContext, ByVal LocalPath As String)
            m_Context = Context
            Me.LocalPath = LocalPath
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(LocalPath)
            End Get
        End Property
        Public ReadOnly Property Folders As FolderCollection
            Get
                Return New FolderCollection(m_Context, Me)
            End Get
        End Property
        Public ReadOnly Property Files As FileCollection
            Get
                Return New FileCollection(m_Context, Me)
            End Get
        End Property
    End Class

    Public Class FolderCollection
        Implements IEnumerable(Of Folder)
        Private ReadOnly m_Context As ClientContext
        Private ReadOnly m_Parent As Folder
        Friend Sub New(ByVal Context As ClientContext, ByVal Parent As Folder)
            m_Context = Context
            m_Parent = Parent
        End Sub
        ''' <summary>The subfolder of that name; whether it exists shows at ExecuteQuery.</summary>
        Public Function GetByUrl(ByVal Url As String) As Folder
            Return New Folder(m_Context, Path.Combine(m_Parent.LocalPath, Url))
        End Function
        ''' <summary>Makes the subfolder; as the server does, it refuses one whose parent is missing.</summary>
        Public Function Add(ByVal Url As String) As Folder
            ' The folder is made at once in this stub, unlike the real client, where Add only
            ' queues the request until ExecuteQuery.
            If Not Directory.Exists(m_Parent.LocalPath) Then Throw New ServerException("File Not Found.")
            Dim NewFolder As Folder = GetByUrl(Url)
            Directory.CreateDirectory(NewFolder.LocalPath)
            Return NewFolder
        End Function
        Public Function GetEnumerator() As IEnumerator(Of Folder) Implements IEnumerable(Of Folder).GetEnumerator
            If Not Directory.Exists(m_Parent.LocalPath) Then Return New List(Of Folder)().GetEnumerator()
            Return Directory.GetDirectories(m_Parent.LocalPath).OrderBy(Function(d) d).Select(Function(d) New Folder(m_Context, d)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class FileCreationInformation
        Public Property ContentStream As Stream
        Public Property Content As Byte()
        Public Property Overwrite As Boolean
        Public Property Url As String
    End Class

    Public Class FileCollection
        Private ReadOnly m_Context As ClientContext
        Private ReadOnly m_Folder As Folder
        Friend Sub New(ByVal Context As ClientContext, ByVal Folder As Folder)
            m_Context = Context
            m_Folder = Folder
        End Sub
        ''' <summary>Asks for the upload; ExecuteQuery writes the file.</summary>
        Public Function Add(ByVal Parameters As FileCreationInformation) As File
            ' Only the file-name part of Url is kept, so any folder part is dropped, unlike the
            ' real client, which accepts a path relative to the server.
            Dim NewFile As New File(Path.Combine(m_Folder.LocalPath, Path.GetFileName(Parameters.Url)), Parameters)
            m_Context.PendingFiles.Add(NewFile)
            Return NewFile
        End Function
    End Class

    Public Class File
        Private ReadOnly m_Parameters As FileCreationInformation
        Friend ReadOnly LocalPath As String
        Friend Sub New(ByVal LocalPath As String, ByVal Parameters As FileCreationInformation)
            Me.LocalPath = LocalPath
            m_Parameters = Parameters
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(LocalPath)
            End Get
        End Property
        Friend Sub Write()
            If Not Directory.Exists(Path.GetDirectoryName(LocalPath)) Then Throw New ServerException("File Not Found.")
            If System.IO.File.Exists(LocalPath) AndAlso Not m_Parameters.Overwrite Then Throw New ServerException("A file with the name " & Name & " already exists.")
            Using Target As New FileStream(LocalPath, FileMode.Create, FileAccess.Write)
                If m_Parameters.ContentStream IsNot Nothing Then
                    m_Parameters.ContentStream.CopyTo(Target)
                    m_Parameters.ContentStream.Dispose()
                Else
                    Target.Write(m_Parameters.Content, 0, m_Parameters.Content.Length)
                End If
            End Using
        End Sub
    End Class
End Namespace
