' Stand-in for Outlook and its object model (Microsoft.Office.Interop.Outlook), a host program that
' can't be had here. Application carries Outlook's ProgId, so CreateObject("Outlook.Application")
' makes it. Its one store keeps folders (Inbox, Sent Items, Drafts, Outbox, Deleted Items and
' their subfolders) and items in memory; adding, saving, moving and deleting items fire the
' folders' ItemAdd/ItemChange/ItemRemove events as Outlook does. A folder can be filled from .eml
' files (MimeKit reads them); Session.OpenSharedItem reads a .msg file (MsgReader).
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Outlook
    ''' <summary>
    ''' An in-memory imitation of Outlook's object model. The first Application made becomes the
    ''' running one, and later ones reuse its session, whose single store holds five default folders
    ''' under a root named by the user's address. Each folder keeps its items in a list. Every Items
    ''' object made for a folder, restricted or not, registers itself as one of that folder's views,
    ''' so that Keep, Take and Changed raise ItemAdd, ItemChange or ItemRemove on the views an item
    ''' enters, stays in or leaves. Collections are 1-based and find an entry by number or by
    ''' case-insensitive name.
    ''' </summary>
    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderOutbox = 4
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderDrafts = 16
    End Enum

    Public Enum OlObjectClass
        olApplication = 0
        olNamespace = 1
        olFolder = 2
        olExplorer = 34
        olInspector = 35
        olContact = 40
        olMail = 43
        olReport = 46
        olMeetingRequest = 53
    End Enum

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlUserPropertyType
        olText = 1
        olNumber = 3
        olDateTime = 5
        olYesNo = 6
    End Enum

    Public Enum OlImportance
        olImportanceLow = 0
        olImportanceNormal = 1
        olImportanceHigh = 2
    End Enum

    Public Enum OlBodyFormat
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum OlMailRecipientType
        olOriginator = 0
        olTo = 1
        olCC = 2
        olBCC = 3
    End Enum

    Public Enum OlInspectorClose
        olSave = 0
        olDiscard = 1
        olPromptForSave = 2
    End Enum

    Public Enum OlSaveAsType
        olTXT = 0
        olRTF = 1
        olMSG = 3
        olHTML = 5
        olMSGUnicode = 9
    End Enum

    Public Enum OlViewType
        olTableView = 0
    End Enum

    Public Delegate Sub ApplicationEvents_11_ItemSendEventHandler(ByVal Item As Object, ByRef Cancel As Boolean)
    Public Delegate Sub ItemsEvents_ItemAddEventHandler(ByVal Item As Object)
    Public Delegate Sub ItemsEvents_ItemChangeEventHandler(ByVal Item As Object)
    Public Delegate Sub ItemsEvents_ItemRemoveEventHandler()
    Public Delegate Sub ExplorersEvents_NewExplorerEventHandler(ByVal Explorer As Explorer)
    Public Delegate Sub InspectorsEvents_NewInspectorEventHandler(ByVal Inspector As Inspector)
    Public Delegate Sub InspectorEvents_10_CloseEventHandler()

    <ProgId("Outlook.Application")>
    Public Class Application
        Private m_Session As [NameSpace]
        Private ReadOnly m_Explorers As New Explorers(Me)
        Private ReadOnly m_Inspectors As New Inspectors(Me)
        Private ReadOnly m_LanguageSettings As New Microsoft.Office.Core.LanguageSettings()

        Public Event ItemSend As ApplicationEvents_11_ItemSendEventHandler

        ''' <summary>The Outlook that runs on this machine (the one made last), for the objects that
        ''' reach it without being handed it.</summary>
        Friend Shared Property Running As Application

        ''' <summary>Outlook runs once: an Application made while one runs reaches the running one's session.</summary>
        Public Sub New()
            If Running IsNot Nothing Then m_Session = Running.Session : Return
            Running = Me
        End Sub

        Public ReadOnly Property Session As [NameSpace]
            Get
                If m_Session Is Nothing Then m_Session = New [NameSpace](Me)
                Return m_Session
            End Get
        End Property

        ''' <summary>
        ''' The Type argument is ignored in this stub; Outlook supports only "MAPI" here.
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return Session
        End Function

        Public ReadOnly Property Explorers As Explorers
            Get
                Return m_Explorers
            End Get
        End Property

        Public ReadOnly Property Inspectors As Inspectors
            Get
                Return m_Inspectors
            End Get
        End Property

        ''' <summary>The explorer opened last, or Nothing when none is open.</summary>
        Public Function ActiveExplorer() As Explorer
            Return m_Explorers.Last()
        End Function

        ''' <summary>The inspector opened last, or Nothing when none is open.</summary>
        Public Function ActiveInspector() As Inspector
            Return m_Inspectors.Last()
        End Function

        Public ReadOnly Property Version As String
            Get
                ' A fixed version string in this stub, whereas Outlook reports the build installed
                ' on the machine.
                Return "16.0.0.0"
            End Get
        End Property

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olApplication
            End Get
        End Property

        Public ReadOnly Property LanguageSettings As Microsoft.Office.Core.LanguageSettings
            Get
                Return m_LanguageSettings
            End Get
        End Property

        ''' <summary>No other add-ins are loaded here.</summary>
        Public ReadOnly Property COMAddIns As Microsoft.Office.Core.COMAddIns
            Get
                ' An empty collection, made new on each call in this stub; Outlook lists its
                ' loaded COM add-ins, including the one that is running.
                Return New Microsoft.Office.Core.COMAddIns()
            End Get
        End Property

        ''' <summary>A new, unsaved mail item.</summary>
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            ' ItemType is ignored in this stub, and every call gives a mail item; Outlook creates
            ' an item of the type asked for, such as a contact or an appointment.
            Return New MailItemObject(Session)
        End Function

        ''' <summary>Raises ItemSend as Outlook does when a mail is sent; True when a handler cancelled.</summary>
        Friend Function RaiseItemSend(ByVal Item As Object) As Boolean
            Dim Cancel As Boolean = False
            RaiseEvent ItemSend(Item, Cancel)
            Return Cancel
        End Function
    End Class

    Public Interface _NameSpace
        Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As Object = Nothing) As Object
    End Interface

    Public Class [NameSpace]
        Implements _NameSpace

        Private ReadOnly m_Application As Application
        Private ReadOnly m_Store As Store
        Private ReadOnly m_Accounts As Accounts
        Private ReadOnly m_CurrentUser As Recipient

        Friend Sub New(ByVal App As Application)
            m_Application = App
            Dim UserName As String = Environment.UserName
            Dim Address As String = UserName & "@" & Environment.MachineName.ToLower() & ".local"
            m_Store = New Store(Me, Address)
            m_CurrentUser = New Recipient(UserName, Address, OlMailRecipientType.olOriginator, UserName)
            m_Accounts = New Accounts()
            m_Accounts.Add(New Account(Address, UserName, m_Store))
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return m_Application
            End Get
        End Property

        ''' <summary>The handle that a MAPI client (the Redemption stand-in) takes over: this session.</summary>
        Public ReadOnly Property MAPIOBJECT As Object
            Get
                ' The session object itself in this stub; Outlook hands out the IUnknown pointer
                ' of the underlying MAPI session here.
                Return Me
            End Get
        End Property

        Public ReadOnly Property CurrentUser As Recipient
            Get
                Return m_CurrentUser
            End Get
        End Property

        Public ReadOnly Property DefaultStore As Store
            Get
                Return m_Store
            End Get
        End Property

        Public ReadOnly Property Stores As Stores
            Get
                Return New Stores(New List(Of Store) From {m_Store})
            End Get
        End Property

        Public ReadOnly Property Accounts As Accounts
            Get
                Return m_Accounts
            End Get
        End Property

        ''' <summary>The top folders of the stores.</summary>
        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(Nothing, New List(Of Folder) From {m_Store.Root})
            End Get
        End Property

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return m_Store.GetDefaultFolder(FolderType)
        End Function

        Public Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As Object = Nothing) As Object Implements _NameSpace.GetItemFromID
            Dim Found As OutlookItem = m_Store.FindItem(EntryIDItem)
            If Found Is Nothing Then Throw New COMException("The item could not be found.")
            Return Found
        End Function

        Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As Object = Nothing) As MAPIFolder
            Dim Found As Folder = m_Store.FindFolder(EntryIDFolder)
            If Found Is Nothing Then Throw New COMException("The folder could not be found.")
            Return Found
        End Function

        Public Function GetStoreFromID(ByVal ID As String) As Store
            If ID = m_Store.StoreID Then Return m_Store
            Throw New COMException("The store could not be found.")
        End Function

        ''' <summary>
        ''' Compared as case-insensitive text in this stub; Outlook asks the store provider, so
        ''' there two different ID strings can still refer to the same item.
        ''' </summary>
        Public Function CompareEntryIDs(ByVal FirstEntryID As String, ByVal SecondEntryID As String) As Boolean
            Return String.Equals(FirstEntryID, SecondEntryID, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Outlook's folder picker: a list of the store's folders; Nothing when the user cancels.</summary>
        Public Function PickFolder() As MAPIFolder
            Return Pick("", "Select Folder")
        End Function

        ''' <summary>The folder picker, opening at the folder of the path given.</summary>
        Friend Function Pick(ByVal Start As String, ByVal Caption As String) As Folder
            Dim Picker As New System.Windows.Forms.Form With {.Text = Caption, .Name = "PickFolder", .Size = New System.Drawing.Size(400, 400), .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent}
            Dim List As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Fill, .Name = "Folders"}
            Dim OK As New System.Windows.Forms.Button With {.Text = "OK", .Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
            List.Items.AddRange(m_Store.Root.AllFolders().Skip(1).Select(Function(f) f.FolderPath).ToArray())
            List.SelectedIndex = List.Items.IndexOf(Start)
            Picker.Controls.Add(List) : Picker.Controls.Add(OK) : Picker.AcceptButton = OK
            If Picker.ShowDialog() <> System.Windows.Forms.DialogResult.OK OrElse List.SelectedIndex < 0 Then Return Nothing
            Return m_Store.Root.AllFolders().Skip(1).ElementAt(List.SelectedIndex)
        End Function

        ''' <summary>The mail stored in a .msg file, read through MsgReader.</summary>
        Public Function OpenSharedItem(ByVal Path As String) As Object
            Return MsgFiles.ReadMsg(Me, Path)
        End Function
    End Class

    Public Class Store
        Private ReadOnly m_Session As [NameSpace]
        Private ReadOnly m_Root As Folder
        Private ReadOnly m_Defaults As New Dictionary(Of OlDefaultFolders, Folder)
        Friend ReadOnly ID As String = Guid.NewGuid().ToString("N").ToUpper()

        Friend Sub New(ByVal Session As [NameSpace], ByVal Name As String)
            m_Session = Session
            m_Root = New Folder(Me, Nothing, Name)
            m_Defaults(OlDefaultFolders.olFolderInbox) = m_Root.AddFolder("Inbox")
            m_Defaults(OlDefaultFolders.olFolderSentMail) = m_Root.AddFolder("Sent Items")
            m_Defaults(OlDefaultFolders.olFolderDrafts) = m_Root.AddFolder("Drafts")
            m_Defaults(OlDefaultFolders.olFolderOutbox) = m_Root.AddFolder("Outbox")
            m_Defaults(OlDefaultFolders.olFolderDeletedItems) = m_Root.AddFolder("Deleted Items")
        End Sub

        Friend ReadOnly Property Session As [NameSpace]
            Get
                Return m_Session
            End Get
        End Property

        Friend ReadOnly Property Root As Folder
            Get
                Return m_Root
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                Return ID
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return m_Root.Name
            End Get
        End Property

        Public ReadOnly Property FilePath As String
            Get
                ' Always empty in this stub; Outlook gives the path of the store's data file where
                ' the store has one.
                Return ""
            End Get
        End Property

        Public Function GetRootFolder() As MAPIFolder
            Return m_Root
        End Function

        ''' <summary>
        ''' Only the five folders made in the constructor are known here, so asking for a default
        ''' folder such as the Calendar or Contacts throws in this stub; in Outlook those default
        ''' folders exist.
        ''' </summary>
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Dim Found As Folder = Nothing
            If m_Defaults.TryGetValue(FolderType, Found) Then Return Found
            Throw New COMException("The folder does not exist.")
        End Function

        Friend Function IsDefaultFolder(ByVal Folder As Folder) As Boolean
            Return m_Defaults.ContainsValue(Folder)
        End Function

        Friend Function FindFolder(ByVal EntryID As String) As Folder
            Return m_Root.AllFolders().FirstOrDefault(Function(f) f.EntryID = EntryID)
        End Function

        Friend Function FindItem(ByVal EntryID As String) As OutlookItem
            For Each F As Folder In m_Root.AllFolders()
                Dim Found As OutlookItem = F.Stored.FirstOrDefault(Function(i) i.EntryID = EntryID)
                If Found IsNot Nothing Then Return Found
            Next
            Return Nothing
        End Function
    End Class

    Public Class Stores
        Inherits ComCollection(Of Store)
        Friend Sub New(ByVal List As List(Of Store))
            MyBase.New(List)
        End Sub
    End Class

    Public Class Account
        Friend Sub New(ByVal Address As String, ByVal Name As String, ByVal Store As Store)
            SmtpAddress = Address
            DisplayName = Address
            UserName = Name
            DeliveryStore = Store
        End Sub
        Public ReadOnly Property SmtpAddress As String
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property UserName As String
        Public ReadOnly Property DeliveryStore As Store
    End Class

    Public Class Accounts
        Inherits ComCollection(Of Account)
        Friend Sub New()
            MyBase.New(New List(Of Account))
        End Sub
    End Class

    ''' <summary>A 1-based collection, as Outlook's collections are.</summary>
    Public Class ComCollection(Of T)
        Implements IEnumerable(Of T)
        Friend ReadOnly List As List(Of T)
        Friend Sub New(ByVal Items As List(Of T))
            List = Items
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        ''' <summary>The item by number (1-based) or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    Dim Found As T = List.FirstOrDefault(Function(o) String.Equals(CObj(o).Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If CObj(Found) Is Nothing Then Throw New COMException("The item could not be found.")
                    Return Found
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Friend Sub Add(ByVal Value As T)
            List.Add(Value)
        End Sub
        Friend Function Last() As T
            Return List.LastOrDefault()
        End Function
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A folder of the store. Folder and MAPIFolder are one object here.</summary>
    Public Class MAPIFolder
        Private ReadOnly m_Store As Store
        Private m_Parent As Folder
        Private ReadOnly m_SubFolders As New List(Of Folder)
        Private m_Items As Items
        Friend ReadOnly Stored As New List(Of OutlookItem)
        Friend ReadOnly Views As New List(Of Items)
        Private ReadOnly m_UserDefinedProperties As New UserDefinedProperties()
        Private ReadOnly m_CurrentView As New TableView()
        Private ReadOnly m_EntryID As String = Guid.NewGuid().ToString("N").ToUpper()

        Friend Sub New(ByVal Store As Store, ByVal Parent As Folder, ByVal Name As String)
            m_Store = Store
            m_Parent = Parent
            Me.Name = Name
        End Sub

        Public Property Name As String

        Public ReadOnly Property EntryID As String
            Get
                Return m_EntryID
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                Return m_Store.StoreID
            End Get
        End Property

        Public ReadOnly Property Store As Store
            Get
                Return m_Store
            End Get
        End Property

        ''' <summary>The parent folder; the top folder's parent is the session.</summary>
        Public ReadOnly Property Parent As Object
            Get
                If m_Parent Is Nothing Then Return m_Store.Session
                Return m_Parent
            End Get
        End Property

        Public ReadOnly Property FolderPath As String
            Get
                If m_Parent Is Nothing Then Return "\\" & Name
                Return m_Parent.FolderPath & "\" & Name
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(CType(Me, Folder), m_SubFolders)
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                If m_Items Is Nothing Then m_Items = New Items(CType(Me, Folder))
                Return m_Items
            End Get
        End Property

        Public ReadOnly Property UserDefinedProperties As UserDefinedProperties
            Get
                Return m_UserDefinedProperties
            End Get
        End Property

        Public ReadOnly Property CurrentView As TableView
            Get
                Return m_CurrentView
            End Get
        End Property

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olFolder
            End Get
        End Property

        ''' <summary>Moves the folder into Deleted Items; there it is removed for good.</summary>
        Public Sub Delete()
            If m_Parent Is Nothing Then Throw New COMException("A store's top folder can't be deleted.")
            Dim Bin As Folder = CType(m_Store.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems), Folder)
            If m_Store.IsDefaultFolder(CType(Me, Folder)) Then Throw New COMException("A default folder can't be deleted.")
            m_Parent.m_SubFolders.Remove(CType(Me, Folder))
            If Bin.AllFolders().Contains(m_Parent) Then Return
            m_Parent = Bin
            Bin.m_SubFolders.Add(CType(Me, Folder))
        End Sub

        Friend Function AddFolder(ByVal FolderName As String) As Folder
            Dim NewFolder As New Folder(m_Store, CType(Me, Folder), FolderName)
            m_SubFolders.Add(NewFolder)
            Return NewFolder
        End Function

        Friend Iterator Function AllFolders() As IEnumerable(Of Folder)
            Yield CType(Me, Folder)
            For Each F As Folder In m_SubFolders.ToList()
                For Each Sub1 As Folder In F.AllFolders()
                    Yield Sub1
                Next
            Next
        End Function

        ''' <summary>Adds the mail of an .eml file (read by MimeKit) to this folder, as received mail.</summary>
        Public Function AddFromEml(ByVal FileName As String) As MailItem
            Dim Item As OutlookItem = MsgFiles.ReadEml(m_Store.Session, FileName)
            Item.Sent = True
            Item.UnRead = True
            Keep(Item)
            Return Item
        End Function

        ''' <summary>Puts an item into this folder (new or moved here): ItemAdd.</summary>
        Friend Sub Keep(ByVal Item As OutlookItem)
            Item.SetParent(CType(Me, Folder))
            Stored.Add(Item)
            For Each View As Items In Views.ToList()
                View.Notify(Item, True)
            Next
        End Sub

        ''' <summary>Takes an item out of this folder (moved or deleted): ItemRemove.</summary>
        Friend Sub Take(ByVal Item As OutlookItem)
            If Not Stored.Remove(Item) Then Return
            For Each View As Items In Views.ToList()
                View.Notify(Item, False)
            Next
        End Sub

        ''' <summary>A stored item was saved: ItemChange, or ItemAdd / ItemRemove in a view it enters or leaves.</summary>
        Friend Sub Changed(ByVal Item As OutlookItem)
            For Each View As Items In Views.ToList()
                View.Notify(Item, Stored.Contains(Item))
            Next
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class Folder
        Inherits MAPIFolder
        Friend Sub New(ByVal Store As Store, ByVal Parent As Folder, ByVal Name As String)
            MyBase.New(Store, Parent, Name)
        End Sub
    End Class

    Public Class Folders
        Inherits ComCollection(Of Folder)
        Private ReadOnly m_Owner As Folder
        Friend Sub New(ByVal Owner As Folder, ByVal List As List(Of Folder))
            MyBase.New(List)
            m_Owner = Owner
        End Sub
        ''' <summary>The subfolder by number (1-based) or by name.</summary>
        Default Public Shadows ReadOnly Property Item(ByVal Index As Object) As Folder
            Get
                If TypeOf Index Is String Then
                    Dim Found As Folder = List.FirstOrDefault(Function(f) String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If Found Is Nothing Then Throw New COMException("The folder could not be found.")
                    Return Found
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>
        ''' Type is ignored in this stub, and every new folder is the same kind; Outlook makes a
        ''' folder of the given item type, such as a calendar folder.
        ''' </summary>
        Public Overloads Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
            If m_Owner Is Nothing Then Throw New COMException("A store can't be added here.")
            If List.Any(Function(f) String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New COMException("A folder with this name already exists.")
            End If
            Return m_Owner.AddFolder(Name)
        End Function
    End Class

    ''' <summary>The items of a folder, or a restricted view of them, with Outlook's ItemAdd,
    ''' ItemChange and ItemRemove events. A view raises ItemAdd / ItemRemove when an item enters or
    ''' leaves it, also through a change of the item.</summary>
    Public Class Items
        Implements Collections.IEnumerable
        Private ReadOnly m_Folder As Folder
        Private ReadOnly m_Filter As Func(Of OutlookItem, Boolean)
        Private ReadOnly m_Members As New HashSet(Of OutlookItem)
        Private m_Order As List(Of OutlookItem)
        Public Event ItemAdd As ItemsEvents_ItemAddEventHandler
        Public Event ItemChange As ItemsEvents_ItemChangeEventHandler
        Public Event ItemRemove As ItemsEvents_ItemRemoveEventHandler

        Friend Sub New(ByVal Folder As Folder, Optional ByVal Filter As Func(Of OutlookItem, Boolean) = Nothing)
            m_Folder = Folder
            m_Filter = If(Filter, Function(i) True)
            For Each I As OutlookItem In Folder.Stored
                If m_Filter(I) Then m_Members.Add(I)
            Next
            Folder.Views.Add(Me)
        End Sub

        Friend ReadOnly Property Stored As List(Of OutlookItem)
            Get
                Dim Current As List(Of OutlookItem) = m_Folder.Stored.Where(Function(i) m_Members.Contains(i)).ToList()
                If m_Order IsNot Nothing Then Current = m_Order.Where(Function(i) m_Members.Contains(i)).Concat(Current.Except(m_Order)).ToList()
                Return Current
            End Get
        End Property

        Private m_Next As Integer

        Public ReadOnly Property Count As Integer
            Get
                Return m_Members.Count
            End Get
        End Property

        ''' <summary>Recurring items are single items here: nothing to expand.</summary>
        Public Property IncludeRecurrences As Boolean

        Public Function GetFirst() As Object
            m_Next = 0
            Return GetNext()
        End Function

        Public Function GetNext() As Object
            Dim Current As List(Of OutlookItem) = Stored
            If m_Next >= Current.Count Then Return Nothing
            m_Next += 1
            Return Current(m_Next - 1)
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return Stored(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>The items that meet a filter of conditions "[Property] op value" joined by AND
        ''' (op one of = &lt;&gt; &lt; &gt; &lt;= &gt;=; dates as text in the user's format).</summary>
        Public Function Restrict(ByVal Filter As String) As Items
            ' Only "[Property] op value" terms joined by AND are understood in this stub;
            ' Outlook's Restrict also accepts OR, NOT, parentheses and "@SQL=" DASL filters, which
            ' this stub does not interpret.
            Dim Conditions As New List(Of Func(Of OutlookItem, Boolean))
            For Each Part As String In Regex.Split(Filter, "\s+AND\s+", RegexOptions.IgnoreCase)
                Dim M As Match = Regex.Match(Part.Trim(), "^\[(\w+)\]\s*(<=|>=|<>|=|<|>)\s*(.*)$")
                If Not M.Success Then Throw New COMException("Cannot parse condition. Error at """ & Part & """.")
                Dim PropName As String = M.Groups(1).Value
                Dim Op As String = M.Groups(2).Value
                Dim Wanted As String = M.Groups(3).Value.Trim().Trim("'"c, """"c)
                Conditions.Add(Function(i) Compares(CallByName(i, PropName, CallType.Get), Op, Wanted))
            Next
            Return New Items(m_Folder, Function(i) m_Filter(i) AndAlso Conditions.All(Function(c) c(i)))
        End Function

        Private Shared Function Compares(ByVal Value As Object, ByVal Op As String, ByVal Wanted As String) As Boolean
            Dim Order As Integer
            If TypeOf Value Is Date Then
                Order = CDate(Value).CompareTo(Date.Parse(Wanted))
            ElseIf TypeOf Value Is Boolean Then
                Order = CBool(Value).CompareTo(Boolean.Parse(Wanted))
            ElseIf IsNumeric(Value) AndAlso IsNumeric(Wanted) Then
                Order = CDbl(Value).CompareTo(CDbl(Wanted))
            Else
                Order = String.Compare(CStr(Value), Wanted, StringComparison.OrdinalIgnoreCase)
            End If
            Select Case Op
                Case "=" : Return Order = 0
                Case "<>" : Return Order <> 0
                Case "<" : Return Order < 0
                Case ">" : Return Order > 0
                Case "<=" : Return Order <= 0
                Case Else : Return Order >= 0
            End Select
        End Function

        ''' <summary>Orders the items by a date or text property, e.g. "[ReceivedTime]".</summary>
        Public Sub Sort(ByVal [Property] As String, Optional ByVal Descending As Object = False)
            Dim PropName As String = [Property].Trim("["c, "]"c)
            Dim Key As Func(Of OutlookItem, Object) = Function(i) CallByName(i, PropName, CallType.Get)
            m_Order = If(CBool(Descending), Stored.OrderByDescending(Key).ToList(), Stored.OrderBy(Key).ToList())
        End Sub

        ''' <summary>A new, unsaved mail item that is saved into this folder.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing) As Object
            ' Type is ignored here, and a mail item is always made; Outlook's Items.Add creates an
            ' item of the type or message class given.
            Dim NewItem As New MailItemObject(m_Folder.Store.Session)
            NewItem.SetParent(m_Folder)
            Return NewItem
        End Function

        Public Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return Stored.GetEnumerator()
        End Function

        ' Called by the folder for each of its views when an item comes, changes or goes.
        Friend Sub Notify(ByVal Item As OutlookItem, ByVal InFolder As Boolean)
            Dim Was As Boolean = m_Members.Contains(Item)
            Dim Now As Boolean = InFolder AndAlso m_Filter(Item)
            If Now AndAlso Not Was Then
                m_Members.Add(Item)
                RaiseEvent ItemAdd(Item)
            ElseIf Was AndAlso Not Now Then
                m_Members.Remove(Item)
                RaiseEvent ItemRemove()
            ElseIf Now Then
                RaiseEvent ItemChange(Item)
            End If
        End Sub
    End Class

    Public Class UserDefinedProperty
        Friend Sub New(ByVal Name As String, ByVal Type As OlUserPropertyType)
            Me.Name = Name
            Me.Type = Type
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As OlUserPropertyType
    End Class

    Public Class UserDefinedProperties
        Inherits ComCollection(Of UserDefinedProperty)
        Friend Sub New()
            MyBase.New(New List(Of UserDefinedProperty))
        End Sub
        ''' <summary>
        ''' DisplayFormat and Formula are accepted but not kept in this stub; Outlook applies them
        ''' to the new property.
        ''' </summary>
        Public Overloads Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal DisplayFormat As Object = Nothing, Optional ByVal Formula As Object = Nothing) As UserDefinedProperty
            Dim NewProp As New UserDefinedProperty(Name, Type)
            MyBase.Add(NewProp)
            Return NewProp
        End Function
    End Class

    ''' <summary>A folder's table view: its columns, kept with the folder.</summary>
    Public Class TableView
        Private ReadOnly m_ViewFields As New ViewFields()
        Public ReadOnly Property ViewType As OlViewType
            Get
                Return OlViewType.olTableView
            End Get
        End Property
        Public ReadOnly Property ViewFields As ViewFields
            Get
                Return m_ViewFields
            End Get
        End Property
        ''' <summary>
        ''' Save and Apply do nothing in this stub, so changes to ViewFields live only in this
        ''' object; Outlook stores the view with the folder, and Apply shows it in the explorer.
        ''' </summary>
        Public Sub Save()
        End Sub
        Public Sub Apply()
        End Sub
    End Class

    Public Class ViewFields
        Inherits ComCollection(Of ViewField)
        Friend Sub New()
            MyBase.New(New List(Of ViewField))
        End Sub
        Public Function Insert(ByVal PropertyName As String, Optional ByVal Index As Object = Nothing) As ViewField
            Dim Field As New ViewField(PropertyName)
            List.Insert(Math.Max(0, Math.Min(List.Count, CInt(If(Index, 1)) - 1)), Field)
            Return Field
        End Function
        Public Overloads Function Add(ByVal PropertyName As String) As ViewField
            Dim Field As New ViewField(PropertyName)
            List.Add(Field)
            Return Field
        End Function
        Public Sub Remove(ByVal Index As Object)
            If TypeOf Index Is String Then
                List.RemoveAll(Function(f) String.Equals(f.ViewXMLSchemaName, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Else
                List.RemoveAt(CInt(Index) - 1)
            End If
        End Sub
    End Class

    Public Class ViewField
        ''' <summary>A field named by a user-defined property takes its schema name in the public-strings property set.</summary>
        Friend Sub New(ByVal Name As String)
            ViewXMLSchemaName = If(Name.Contains(":"), Name, "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/" & Uri.EscapeDataString(Name))
            ColumnFormat = New ColumnFormat() With {.Label = Name}
        End Sub
        Public ReadOnly Property ViewXMLSchemaName As String
        Public ReadOnly Property ColumnFormat As ColumnFormat
    End Class

    Public Class ColumnFormat
        Public Property Label As String
        Public Property Width As Integer
    End Class
End Namespace
