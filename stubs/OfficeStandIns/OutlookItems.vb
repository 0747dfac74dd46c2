' Stand-in for Outlook's items and windows (Microsoft.Office.Interop.Outlook: MailItem, ReportItem,
' MeetingItem, Recipients, Attachments, UserProperties, Explorer, Inspector and their collections),
' part of the Outlook host that can't be had here. Items are interfaces, as in Outlook, so that the
' code's casts between them and other objects compile; the kind of item follows its message class.
' An item lives in a folder of the stand-in's store: Save, Move, Copy, Delete and Send put it in,
' move it or take it out, firing the folders' events. .msg files are read through MsgReader and
' written through MsgKit, .eml files read through MimeKit.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook
    ''' <summary>What mails, reports and meeting items have in common here.</summary>
    Public Interface _OutlookItem
        ReadOnly Property Application As Application
        ReadOnly Property Session As [NameSpace]
        ReadOnly Property [Class] As OlObjectClass
        Property MessageClass As String
        ReadOnly Property EntryID As String
        ReadOnly Property Parent As Object
        Property Subject As String
        Property Body As String
        Property HTMLBody As String
        Property BodyFormat As OlBodyFormat
        Property Importance As OlImportance
        Property UnRead As Boolean
        Property Saved As Boolean
        ReadOnly Property Sent As Boolean
        ReadOnly Property SentOn As Date
        ReadOnly Property ReceivedTime As Date
        ReadOnly Property CreationTime As Date
        ReadOnly Property Size As Integer
        ReadOnly Property SenderName As String
        ReadOnly Property SenderEmailAddress As String
        Property Sender As AddressEntry
        Property SentOnBehalfOfName As String
        ReadOnly Property ReceivedByName As String
        Property [To] As String
        Property CC As String
        Property BCC As String
        ReadOnly Property Recipients As Recipients
        ReadOnly Property Attachments As Attachments
        ReadOnly Property UserProperties As UserProperties
        ReadOnly Property ItemProperties As ItemProperties
        ReadOnly Property PropertyAccessor As PropertyAccessor
        Property SaveSentMessageFolder As MAPIFolder
        Property SendUsingAccount As Account
        ReadOnly Property ConversationTopic As String
        ReadOnly Property ConversationIndex As String
        ReadOnly Property GetInspector As Inspector
        Sub Save()
        Function Move(ByVal DestFldr As MAPIFolder) As Object
        Function Copy() As Object
        Sub Delete()
        Sub PrintOut()
        Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
        Sub Display(Optional ByVal Modal As Object = Nothing)
        Sub Close(ByVal SaveMode As OlInspectorClose)
        Sub Send()
    End Interface

    Public Interface MailItem
        Inherits _OutlookItem
    End Interface

    Public Interface ReportItem
        Inherits _OutlookItem
    End Interface

    Public Interface MeetingItem
        Inherits _OutlookItem
    End Interface

    ''' <summary>The data and the work of an item; MailItemObject, ReportItemObject and
    ''' MeetingItemObject give it the interface of its kind.</summary>
    Public MustInherit Class OutlookItem
        Implements _OutlookItem

        Private ReadOnly m_Session As [NameSpace]
        Private m_Parent As Folder
        Private m_EntryID As String = ""
        Private m_UnRead As Boolean
        Private ReadOnly m_Recipients As Recipients
        Private ReadOnly m_Attachments As Attachments
        Private ReadOnly m_UserProperties As New UserProperties()
        Friend ReadOnly MapiProperties As New Dictionary(Of Integer, Object)

        Protected Sub New(ByVal Session As [NameSpace], ByVal MessageClass As String)
            m_Session = Session
            Me.MessageClass = MessageClass
            m_Recipients = New Recipients(Me)
            m_Attachments = New Attachments(Me)
            CreationTime = Now
        End Sub

        ''' <summary>A new item of the kind that its message class names.</summary>
        Friend Shared Function Create(ByVal Session As [NameSpace], ByVal MessageClass As String) As OutlookItem
            Dim Kind As String = If(MessageClass, "IPM.Note").ToLower()
            If Kind.StartsWith("report.") Then Return New ReportItemObject(Session, MessageClass)
            If Kind.StartsWith("ipm.schedule.meeting") Then Return New MeetingItemObject(Session, MessageClass)
            Return New MailItemObject(Session, If(MessageClass, "IPM.Note"))
        End Function

        Public ReadOnly Property Application As Application Implements _OutlookItem.Application
            Get
                Return m_Session.Application
            End Get
        End Property
        Public ReadOnly Property Session As [NameSpace] Implements _OutlookItem.Session
            Get
                Return m_Session
            End Get
        End Property
        Public ReadOnly Property [Class] As OlObjectClass Implements _OutlookItem.Class
            Get
                Dim Kind As String = MessageClass.ToLower()
                If Kind.StartsWith("report.") Then Return OlObjectClass.olReport
                If Kind.StartsWith("ipm.schedule.meeting") Then Return OlObjectClass.olMeetingRequest
                If Kind.StartsWith("ipm.contact") Then Return OlObjectClass.olContact
                Return OlObjectClass.olMail
            End Get
        End Property
        Public Property MessageClass As String Implements _OutlookItem.MessageClass
        Public ReadOnly Property EntryID As String Implements _OutlookItem.EntryID
            Get
                Return m_EntryID
            End Get
        End Property
        Public ReadOnly Property Parent As Object Implements _OutlookItem.Parent
            Get
                Return m_Parent
            End Get
        End Property
        Public Property Subject As String = "" Implements _OutlookItem.Subject
        Public Property Body As String = "" Implements _OutlookItem.Body
        Public Property HTMLBody As String = "" Implements _OutlookItem.HTMLBody
        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatPlain Implements _OutlookItem.BodyFormat
        Public Property Importance As OlImportance = OlImportance.olImportanceNormal Implements _OutlookItem.Importance
        ''' <summary>Marking a stored item read or unread changes it in its folder at once, as in Outlook.</summary>
        Public Property UnRead As Boolean Implements _OutlookItem.UnRead
            Get
                Return m_UnRead
            End Get
            Set(ByVal value As Boolean)
                If value = m_UnRead Then Return
                m_UnRead = value
                If IsStored Then m_Parent.Changed(Me)
            End Set
        End Property
        Public Property Saved As Boolean Implements _OutlookItem.Saved
        Public Property Sent As Boolean Implements _OutlookItem.Sent
        Public Property SentOn As Date = New Date(4501, 1, 1) Implements _OutlookItem.SentOn
        Public Property ReceivedTime As Date = New Date(4501, 1, 1) Implements _OutlookItem.ReceivedTime
        Public Property CreationTime As Date Implements _OutlookItem.CreationTime
        Public ReadOnly Property Size As Integer Implements _OutlookItem.Size
            Get
                ' Unlike Outlook, whose Size is the item's stored size in bytes, this stub adds
                ' the character counts of Subject, Body and HTMLBody to the attachments' byte
                ' lengths. Other properties, recipients and headers count for nothing, so an empty
                ' item gives 0.
                Return Subject.Length + Body.Length + HTMLBody.Length + m_Attachments.Sum(Function(a) a.Size)
            End Get
        End Property
        Public ReadOnly Property SenderName As String Implements _OutlookItem.SenderName
            Get
                Return If(Sender Is Nothing, "", Sender.Name)
            End Get
        End Property
        Public ReadOnly Property SenderEmailAddress As String Implements _OutlookItem.SenderEmailAddress
            Get
                Return If(Sender Is Nothing, "", Sender.Address)
            End Get
        End Property
        Public Property Sender As AddressEntry Implements _OutlookItem.Sender
        Public Property SentOnBehalfOfName As String = "" Implements _OutlookItem.SentOnBehalfOfName
        Public Property ReceivedByName As String = "" Implements _OutlookItem.ReceivedByName
        Public Property [To] As String Implements _OutlookItem.To
            Get
                Return m_Recipients.Names(OlMailRecipientType.olTo)
            End Get
            Set(ByVal value As String)
                m_Recipients.SetNames(OlMailRecipientType.olTo, value)
            End Set
        End Property
        Public Property CC As String Implements _OutlookItem.CC
            Get
                Return m_Recipients.Names(OlMailRecipientType.olCC)
            End Get
            Set(ByVal value As String)
                m_Recipients.SetNames(OlMailRecipientType.olCC, value)
            End Set
        End Property
        Public Property BCC As String Implements _OutlookItem.BCC
            Get
                Return m_Recipients.Names(OlMailRecipientType.olBCC)
            End Get
            Set(ByVal value As String)
                m_Recipients.SetNames(OlMailRecipientType.olBCC, value)
            End Set
        End Property
        Public ReadOnly Property Recipients As Recipients Implements _OutlookItem.Recipients
            Get
                Return m_Recipients
            End Get
        End Property
        Public ReadOnly Property Attachments As Attachments Implements _OutlookItem.Attachments
            Get
                Return m_Attachments
            End Get
        End Property
        Public ReadOnly Property UserProperties As UserProperties Implements _OutlookItem.UserProperties
            Get
                Return m_UserProperties
            End Get
        End Property
        Public ReadOnly Property ItemProperties As ItemProperties Implements _OutlookItem.ItemProperties
            Get
                Return New ItemProperties(Me)
            End Get
        End Property
        Public ReadOnly Property PropertyAccessor As PropertyAccessor Implements _OutlookItem.PropertyAccessor
            Get
                Return New PropertyAccessor(MapiProperties)
            End Get
        End Property
        Public Property SaveSentMessageFolder As MAPIFolder Implements _OutlookItem.SaveSentMessageFolder
        Public Property SendUsingAccount As Account Implements _OutlookItem.SendUsingAccount
        Public ReadOnly Property ConversationTopic As String Implements _OutlookItem.ConversationTopic
            Get
                Return System.Text.RegularExpressions.Regex.Replace(Subject, "^\s*(\w{1,3}:\s*)+", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            End Get
        End Property
        Public Property ConversationIndex As String = "" Implements _OutlookItem.ConversationIndex
        ''' <summary>The open window of this item, opened when there is none.</summary>
        Public ReadOnly Property GetInspector As Inspector Implements _OutlookItem.GetInspector
            Get
                Return Application.Inspectors.Open(Me)
            End Get
        End Property

        Friend ReadOnly Property IsStored As Boolean
            Get
                Return m_Parent IsNot Nothing AndAlso m_Parent.Stored.Contains(Me)
            End Get
        End Property

        Friend Sub SetParent(ByVal Folder As Folder)
            m_Parent = Folder
        End Sub

        ''' <summary>Stores the item in its folder (Drafts for a new one): ItemAdd the first time, ItemChange after.</summary>
        Public Sub Save() Implements _OutlookItem.Save
            If m_Parent Is Nothing Then m_Parent = CType(m_Session.GetDefaultFolder(OlDefaultFolders.olFolderDrafts), Folder)
            Saved = True
            If IsStored Then
                m_Parent.Changed(Me)
            Else
                If m_EntryID = "" Then m_EntryID = NewEntryID()
                m_Parent.Keep(Me)
            End If
        End Sub

        Public Function Move(ByVal DestFldr As MAPIFolder) As Object Implements _OutlookItem.Move
            If m_EntryID = "" Then m_EntryID = NewEntryID()
            If m_Parent IsNot Nothing Then m_Parent.Take(Me)
            CType(DestFldr, Folder).Keep(Me)
            Saved = True
            Return Me
        End Function

        ''' <summary>A copy of the item, stored in the same folder.</summary>
        Public Function Copy() As Object Implements _OutlookItem.Copy
            Dim Twin As OutlookItem = Create(m_Session, MessageClass)
            Twin.CopyFrom(Me)
            Twin.m_EntryID = NewEntryID()
            Twin.Saved = True
            If m_Parent IsNot Nothing Then m_Parent.Keep(Twin)
            Return Twin
        End Function

        ''' <summary>Moves the item to Deleted Items; there it is removed for good.</summary>
        Public Sub Delete() Implements _OutlookItem.Delete
            Dim Bin As Folder = CType(m_Session.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems), Folder)
            If m_Parent Is Bin OrElse Not IsStored Then
                If m_Parent IsNot Nothing Then m_Parent.Take(Me)
                m_Parent = Nothing
            Else
                Move(Bin)
            End If
        End Sub

        ''' <summary>There is no printer here: the item is printed as text to the standard output.</summary>
        Public Sub PrintOut() Implements _OutlookItem.PrintOut
            Console.WriteLine("From: " & SenderName & vbCrLf & "To: " & [To] & vbCrLf & "Subject: " & Subject & vbCrLf & vbCrLf & Body)
        End Sub

        ''' <summary>Writes the item as a .msg file (olMSG / olMSGUnicode, through MsgKit), text, or HTML.</summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing) Implements _OutlookItem.SaveAs
            ' Only olTXT and olHTML are told apart, and they write the bare Body or HTMLBody.
            ' Every other type falls to the .msg writer here, unlike Outlook, which writes RTF,
            ' MHTML, template and other formats for their own types.
            Select Case CInt(If(Type, OlSaveAsType.olMSG))
                Case OlSaveAsType.olTXT
                    File.WriteAllText(Path, Body)
                Case OlSaveAsType.olHTML
                    File.WriteAllText(Path, HTMLBody)
                Case Else
                    MsgFiles.Write(Me, Path)
            End Select
        End Sub

        ''' <summary>
        ''' Modal is ignored: the window is only registered and NewInspector raised, and the call
        ''' returns at once. Outlook's Display with Modal True would not return until the window
        ''' closes.
        ''' </summary>
        Public Sub Display(Optional ByVal Modal As Object = Nothing) Implements _OutlookItem.Display
            Application.Inspectors.Open(Me)
        End Sub

        Public Sub Close(ByVal SaveMode As OlInspectorClose) Implements _OutlookItem.Close
            Dim Window As InspectorWindow = Application.Inspectors.Find(Me)
            If Window IsNot Nothing Then
                Window.Close(SaveMode)
            ElseIf SaveMode = OlInspectorClose.olSave Then
                Save()
            End If
        End Sub

        ''' <summary>Sends the mail: ItemSend first (a handler may cancel), then the mail goes to its
        ''' SaveSentMessageFolder, else to Sent Items, and its window closes.</summary>
        Public Sub Send() Implements _OutlookItem.Send
            ' There is no Outbox or transport here: a send that is not cancelled is stamped,
            ' closed and moved to its sent folder at once. ReceivedTime takes the same time as
            ' SentOn, and the object stays usable afterwards.
            If Application.RaiseItemSend(Me) Then Return
            Sent = True
            SentOn = Now
            ReceivedTime = SentOn
            If Sender Is Nothing Then Sender = m_Session.CurrentUser.AddressEntry
            Dim Window As InspectorWindow = Application.Inspectors.Find(Me)
            If Window IsNot Nothing Then Window.Close(OlInspectorClose.olDiscard)
            Move(If(SaveSentMessageFolder, m_Session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail)))
        End Sub

        Friend Sub CopyFrom(ByVal Source As OutlookItem)
            Subject = Source.Subject : Body = Source.Body : HTMLBody = Source.HTMLBody
            BodyFormat = Source.BodyFormat : Importance = Source.Importance
            Sent = Source.Sent : SentOn = Source.SentOn : ReceivedTime = Source.ReceivedTime
            Sender = Source.Sender : SentOnBehalfOfName = Source.SentOnBehalfOfName
            ReceivedByName = Source.ReceivedByName : ConversationIndex = Source.ConversationIndex
            m_UnRead = Source.m_UnRead
            For Each R As Recipient In Source.Recipients
                m_Recipients.Add(R.Name, R.Address, CType(R.Type, OlMailRecipientType))
            Next
            For Each A As Attachment In Source.Attachments
                m_Attachments.AddData(A.FileName, A.Data, A.ContentId)
            Next
            For Each P As UserProperty In Source.UserProperties
                m_UserProperties.Add(P.Name, P.Type).Value = P.Value
            Next
            For Each Pair As KeyValuePair(Of Integer, Object) In Source.MapiProperties
                MapiProperties(Pair.Key) = Pair.Value
            Next
        End Sub

        Private Shared Function NewEntryID() As String
            Return "00000000" & Guid.NewGuid().ToString("N").ToUpper()
        End Function
    End Class

    Public Class MailItemObject
        Inherits OutlookItem
        Implements MailItem
        Friend Sub New(ByVal Session As [NameSpace], Optional ByVal MessageClass As String = "IPM.Note")
            MyBase.New(Session, MessageClass)
        End Sub
    End Class

    Public Class ReportItemObject
        Inherits OutlookItem
        Implements ReportItem
        Friend Sub New(ByVal Session As [NameSpace], ByVal MessageClass As String)
            MyBase.New(Session, MessageClass)
        End Sub
    End Class

    Public Class MeetingItemObject
        Inherits OutlookItem
        Implements MeetingItem
        Friend Sub New(ByVal Session As [NameSpace], ByVal MessageClass As String)
            MyBase.New(Session, MessageClass)
        End Sub
    End Class

    ''' <summary>An address; the Redemption stand-in's AddressEntry gives its members.</summary>
    Public Class AddressEntry
        Inherits Redemption.AddressEntry
        Friend Sub New(ByVal Name As String, ByVal Address As String, Optional ByVal NTAccountName As String = "")
            MyBase.New(Name, Address, NTAccountName)
        End Sub
        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                ' Each call gives a fresh, empty dictionary, unlike Outlook, which reads the
                ' entry's own properties. So GetProperty on this accessor always throws a
                ' COMException, and whatever SetProperty stores is lost with the accessor.
                Return New PropertyAccessor(New Dictionary(Of Integer, Object))
            End Get
        End Property
    End Class

    Public Class Recipient
        Friend Sub New(ByVal Name As String, ByVal Address As String, ByVal Type As OlMailRecipientType, Optional ByVal NTAccountName As String = "")
            AddressEntry = New AddressEntry(If(Name = "", Address, Name), Address, NTAccountName)
            Me.Type = Type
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
        Public Property Type As Integer
        Public ReadOnly Property Resolved As Boolean
            Get
                ' Resolution here is only a test for "@" in the address, with no address-book
                ' lookup as Outlook does. For example, "someone@host" resolves, while a bare
                ' display name never does, whatever the directory holds.
                Return Address.Contains("@")
            End Get
        End Property
        Public Function Resolve() As Boolean
            Return Resolved
        End Function
    End Class

    Public Class Recipients
        Inherits ComCollection(Of Recipient)
        Friend Sub New(ByVal Owner As OutlookItem)
            MyBase.New(New List(Of Recipient))
        End Sub
        ''' <summary>Adds a recipient given as "Name &lt;address&gt;" or as an address.</summary>
        Public Overloads Function Add(ByVal Name As String) As Recipient
            Dim Parsed As MimeKit.MailboxAddress = Nothing
            If MimeKit.MailboxAddress.TryParse(Name, Parsed) Then Return Add(Parsed.Name, Parsed.Address, OlMailRecipientType.olTo)
            Return Add(Name, Name, OlMailRecipientType.olTo)
        End Function
        Friend Overloads Function Add(ByVal Name As String, ByVal Address As String, ByVal Type As OlMailRecipientType) As Recipient
            Dim R As New Recipient(Name, Address, Type)
            List.Add(R)
            Return R
        End Function
        Public Sub Remove(ByVal Index As Integer)
            List.RemoveAt(Index - 1)
        End Sub
        Public Function ResolveAll() As Boolean
            Return List.All(Function(r) r.Resolved)
        End Function
        Friend Function Names(ByVal Type As OlMailRecipientType) As String
            Return String.Join("; ", List.Where(Function(r) r.Type = Type).Select(Function(r) r.Name))
        End Function
        Friend Sub SetNames(ByVal Type As OlMailRecipientType, ByVal Value As String)
            List.RemoveAll(Function(r) r.Type = Type)
            For Each Part As String In If(Value, "").Split(";"c).Select(Function(p) p.Trim()).Where(Function(p) p <> "")
                Add(Part).Type = Type
            Next
        End Sub
    End Class

    Public Class Attachment
        Friend Sub New(ByVal FileName As String, ByVal Data() As Byte, ByVal ContentId As String)
            Me.FileName = FileName
            Me.Data = Data
            Me.ContentId = If(ContentId, "")
        End Sub
        Public ReadOnly Property FileName As String
        Public ReadOnly Property DisplayName As String
            Get
                Return FileName
            End Get
        End Property
        Friend ReadOnly Property Data As Byte()
        Friend ReadOnly Property ContentId As String
        Public ReadOnly Property Size As Integer
            Get
                Return Data.Length
            End Get
        End Property
        ''' <summary>1: a file attached by value.</summary>
        Public ReadOnly Property Type As Integer
            Get
                Return 1
            End Get
        End Property
        Public Sub SaveAsFile(ByVal Path As String)
            File.WriteAllBytes(Path, Data)
        End Sub
    End Class

    Public Class Attachments
        Inherits ComCollection(Of Attachment)
        Friend Sub New(ByVal Owner As OutlookItem)
            MyBase.New(New List(Of Attachment))
        End Sub
        ''' <summary>Attaches a file (its path) by value.</summary>
        Public Overloads Function Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing) As Attachment
            ' Only a file path is accepted as Source, since it goes through CStr and is read from
            ' disk; Type and Position are ignored. Outlook also accepts an Outlook item as Source
            ' and attaches it as an embedded item.
            Dim SourcePath As String = CStr(Source)
            Dim Name As String = If(DisplayName Is Nothing, Path.GetFileName(SourcePath), CStr(DisplayName))
            Return AddData(Name, File.ReadAllBytes(SourcePath), "")
        End Function
        Friend Function AddData(ByVal Name As String, ByVal Data() As Byte, ByVal ContentId As String) As Attachment
            Dim A As New Attachment(Name, Data, ContentId)
            List.Add(A)
            Return A
        End Function
        Public Sub Remove(ByVal Index As Integer)
            List.RemoveAt(Index - 1)
        End Sub
    End Class

    Public Class UserProperty
        Private ReadOnly m_Owner As UserProperties
        Friend Sub New(ByVal Owner As UserProperties, ByVal Name As String, ByVal Type As OlUserPropertyType)
            m_Owner = Owner
            Me.Name = Name
            Me.Type = Type
            Select Case Type
                Case OlUserPropertyType.olNumber : Value = 0
                Case OlUserPropertyType.olDateTime : Value = New Date(4501, 1, 1)
                Case OlUserPropertyType.olYesNo : Value = False
                Case Else : Value = ""
            End Select
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As OlUserPropertyType
        Public Property Value As Object
        Public Sub Delete()
            m_Owner.List.Remove(Me)
        End Sub
    End Class

    Public Class UserProperties
        Inherits ComCollection(Of UserProperty)
        Friend Sub New()
            MyBase.New(New List(Of UserProperty))
        End Sub
        ''' <summary>The property by number (1-based) or by name; Nothing for a name that isn't there.</summary>
        Default Public Shadows ReadOnly Property Item(ByVal Index As Object) As UserProperty
            Get
                If TypeOf Index Is String Then Return Find(CStr(Index))
                Return List(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>
        ''' Custom is ignored: the lookup is always a case-insensitive search of this item's own
        ''' properties by name.
        ''' </summary>
        Public Function Find(ByVal Name As String, Optional ByVal Custom As Object = Nothing) As UserProperty
            Return List.FirstOrDefault(Function(p) String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        ''' <summary>
        ''' AddToFolderFields and DisplayFormat are ignored, so no folder field is created and no
        ''' format is kept. An existing name of any type is returned as it is, without checking that
        ''' its type matches.
        ''' </summary>
        Public Overloads Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Object = Nothing, Optional ByVal DisplayFormat As Object = Nothing) As UserProperty
            Dim Existing As UserProperty = Find(Name)
            If Existing IsNot Nothing Then Return Existing
            Dim P As New UserProperty(Me, Name, Type)
            List.Add(P)
            Return P
        End Function
        Public Sub Remove(ByVal Index As Integer)
            List.RemoveAt(Index - 1)
        End Sub
    End Class

    ''' <summary>An item's built-in and user properties by name.</summary>
    Public Class ItemProperties
        Private ReadOnly m_Item As OutlookItem
        Friend Sub New(ByVal Item As OutlookItem)
            m_Item = Item
        End Sub
        Default Public ReadOnly Property Item(ByVal Name As Object) As ItemProperty
            Get
                Dim UserProp As UserProperty = m_Item.UserProperties.Find(CStr(Name))
                If UserProp IsNot Nothing Then Return New ItemProperty(UserProp.Name, UserProp.Value)
                Return New ItemProperty(CStr(Name), CallByName(m_Item, CStr(Name), CallType.Get))
            End Get
        End Property
    End Class

    Public Class ItemProperty
        Friend Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Name = Name
            Me.Value = Value
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object
    End Class

    ''' <summary>MAPI properties by their schema name ("http://schemas.microsoft.com/mapi/proptag/0x1035001F").</summary>
    Public Class PropertyAccessor
        Private ReadOnly m_Properties As Dictionary(Of Integer, Object)
        Friend Sub New(ByVal Properties As Dictionary(Of Integer, Object))
            m_Properties = Properties
        End Sub
        Public Function GetProperty(ByVal SchemaName As String) As Object
            Dim Value As Object = Nothing
            ' The value is keyed only by the four hex digits after the last "0x", so the type half
            ' of a proptag name plays no part. Two names that differ only in type share one slot.
            ' Outlook's named-property schema forms (mapi/id, mapi/string) are not handled as
            ' Outlook handles them.
            If m_Properties.TryGetValue(PropertyId(SchemaName), Value) Then Return Value
            Throw New COMException("The property """ & SchemaName & """ is unknown or cannot be found.")
        End Function
        Public Sub SetProperty(ByVal SchemaName As String, ByVal Value As Object)
            m_Properties(PropertyId(SchemaName)) = Value
        End Sub
        Public Function BinaryToString(ByVal Value As Object) As String
            Return BitConverter.ToString(CType(Value, Byte())).Replace("-", "")
        End Function
        Private Shared Function PropertyId(ByVal SchemaName As String) As Integer
            Dim Hex As String = SchemaName.Substring(SchemaName.LastIndexOf("0x", StringComparison.OrdinalIgnoreCase) + 2)
            Return Convert.ToInt32(Hex.Substring(0, 4), 16)
        End Function
    End Class

    ''' <summary>The items selected in an explorer when it was asked: it stays as it is when the selection or the folder changes.</summary>
    Public Class Selection
        Inherits ComCollection(Of Object)
        Friend Sub New(ByVal Items As List(Of Object))
            MyBase.New(New List(Of Object)(Items))
        End Sub
    End Class

    Public Delegate Sub ExplorerEvents_10_ActivateEventHandler()
    Public Delegate Sub ExplorerEvents_10_CloseEventHandler()
    Public Delegate Sub ExplorerEvents_10_SelectionChangeEventHandler()
    Public Delegate Sub InspectorEvents_10_ActivateEventHandler()

    Public Interface ExplorerEvents_10_Event
        Event Activate As ExplorerEvents_10_ActivateEventHandler
        Event Close As ExplorerEvents_10_CloseEventHandler
        Event SelectionChange As ExplorerEvents_10_SelectionChangeEventHandler
    End Interface

    ''' <summary>A main window. Its Close method is on the window object (late bound), as the event takes the name.</summary>
    Public Interface Explorer
        Inherits ExplorerEvents_10_Event
        ReadOnly Property Application As Application
        ReadOnly Property Selection As Selection
        Property CurrentFolder As MAPIFolder
        ReadOnly Property Caption As String
        Property Left As Integer
        Property Top As Integer
        Property Width As Integer
        Property Height As Integer
        ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
        ReadOnly Property CurrentView As Object
    End Interface

    Public Class ExplorerWindow
        Implements Explorer
        Private ReadOnly m_Application As Application
        Private ReadOnly m_Selection As New List(Of Object)
        Private ReadOnly m_CommandBars As New Microsoft.Office.Core.CommandBars()
        Private m_CurrentFolder As MAPIFolder
        Public Event Activate As ExplorerEvents_10_ActivateEventHandler Implements ExplorerEvents_10_Event.Activate
        Public Event Closing As ExplorerEvents_10_CloseEventHandler Implements ExplorerEvents_10_Event.Close
        Public Event SelectionChange As ExplorerEvents_10_SelectionChangeEventHandler Implements ExplorerEvents_10_Event.SelectionChange

        Friend Sub New(ByVal App As Application, ByVal Folder As MAPIFolder)
            m_Application = App
            m_CurrentFolder = Folder
        End Sub
        Public ReadOnly Property Application As Application Implements Explorer.Application
            Get
                Return m_Application
            End Get
        End Property
        Public ReadOnly Property Selection As Selection Implements Explorer.Selection
            Get
                Return New Selection(m_Selection)
            End Get
        End Property
        Public Property CurrentFolder As MAPIFolder Implements Explorer.CurrentFolder
            Get
                Return m_CurrentFolder
            End Get
            Set(ByVal value As MAPIFolder)
                m_CurrentFolder = value
                ' Switching folders here only clears the selection and raises SelectionChange.
                ' Outlook's BeforeFolderSwitch and FolderSwitch events do not exist on this stub,
                ' so handlers of those never run.
                ClearSelection()
            End Set
        End Property
        Public ReadOnly Property Caption As String Implements Explorer.Caption
            Get
                Return If(m_CurrentFolder Is Nothing, "", m_CurrentFolder.Name & " - ") & "Outlook"
            End Get
        End Property
        Public Property Left As Integer Implements Explorer.Left
        Public Property Top As Integer Implements Explorer.Top
        Public Property Width As Integer = 1024 Implements Explorer.Width
        Public Property Height As Integer = 768 Implements Explorer.Height
        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars Implements Explorer.CommandBars
            Get
                Return m_CommandBars
            End Get
        End Property
        Public ReadOnly Property CurrentView As Object Implements Explorer.CurrentView
            Get
                Return If(m_CurrentFolder Is Nothing, Nothing, m_CurrentFolder.CurrentView)
            End Get
        End Property
        ''' <summary>Selects an item of the current folder, as a click in the list does.</summary>
        Public Sub AddToSelection(ByVal Item As Object)
            m_Selection.Add(Item)
            RaiseEvent SelectionChange()
        End Sub
        Public Sub ClearSelection()
            m_Selection.Clear()
            RaiseEvent SelectionChange()
        End Sub
        Public Sub RaiseActivate()
            RaiseEvent Activate()
        End Sub
        Public Sub Close()
            m_Application.Explorers.List.Remove(Me)
            RaiseEvent Closing()
        End Sub
    End Class

    Public Class Explorers
        Inherits ComCollection(Of Explorer)
        Private ReadOnly m_Application As Application
        Public Event NewExplorer As ExplorersEvents_NewExplorerEventHandler
        Friend Sub New(ByVal App As Application)
            MyBase.New(New List(Of Explorer))
            m_Application = App
        End Sub
        ''' <summary>The explorer by number (1-based).</summary>
        Default Public Shadows ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
        ''' <summary>Opens a main window on a folder: NewExplorer.</summary>
        Public Overloads Function Add(ByVal Folder As Object, Optional ByVal DisplayMode As Object = Nothing) As Explorer
            ' DisplayMode is ignored, and the window is listed and announced at once, with nothing
            ' for it to be shown on.
            Dim Window As New ExplorerWindow(m_Application, CType(Folder, MAPIFolder))
            List.Add(Window)
            RaiseEvent NewExplorer(Window)
            Return Window
        End Function
    End Class

    Public Interface InspectorEvents_10_Event
        Event Activate As InspectorEvents_10_ActivateEventHandler
        Event Close As InspectorEvents_10_CloseEventHandler
    End Interface

    ''' <summary>An item's window. Its Close method is on the window object (late bound), as the event takes the name.</summary>
    Public Interface Inspector
        Inherits InspectorEvents_10_Event
        ReadOnly Property Application As Application
        ReadOnly Property CurrentItem As Object
        ReadOnly Property Caption As String
        Function IsWordMail() As Boolean
        Property Left As Integer
        Property Top As Integer
        Property Width As Integer
        Property Height As Integer
        ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
    End Interface

    Public Class InspectorWindow
        Implements Inspector
        Private ReadOnly m_Application As Application
        Private ReadOnly m_Item As OutlookItem
        Private ReadOnly m_CommandBars As New Microsoft.Office.Core.CommandBars()
        Public Event Activate As InspectorEvents_10_ActivateEventHandler Implements InspectorEvents_10_Event.Activate
        Public Event Closing As InspectorEvents_10_CloseEventHandler Implements InspectorEvents_10_Event.Close

        Friend Sub New(ByVal App As Application, ByVal Item As OutlookItem)
            m_Application = App
            m_Item = Item
        End Sub
        Public ReadOnly Property Application As Application Implements Inspector.Application
            Get
                Return m_Application
            End Get
        End Property
        Public ReadOnly Property CurrentItem As Object Implements Inspector.CurrentItem
            Get
                Return m_Item
            End Get
        End Property
        Public ReadOnly Property Caption As String Implements Inspector.Caption
            Get
                Return If(m_Item.Subject = "", "Untitled", m_Item.Subject) & " - Message"
            End Get
        End Property
        Public Function IsWordMail() As Boolean Implements Inspector.IsWordMail
            ' This always gives False, unlike current Outlook, where Word is the mail editor and a
            ' mail window reports True.
            Return False
        End Function
        Public Property Left As Integer Implements Inspector.Left
        Public Property Top As Integer Implements Inspector.Top
        Public Property Width As Integer = 800 Implements Inspector.Width
        Public Property Height As Integer = 600 Implements Inspector.Height
        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars Implements Inspector.CommandBars
            Get
                Return m_CommandBars
            End Get
        End Property
        Public Sub RaiseActivate()
            RaiseEvent Activate()
        End Sub
        ''' <summary>Closes the window (saving the item with olSave): Close.</summary>
        Public Sub Close(ByVal SaveMode As OlInspectorClose)
            If SaveMode = OlInspectorClose.olSave Then m_Item.Save()
            m_Application.Inspectors.List.Remove(Me)
            RaiseEvent Closing()
        End Sub
    End Class

    Public Class Inspectors
        Inherits ComCollection(Of Inspector)
        Private ReadOnly m_Application As Application
        Public Event NewInspector As InspectorsEvents_NewInspectorEventHandler
        Friend Sub New(ByVal App As Application)
            MyBase.New(New List(Of Inspector))
            m_Application = App
        End Sub
        ''' <summary>The inspector by number (1-based).</summary>
        Default Public Shadows ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Public Overloads Function Add(ByVal Item As Object) As Inspector
            Return Open(CType(Item, OutlookItem))
        End Function
        ''' <summary>The item's window; a new one raises NewInspector.</summary>
        Friend Function Open(ByVal Item As OutlookItem) As InspectorWindow
            Dim Window As InspectorWindow = Find(Item)
            If Window IsNot Nothing Then Return Window
            Window = New InspectorWindow(m_Application, Item)
            List.Add(Window)
            RaiseEvent NewInspector(Window)
            Return Window
        End Function
        Friend Function Find(ByVal Item As OutlookItem) As InspectorWindow
            Return List.OfType(Of InspectorWindow)().FirstOrDefault(Function(w) w.CurrentItem Is Item)
        End Function
    End Class
End Namespace
