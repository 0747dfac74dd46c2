' Stand-in for Redemption (the extended MAPI library the add-in ships under the ProgIds
' "M2FRdm.*"), which can't be had here. Its objects are views on the Outlook stand-in's store:
' an RDOSession takes the Outlook session through MAPIOBJECT, and RDOMail, RDOFolder and RDOStore
' wrap the same items, folders and store, so a change made through one shows in the other.
' .msg files are read through MsgReader and written through MsgKit (RDOMail.SaveAs).
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook

Namespace Redemption
    Public Enum rdoDefaultFolders
        olFolderDeletedItems = 3
        olFolderOutbox = 4
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderDrafts = 16
    End Enum

    Public Enum rdoSaveAsType
        olTXT = 0
        olRTF = 1
        olMSG = 3
        olHTML = 5
        olMSGUnicode = 9
    End Enum

    Public Enum rdoBodyFormat
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum rdoAttachmentType
        olByValue = 1
        olEmbeddedItem = 5
    End Enum

    Public Enum rdoAccountType
        atExchange = 0
        atPOP3 = 1
        atIMAP = 2
        atHTTP = 3
        atLDAP = 4
        atOther = 5
        atMAPI = 6
        atPST = 7
        atEAS = 8
    End Enum

    Public Enum rdoAccountCategory
        acMail = 2
    End Enum

    Public Enum TxStoreKind
        skUnknown = 0
        skPstAnsi = 1
        skPstUnicode = 2
        skPrimaryExchangeMailbox = 3
        skDelegateExchangeMailbox = 4
        skPublicFolders = 5
        skIMAP4 = 6
        skHotmail = 7
        skEAS = 8
    End Enum

    Public Module MAPITags
        Public Const PR_ATTACH_METHOD As Integer = &H37050003
        Public Const PR_ATTACH_CONTENT_ID As Integer = &H3712001F
    End Module

    <ProgId("M2FRdm.RDOSession")>
    Public Class RDOSession
        Private m_Session As [NameSpace]

        ''' <summary>The Outlook session to work on (Outlook's NameSpace.MAPIOBJECT).</summary>
        Public Property MAPIOBJECT As Object
            Get
                Return Session
            End Get
            Set(ByVal value As Object)
                m_Session = CType(value, [NameSpace])
            End Set
        End Property

        Friend ReadOnly Property Session As [NameSpace]
            Get
                ' When no session was set through MAPIOBJECT, this stub falls back to the session
                ' of Application.Running. Redemption needs Logon or MAPIOBJECT first and raises an
                ' error otherwise.
                If m_Session Is Nothing Then
                    If Application.Running Is Nothing Then Throw New COMException("There is no MAPI session.")
                    m_Session = Application.Running.Session
                End If
                Return m_Session
            End Get
        End Property

        Public Sub Logoff()
            m_Session = Nothing
        End Sub

        ''' <summary>Outlook counts a session that is not connected to an Exchange server as offline.</summary>
        Public ReadOnly Property Offline As Boolean
            Get
                Return ExchangeConnectionMode = 0
            End Get
        End Property

        Public ReadOnly Property ExchangeConnectionMode As Integer
            Get
                ' This is always 0 in this stub, so Offline here is always True whatever Outlook's
                ' state. Redemption reports the profile's actual Exchange connection mode.
                Return 0
            End Get
        End Property

        Public ReadOnly Property ProfileName As String
            Get
                ' This is a fixed name in this stub, unlike Redemption, which returns the name of
                ' the profile actually in use.
                Return "Outlook"
            End Get
        End Property

        Public ReadOnly Property Profiles As ComCollection(Of String)
            Get
                ' Only that one name is listed here, while Redemption lists every MAPI profile on
                ' the machine.
                Return New ComCollection(Of String)(New List(Of String) From {ProfileName})
            End Get
        End Property

        Public ReadOnly Property OutlookVersion As String
            Get
                Return Session.Application.Version
            End Get
        End Property

        Public ReadOnly Property CurrentUser As AddressEntry
            Get
                Return New AddressEntry(Session.CurrentUser.Name, Session.CurrentUser.Address)
            End Get
        End Property

        Public ReadOnly Property Stores As RDOStores
            Get
                Return New RDOStores(Me)
            End Get
        End Property

        Public ReadOnly Property Accounts As RDOAccounts
            Get
                Return New RDOAccounts(Me)
            End Get
        End Property

        Public Function GetDefaultFolder(ByVal FolderType As rdoDefaultFolders) As RDOFolder
            Return New RDOFolder(Me, CType(Session.GetDefaultFolder(CType(FolderType, OlDefaultFolders)), Folder))
        End Function

        ''' <summary>The Redemption view of an Outlook item, folder or store.</summary>
        Public Function GetRDOObjectFromOutlookObject(ByVal OutlookObject As Object) As Object
            If TypeOf OutlookObject Is OutlookItem Then Return New RDOMail(Me, CType(OutlookObject, OutlookItem))
            If TypeOf OutlookObject Is Folder Then Return New RDOFolder(Me, CType(OutlookObject, Folder))
            If TypeOf OutlookObject Is Store Then Return New RDOStore(Me, CType(OutlookObject, Store))
            Throw New COMException("The object is not an Outlook item, folder or store.")
        End Function

        ''' <summary>
        ''' Flags is ignored in this stub; only the entry IDs are passed on.
        ''' </summary>
        Public Function GetMessageFromID(ByVal EntryIDMessage As String, Optional ByVal EntryIDStore As Object = Nothing, Optional ByVal Flags As Object = Nothing) As RDOMail
            Return New RDOMail(Me, CType(Session.GetItemFromID(EntryIDMessage, EntryIDStore), OutlookItem))
        End Function

        Public Function GetFolderFromID(ByVal EntryIDFolder As String, Optional ByVal EntryIDStore As Object = Nothing, Optional ByVal Flags As Object = Nothing) As RDOFolder
            Return New RDOFolder(Me, CType(Session.GetFolderFromID(EntryIDFolder, EntryIDStore), Folder))
        End Function

        ''' <summary>The mail in a .msg file; with CreateNew a new, empty one that Save writes there.</summary>
        Public Function GetMessageFromMsgFile(ByVal FileName As String, Optional ByVal CreateNew As Boolean = False) As RDOMail
            Dim Item As OutlookItem
            If CreateNew Then
                Item = OutlookItem.Create(Session, "IPM.Note")
            Else
                Item = MsgFiles.ReadMsg(Session, FileName)
            End If
            Return New RDOMail(Me, Item, FileName)
        End Function

        ''' <summary>Redemption's folder picker (Outlook's), opening at the folder of the path given; Nothing when the user cancels.</summary>
        Public Function PickFolder(Optional ByVal FolderPath As Object = Nothing, Optional ByVal Caption As String = "") As RDOFolder
            Dim Picked As Folder = Session.Pick(If(FolderPath, "").ToString(), If(Caption = "", "Select Folder", Caption))
            Return If(Picked Is Nothing, Nothing, New RDOFolder(Me, Picked))
        End Function
    End Class

    Public Class RDOStores
        Inherits ComCollection(Of RDOStore)
        Friend Sub New(ByVal Session As RDOSession)
            ' Only the default store is listed here, while Redemption's Stores holds every store
            ' in the profile.
            MyBase.New(New List(Of RDOStore) From {New RDOStore(Session, Session.Session.DefaultStore)})
        End Sub
        Public ReadOnly Property DefaultStore As RDOStore
            Get
                Return List(0)
            End Get
        End Property
    End Class

    ''' <summary>The stand-in's one store, a personal folders (.pst) store kept in memory.</summary>
    Public Class RDOStore
        Private ReadOnly m_RDO As RDOSession
        Friend ReadOnly Store As Store
        Friend Sub New(ByVal RDO As RDOSession, ByVal Store As Store)
            m_RDO = RDO
            Me.Store = Store
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return Store.DisplayName
            End Get
        End Property
        Public ReadOnly Property EntryID As String
            Get
                Return Store.StoreID
            End Get
        End Property
        Public ReadOnly Property StoreKind As TxStoreKind
            Get
                ' This is fixed in this stub, while Redemption reports each store's actual kind,
                ' such as Exchange mailbox, public folders or PST.
                Return TxStoreKind.skPstUnicode
            End Get
        End Property
        Public ReadOnly Property [Default] As Boolean
            Get
                Return Store Is m_RDO.Session.DefaultStore
            End Get
        End Property
        Public ReadOnly Property PstPath As String
            Get
                Return Store.FilePath
            End Get
        End Property
        Public ReadOnly Property StoreAccount As RDOAccount
            Get
                Return m_RDO.Accounts.List.FirstOrDefault(Function(a) a.DeliveryStore Is Store)
            End Get
        End Property
        Public ReadOnly Property IPMRootFolder As RDOFolder
            Get
                Return New RDOFolder(m_RDO, Store.Root)
            End Get
        End Property
        Public ReadOnly Property RootFolder As RDOFolder
            Get
                ' Here this is the same folder as IPMRootFolder. In Redemption, RootFolder is the
                ' store's top-level root, above the IPM root.
                Return IPMRootFolder
            End Get
        End Property
        Public Function GetDefaultFolder(ByVal FolderType As rdoDefaultFolders) As RDOFolder
            Return New RDOFolder(m_RDO, CType(Store.GetDefaultFolder(CType(FolderType, OlDefaultFolders)), Folder))
        End Function
        ''' <summary>The store can't be taken out of the profile: it is the only one.</summary>
        Public Sub Remove()
            Throw New COMException("The default store can't be removed.")
        End Sub
    End Class

    Public Class RDOExchangeStore
        Inherits RDOStore
        Friend Sub New(ByVal RDO As RDOSession, ByVal Store As Store)
            MyBase.New(RDO, Store)
        End Sub
        Public ReadOnly Property OstPath As String = ""
        Public ReadOnly Property IsCached As Boolean
    End Class

    Public Class RDOExchangeMailboxStore
        Inherits RDOExchangeStore
        Friend Sub New(ByVal RDO As RDOSession, ByVal Store As Store)
            MyBase.New(RDO, Store)
        End Sub
    End Class

    Public Class RDOExchangePublicFoldersStore
        Inherits RDOExchangeStore
        Friend Sub New(ByVal RDO As RDOSession, ByVal Store As Store)
            MyBase.New(RDO, Store)
        End Sub
    End Class

    Public Class RDOFolder
        Private ReadOnly m_RDO As RDOSession
        Friend ReadOnly Folder As Folder
        Friend Sub New(ByVal RDO As RDOSession, ByVal Folder As Folder)
            m_RDO = RDO
            Me.Folder = Folder
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return Folder.Name
            End Get
        End Property
        Public ReadOnly Property EntryID As String
            Get
                Return Folder.EntryID
            End Get
        End Property
        Public ReadOnly Property StoreID As String
            Get
                Return Folder.StoreID
            End Get
        End Property
        Public ReadOnly Property FolderPath As String
            Get
                Return Folder.FolderPath
            End Get
        End Property
        Public ReadOnly Property Store As RDOStore
            Get
                Return New RDOStore(m_RDO, Folder.Store)
            End Get
        End Property
        ''' <summary>The parent folder; the top folder's parent is its store.</summary>
        Public ReadOnly Property Parent As Object
            Get
                If TypeOf Folder.Parent Is Folder Then Return New RDOFolder(m_RDO, CType(Folder.Parent, Folder))
                Return Store
            End Get
        End Property
        Public ReadOnly Property Items As ComCollection(Of RDOMail)
            Get
                Return New ComCollection(Of RDOMail)(Folder.Stored.Select(Function(i) New RDOMail(m_RDO, i)).ToList())
            End Get
        End Property
        Public ReadOnly Property Folders As RDOFolders
            Get
                Return New RDOFolders(m_RDO, Folder)
            End Get
        End Property
    End Class

    ''' <summary>A folder's subfolders: by number, by name, or by the path of any folder below it.</summary>
    Public Class RDOFolders
        Inherits ComCollection(Of RDOFolder)
        Private ReadOnly m_RDO As RDOSession
        Private ReadOnly m_Owner As Folder
        Friend Sub New(ByVal RDO As RDOSession, ByVal Owner As Folder)
            MyBase.New(Owner.Folders.Select(Function(f) New RDOFolder(RDO, f)).ToList())
            m_RDO = RDO
            m_Owner = Owner
        End Sub
        Default Public Shadows ReadOnly Property Item(ByVal Index As Object) As RDOFolder
            Get
                If Not (TypeOf Index Is String AndAlso CStr(Index).StartsWith("\\")) Then Return MyBase.Item(Index)
                Dim Found As Folder = m_Owner.AllFolders().Skip(1).FirstOrDefault(Function(f) String.Equals(f.FolderPath, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If Found Is Nothing Then Throw New COMException("The folder could not be found.")
                Return New RDOFolder(m_RDO, Found)
            End Get
        End Property
    End Class

    ''' <summary>A mail: an item of the Outlook stand-in's store, or one read from (and saved to) a .msg file.</summary>
    Public Interface IRDOMail
        Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
    End Interface

    Public Class RDOMail
        Implements IRDOMail
        Private ReadOnly m_RDO As RDOSession
        Friend ReadOnly Item As OutlookItem
        Private ReadOnly m_FileName As String

        Friend Sub New(ByVal RDO As RDOSession, ByVal Item As OutlookItem, Optional ByVal FileName As String = "")
            m_RDO = RDO
            Me.Item = Item
            m_FileName = FileName
        End Sub

        Public ReadOnly Property EntryID As String
            Get
                Return Item.EntryID
            End Get
        End Property
        Public Property MessageClass As String
            Get
                Return Item.MessageClass
            End Get
            Set(ByVal value As String)
                Item.MessageClass = value
            End Set
        End Property
        Public Property Subject As String
            Get
                Return Item.Subject
            End Get
            Set(ByVal value As String)
                Item.Subject = value
            End Set
        End Property
        Public Property Body As String
            Get
                Return Item.Body
            End Get
            Set(ByVal value As String)
                Item.Body = value
            End Set
        End Property
        Public Property HTMLBody As String
            Get
                Return Item.HTMLBody
            End Get
            Set(ByVal value As String)
                Item.HTMLBody = value
            End Set
        End Property
        Public Property BodyFormat As rdoBodyFormat
            Get
                Return CType(Item.BodyFormat, rdoBodyFormat)
            End Get
            Set(ByVal value As rdoBodyFormat)
                Item.BodyFormat = CType(value, OlBodyFormat)
            End Set
        End Property
        Public Property Importance As Integer
            Get
                Return Item.Importance
            End Get
            Set(ByVal value As Integer)
                Item.Importance = CType(value, OlImportance)
            End Set
        End Property
        Public Property UnRead As Boolean
            Get
                Return Item.UnRead
            End Get
            Set(ByVal value As Boolean)
                Item.UnRead = value
            End Set
        End Property
        Public ReadOnly Property Sent As Boolean
            Get
                Return Item.Sent
            End Get
        End Property
        Public ReadOnly Property SentOn As Date
            Get
                Return Item.SentOn
            End Get
        End Property
        Public ReadOnly Property ReceivedTime As Date
            Get
                Return Item.ReceivedTime
            End Get
        End Property
        Public ReadOnly Property Sender As AddressEntry
            Get
                If Item.Sender Is Nothing Then Return Nothing
                Return New AddressEntry(Item.Sender.Name, Item.Sender.Address)
            End Get
        End Property
        Public ReadOnly Property SenderName As String
            Get
                Return Item.SenderName
            End Get
        End Property
        Public ReadOnly Property SenderEmailAddress As String
            Get
                Return Item.SenderEmailAddress
            End Get
        End Property
        Public ReadOnly Property SentOnBehalfOfName As String
            Get
                Return Item.SentOnBehalfOfName
            End Get
        End Property
        Public ReadOnly Property ReceivedByName As String
            Get
                Return Item.ReceivedByName
            End Get
        End Property
        Public ReadOnly Property [To] As String
            Get
                Return Item.To
            End Get
        End Property
        Public ReadOnly Property CC As String
            Get
                Return Item.CC
            End Get
        End Property
        Public ReadOnly Property BCC As String
            Get
                Return Item.BCC
            End Get
        End Property
        Public ReadOnly Property ConversationTopic As String
            Get
                Return Item.ConversationTopic
            End Get
        End Property
        Public ReadOnly Property ConversationIndex As String
            Get
                Return Item.ConversationIndex
            End Get
        End Property
        Public ReadOnly Property Recipients As RDORecipients
            Get
                Return New RDORecipients(m_RDO, Item.Recipients.Select(Function(r) New RDORecipient(r)).ToList())
            End Get
        End Property
        ''' <summary>The reply-to addresses: none of their own here.</summary>
        Public ReadOnly Property ReplyRecipients As RDORecipients
            Get
                Return New RDORecipients(m_RDO, New List(Of RDORecipient))
            End Get
        End Property
        ''' <summary>The attachments (an RDOAttachments; typed loosely, as the code tries it as Outlook's too).</summary>
        Public ReadOnly Property Attachments As Object
            Get
                Return New RDOAttachments(Item)
            End Get
        End Property
        Public ReadOnly Property UserProperties As UserProperties
            Get
                Return Item.UserProperties
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                If TypeOf Item.Parent Is Folder Then Return New RDOFolder(m_RDO, CType(Item.Parent, Folder))
                ' A new mail not yet saved is already a message of the store's Drafts folder.
                If m_FileName = "" AndAlso Not Item.Sent Then Return New RDOFolder(m_RDO, CType(m_RDO.Session.GetDefaultFolder(OlDefaultFolders.olFolderDrafts), Folder))
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Store As RDOStore
            Get
                ' This is always the profile's default store in this stub, whatever store the item
                ' really sits in, while Redemption gives the store the message belongs to.
                Return New RDOStore(m_RDO, m_RDO.Session.DefaultStore)
            End Get
        End Property
        Public ReadOnly Property Account As RDOAccount
            Get
                ' This is always the first account of the profile here, not the account tied to
                ' this message as in Redemption.
                Return m_RDO.Accounts.List.FirstOrDefault()
            End Get
        End Property
        ''' <summary>The folder the mail goes to when sent: an RDOFolder; set from an RDOFolder or an Outlook folder.</summary>
        Public Property SaveSentMessageFolder As Object
            Get
                If Item.SaveSentMessageFolder Is Nothing Then Return Nothing
                Return New RDOFolder(m_RDO, CType(Item.SaveSentMessageFolder, Folder))
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is RDOFolder Then
                    Item.SaveSentMessageFolder = CType(value, RDOFolder).Folder
                Else
                    Item.SaveSentMessageFolder = CType(value, MAPIFolder)
                End If
            End Set
        End Property

        ''' <summary>Saves the item: to its .msg file when it came from one, else in its folder.</summary>
        Public Sub Save()
            If m_FileName <> "" Then
                MsgFiles.Write(Item, m_FileName)
            Else
                Item.Save()
            End If
        End Sub

        ''' <summary>Writes the item as a .msg file (olMSG / olMSGUnicode, through MsgKit), text, or HTML.</summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing) Implements IRDOMail.SaveAs
            Item.SaveAs(Path, Type)
        End Sub

        Public Function Move(ByVal DestFolder As RDOFolder) As RDOMail
            Item.Move(DestFolder.Folder)
            Return Me
        End Function

        Public Function CopyTo(ByVal DestFolder As Object) As RDOMail
            Dim Twin As OutlookItem = CType(Item.Copy(), OutlookItem)
            Dim Target As Folder = If(TypeOf DestFolder Is RDOFolder, CType(DestFolder, RDOFolder).Folder, CType(DestFolder, Folder))
            If Twin.Parent IsNot Target Then Twin.Move(Target)
            Return New RDOMail(m_RDO, Twin)
        End Function

        Public Sub Delete()
            Item.Delete()
        End Sub

        Public Sub PrintOut()
            Item.PrintOut()
        End Sub

        Public Sub Display()
            Item.Display()
        End Sub
    End Class

    Public Class AddressEntry
        Private Const PR_SMTP_ADDRESS As Integer = &H39FE001F
        Private ReadOnly m_NTAccountName As String
        Friend Sub New(ByVal Name As String, ByVal Address As String, Optional ByVal NTAccountName As String = "")
            Me.Name = Name
            Me.Address = Address
            m_NTAccountName = NTAccountName
        End Sub
        Public Property Name As String
        Public ReadOnly Property Address As String
        ''' <summary>The Windows account of the entry: known for the current user only.</summary>
        Public ReadOnly Property NTAccountName As String
            Get
                Return m_NTAccountName
            End Get
        End Property
        ''' <summary>A MAPI property of the entry: its SMTP address (PR_SMTP_ADDRESS, Unicode or ANSI); Nothing for others.</summary>
        Default Public ReadOnly Property Item(ByVal PropTag As Object) As Object
            Get
                If (CInt(PropTag) And &HFFFF0000) = (PR_SMTP_ADDRESS And &HFFFF0000) Then Return Address
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property SMTPAddress As String
            Get
                Return Address
            End Get
        End Property
        Public ReadOnly Property Type As String
            Get
                ' This is a fixed "SMTP" here, while Redemption returns the entry's actual address
                ' type, such as "EX" for Exchange entries.
                Return "SMTP"
            End Get
        End Property
        ''' <summary>The members of a distribution list: none, as every entry here is a single address.</summary>
        Public ReadOnly Property Members As ComCollection(Of AddressEntry)
            Get
                ' This is always empty in this stub, while Redemption returns the members of a
                ' distribution list entry.
                Return New ComCollection(Of AddressEntry)(New List(Of AddressEntry))
            End Get
        End Property
    End Class

    Public Class RDORecipient
        Friend Sub New(ByVal Source As Recipient)
            AddressEntry = New AddressEntry(Source.Name, Source.Address)
            Type = Source.Type
        End Sub
        Public ReadOnly Property AddressEntry As AddressEntry
        Public Property Name As String
            Get
                Return AddressEntry.Name
            End Get
            Set(ByVal value As String)
                AddressEntry.Name = value
            End Set
        End Property
        Public ReadOnly Property Address As String
            Get
                Return AddressEntry.Address
            End Get
        End Property
        Public ReadOnly Property SMTPAddress As String
            Get
                Return AddressEntry.Address
            End Get
        End Property
        Public ReadOnly Property Type As Integer
    End Class

    Public Class RDORecipients
        Inherits ComCollection(Of RDORecipient)
        Friend Sub New(ByVal Session As RDOSession, ByVal List As List(Of RDORecipient))
            MyBase.New(List)
            Me.Session = Session
        End Sub
        Public ReadOnly Property Session As RDOSession
        ''' <summary>True when every recipient has an e-mail address.</summary>
        Public Function ResolveAll() As Boolean
            ' No address book lookup happens here: a recipient counts as resolved when its address
            ' contains "@", and nothing on the recipients changes. Redemption's ResolveAll
            ' resolves each recipient against the address book.
            Return List.All(Function(r) r.Address.Contains("@"))
        End Function
    End Class

    Public Class RDOAttachment
        Private ReadOnly m_Item As OutlookItem
        Private ReadOnly m_Attachment As Attachment
        Friend Sub New(ByVal Item As OutlookItem, ByVal Attachment As Attachment)
            m_Item = Item
            m_Attachment = Attachment
        End Sub
        Public ReadOnly Property FileName As String
            Get
                Return m_Attachment.FileName
            End Get
        End Property
        Public ReadOnly Property DisplayName As String
            Get
                ' This repeats FileName in this stub, while in Redemption the display name and the
                ' file name of an attachment can differ.
                Return m_Attachment.FileName
            End Get
        End Property
        Public ReadOnly Property Size As Integer
            Get
                Return m_Attachment.Size
            End Get
        End Property
        Public ReadOnly Property Type As rdoAttachmentType
            Get
                ' This is always by value here, so embedded messages are never reported as
                ' olEmbeddedItem, as Redemption would report them.
                Return rdoAttachmentType.olByValue
            End Get
        End Property
        ''' <summary>An inline picture that the HTML body shows (cid:) is hidden from the attachment list.</summary>
        Public ReadOnly Property Hidden As Boolean
            Get
                Return m_Attachment.ContentId <> "" AndAlso m_Item.HTMLBody.IndexOf("cid:" & m_Attachment.ContentId, StringComparison.OrdinalIgnoreCase) >= 0
            End Get
        End Property
        ''' <summary>A MAPI property of the attachment: its method (1, by value) and content id; Nothing for others.</summary>
        Public ReadOnly Property Fields(ByVal PropTag As Object) As Object
            Get
                Select Case CInt(PropTag)
                    ' This is a fixed 1 (by value), matching Type, whatever the attachment really
                    ' is.
                    Case PR_ATTACH_METHOD : Return 1
                    Case PR_ATTACH_CONTENT_ID : Return If(m_Attachment.ContentId = "", Nothing, m_Attachment.ContentId)
                    Case Else : Return Nothing
                End Select
            End Get
        End Property
        Public Sub SaveAsFile(ByVal Path As String)
            m_Attachment.SaveAsFile(Path)
        End Sub
        ''' <summary>The content as text, one character a byte.</summary>
        Public ReadOnly Property AsText As String
            Get
                Return Text.Encoding.GetEncoding(28591).GetString(m_Attachment.Data)
            End Get
        End Property
        Public Sub Delete()
            m_Item.Attachments.List.Remove(m_Attachment)
        End Sub
    End Class

    Public Class RDOAttachments
        Inherits ComCollection(Of RDOAttachment)
        Private ReadOnly m_Item As OutlookItem
        Friend Sub New(ByVal Item As OutlookItem)
            MyBase.New(Item.Attachments.Select(Function(a) New RDOAttachment(Item, a)).ToList())
            m_Item = Item
        End Sub
        Public Overloads Function Add(ByVal Source As Object) As RDOAttachment
            Return New RDOAttachment(m_Item, m_Item.Attachments.Add(Source))
        End Function
    End Class

    ''' <summary>A mail account. The stand-in's one account is a POP3 account delivering to its store.</summary>
    Public Class RDOAccount
        Friend ReadOnly DeliveryStore As Store
        Private ReadOnly m_RDO As RDOSession
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            m_RDO = RDO
            ID = RDO.Session.Accounts.List.IndexOf(Source) + 1
            DeliveryStore = Source.DeliveryStore
            Name = Source.DisplayName
            SMTPAddress = Source.SmtpAddress
            CurrentUser = New AddressEntry(Source.UserName, Source.SmtpAddress, Source.UserName)
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property SMTPAddress As String
        Public ReadOnly Property CurrentUser As AddressEntry
        ''' <summary>The account's number in the profile, from 1.</summary>
        Public ReadOnly Property ID As Integer
        Public Overridable ReadOnly Property AccountType As rdoAccountType
            Get
                ' Every account is reported as POP3 here, and RDOAccounts wraps each one in
                ' RDOPOP3Account, while Redemption gives each account its real type and matching
                ' subclass.
                Return rdoAccountType.atPOP3
            End Get
        End Property
        Public ReadOnly Property AccountTypeStr As String
            Get
                Return AccountType.ToString().Substring(2)
            End Get
        End Property
        Public ReadOnly Property IsExchange As Boolean
            Get
                Return AccountType = rdoAccountType.atExchange
            End Get
        End Property
        Public ReadOnly Property DeliverToStore As RDOStore
            Get
                Return New RDOStore(m_RDO, DeliveryStore)
            End Get
        End Property
        ''' <summary>
        ''' This does nothing in this stub, unlike Redemption, which writes account changes back to
        ''' the profile.
        ''' </summary>
        Public Sub Save()
        End Sub
    End Class

    Public Class RDOPOP3Account
        Inherits RDOAccount
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            MyBase.New(RDO, Source)
        End Sub
    End Class

    ' The other kinds of account, which the code tells apart by AccountType; none exists here.
    Public MustInherit Class RDOIMAPAccount
        Inherits RDOAccount
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            MyBase.New(RDO, Source)
        End Sub
        Public Property EnablePurgeOnSwitch As Boolean
        Public Property MarkForDeletion As Boolean
        Public ReadOnly Property Store As RDOStore
            Get
                Return DeliverToStore
            End Get
        End Property
    End Class

    Public MustInherit Class RDOExchangeAccount
        Inherits RDOAccount
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            MyBase.New(RDO, Source)
        End Sub
        Public ReadOnly Property PrimaryStore As RDOExchangeStore
        Public ReadOnly Property User As AddressEntry
    End Class

    Public MustInherit Class RDOEASAccount
        Inherits RDOAccount
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            MyBase.New(RDO, Source)
        End Sub
        Public ReadOnly Property Email As String
        Public ReadOnly Property OstPath As String
    End Class

    Public MustInherit Class RDOHTTPAccount
        Inherits RDOAccount
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            MyBase.New(RDO, Source)
        End Sub
        Public ReadOnly Property Store As RDOStore
            Get
                Return DeliverToStore
            End Get
        End Property
    End Class

    Public MustInherit Class RDOPSTAccount
        Inherits RDOAccount
        Friend Sub New(ByVal RDO As RDOSession, ByVal Source As Account)
            MyBase.New(RDO, Source)
        End Sub
        Public ReadOnly Property Store As RDOStore
            Get
                Return DeliverToStore
            End Get
        End Property
    End Class

    Public Class RDOAccounts
        Inherits ComCollection(Of RDOAccount)
        Friend Sub New(ByVal RDO As RDOSession)
            ' Each account becomes an RDOPOP3Account, so the type-specific subclasses below are
            ' never built from here.
            MyBase.New(RDO.Session.Accounts.Select(Function(a) CType(New RDOPOP3Account(RDO, a), RDOAccount)).ToList())
        End Sub
        ''' <summary>The accounts of a category in their order: all are mail accounts here.</summary>
        Public Function GetOrder(ByVal Category As rdoAccountCategory) As RDOAccountOrderList
            ' Category is ignored in this stub, and the accounts come back in their profile order.
            Return New RDOAccountOrderList(List)
        End Function
    End Class

    Public Class RDOAccountOrderList
        Inherits ComCollection(Of RDOAccount)
        Friend Sub New(ByVal List As List(Of RDOAccount))
            MyBase.New(List)
        End Sub
    End Class

    <ProgId("M2FRdm.SafeCurrentUser")>
    Public Class SafeCurrentUser
        Public ReadOnly Property Name As String
            Get
                If Application.Running Is Nothing Then Return Environment.UserName
                Return Application.Running.Session.CurrentUser.Name
            End Get
        End Property
        Public ReadOnly Property Address As String
            Get
                If Application.Running Is Nothing Then Return ""
                Return Application.Running.Session.CurrentUser.Address
            End Get
        End Property
    End Class

    ''' <summary>A window's handle: each explorer or inspector window has its own number.</summary>
    <ProgId("M2FRdm.SafeExplorer")>
    Public Class SafeExplorer
        Public Property Item As Object
        Public ReadOnly Property HWnd As Integer
            Get
                If Item Is Nothing Then Return 0
                ' This is not a real window handle: the number comes from the object's identity
                ' hash, masked to be non-negative. It stays the same for one object, but Windows
                ' knows no such window.
                Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Item) And &H7FFFFFFF
            End Get
        End Property
    End Class

    <ProgId("M2FRdm.SafeInspector")>
    Public Class SafeInspector
        Public Property Item As Object
        Public ReadOnly Property HWnd As Integer
            Get
                If Item Is Nothing Then Return 0
                ' This works the same way as SafeExplorer.HWnd, giving an identity-hash number
                ' rather than the inspector's window handle.
                Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Item) And &H7FFFFFFF
            End Get
        End Property
    End Class
End Namespace
