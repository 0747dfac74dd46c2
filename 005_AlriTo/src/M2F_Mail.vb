' Wraps a single Outlook item, which may be an email, a delivery report or a meeting message,
' either held in an Outlook store or loaded from a .msg file. It keeps two views of that item side
' by side: a Redemption RDOMail in m_RDOItem, and a typed Outlook object chosen by
' m_CurrentObjectType. One of the two Make overloads must run first, because it obtains the RDO
' object, calls FillProps to cache IDs, sender, recipients, received time and subject, and then
' sets the object type and the matching Outlook field. Most later members branch on that type,
' read the typed Outlook object when there is one and otherwise fall back to m_RDOItem, logging
' failures and returning an empty or default value. Many properties only carry option and path
' values for callers, while CopyToTempStore, SaveAs, Move and Delete act on the item itself, and
' Dispose or KillAllObjects release the COM references at the end.
Imports Microsoft.Office.Interop
Imports M2F.Saving
Imports System.Runtime.InteropServices

Public Class M2F_Mail
    Implements IDisposable
    Implements ICloneable

    ''' <summary>
    ''' The Redemption view of the item that saving, recipient lookup, bodies and IDs are read from.
    ''' Make sets it. CopyToTempStore can replace it with the copy placed in the temp store folder,
    ''' after which every member that reads it works on that copy rather than on the source message.
    ''' </summary>
    Private m_RDOItem As Redemption.RDOMail = Nothing
    ''' <summary>
    ''' Set only by Make(Object) for an item that is stored and not new. It is a separate RDO
    ''' wrapper fetched from the same Outlook object, and it keeps pointing at the source even after
    ''' CopyToTempStore swaps m_RDOItem.
    ''' </summary>
    Private m_RDOItemOriginal As Redemption.RDOMail = Nothing

    ''' <summary>
    ''' Typed Outlook view used when the current type is OutlookEmail. Make fills it directly or by
    ''' re-fetching the item by EntryID. OLMail, UserProperties and AddUserProperty fill it lazily
    ''' when it is still Nothing, so it can stay Nothing for an item known only through RDO.
    ''' </summary>
    Private WithEvents olOutlookMailItem As Outlook.MailItem
    ''' <summary>
    ''' Report and meeting counterparts of olOutlookMailItem, filled the same ways. They are
    ''' normally read only when m_CurrentObjectType names their kind. Sent, SaveSentMessageFolder,
    ''' Conversation_Index and Conversation_Topic test them regardless of the type.
    ''' </summary>
    Private olOutlookReportItem As Outlook.ReportItem
    Private olOutlookMeetingItem As Outlook.MeetingItem

    ''' <summary>
    ''' The object passed to Make(Object). R_FolderPath reads its parent folder first, so the
    ''' reported folder stays the source folder even when m_RDOItem has become a temp-store copy.
    ''' </summary>
    Private olOriginalItem As Object = Nothing

    Private m_ErrorMsg As String = ""
    ''' <summary>
    ''' Cached direction of the item; Unknown means not yet determined. MailStatus computes and
    ''' stores it on first read, SetMailStatus overwrites it, and MySenderAddress sets it to
    ''' Outgoing when called with IsOutgoing. PrintOLMail, MySender and MySenderAddress read this
    ''' field directly, so they see Unknown until one of those has run.
    ''' </summary>
    Private m_M2F_MailStatus As M2F_MailStatus = M2F_MailStatus.Unknown

    ''' <summary>
    ''' Chooses which typed Outlook field the members use. Make sets it from IsEmail, IsReport or
    ''' IsMeetingItem. When none of these match it keeps its old value, which is Unknown on a fresh
    ''' instance, and most members then return empty or default values.
    ''' </summary>
    Private m_CurrentObjectType As ObjectType = ObjectType.Unknown
    Private m_NewMail As Boolean = False
    Private m_ItemSending As Boolean = False

    Private m_FormTitle As String = ""

    ''' <summary>
    ''' From here through m_RootPrevious the fields are option and path values that callers set and
    ''' read back through the same-named properties. This class does not read or change them itself.
    ''' </summary>
    Private m_OneMail As Boolean = False
    Private m_UseSimpleSave As Boolean = False
    Private m_UseEasy As Boolean = False
    Private m_UseFSDlg As Boolean = False
    Private m_TitleDeleteSubdir As String
    Private m_TitleDeleteText As String

    Private m_UseDirectory1 As Boolean
    Private m_UseDirectory2 As Boolean
    Private m_UseDirectory3 As Boolean

    Private m_InitRadio As Integer = 0
    Private m_DefaultDirectory1 As String
    Private m_DefaultDirectory2 As String
    Private m_DefaultDirectory3 As String
    Private m_RootDirectory1 As String
    Private m_RootDirectory2 As String
    Private m_RootDirectory3 As String
    Private m_MidDirectory1 As String
    Private m_MidDirectory2 As String
    Private m_Sub1Directory1 As String
    Private m_Sub1Directory2 As String
    Private m_Sub2Directory1 As String
    Private m_Sub2Directory2 As String
    Private m_DefaultFavDirectory As String
    Private m_FavoritesDirectory As String
    Private m_RootPrevious As String
    Private m_FileRef As String
    Private m_CentralDBRef As String
    ''' <summary>
    ''' Read by Reference: when PublicValues.pSplitDB is on and this is empty, Reference returns an
    ''' empty reference without touching the user properties.
    ''' </summary>
    Private m_CentralDB As String
    Private m_ProjectDir As String
    Private m_DirProject As Boolean = False
    ''' <summary>
    ''' Folder of the message. Make(FullName) sets it to the .msg path without its file name; other
    ''' callers set it through FilePath.
    ''' </summary>
    Private m_FilePath As String = ""
    Private m_FileTitle As String = ""

    Private m_ChangeName As Boolean = False

    Private m_MySender As String = ""
    Private m_MySenderName As String = ""
    Private m_MySenderAddress As String = ""


#Region "Recipient Properties"

    ''' <summary>
    ''' Recipient cache returned by MyRecipients. FillProps appends raw recipient addresses to it
    ''' without a format check and without clearing it first, AddRecipients appends one more, and
    ''' the setter replaces it. MyRecipients hands out this same list instance, so a caller that
    ''' modifies the result modifies the cache.
    ''' </summary>
    Private m_MyRecipients As New List(Of String)

    ''' <summary>
    ''' Set by FillProps from the RDO item's ReceivedTime, whatever the item's direction.
    ''' </summary>
    Private m_MyDateTime As DateTime
    ''' <summary>
    ''' Filled by FillAttachments, which appends on each call. The setter turns Nothing into an
    ''' empty list, so the field is not Nothing after a set.
    ''' </summary>
    Private m_MyAttachments As New List(Of M2F_Attachment)

    Private m_SaveMailAtts As Boolean
    Private m_AttMailPath As String = ""
    Private m_AttParentPath As String = ""

    Private m_EntryID As String = ""

    Private m_FolderID As String = ""
    Private m_StoreIDViaFolder As String = ""
    ''' <summary>
    ''' Only stored and logged by ItemDefaultSaveSentMessageFolder; the SaveSentMessageFolder getter
    ''' and setter work on the item objects instead.
    ''' </summary>
    Private m_DefaultSaveSentMessageFolder As Outlook.MAPIFolder = Nothing

    Private m_NewName As String = ""

    Private m_AttsDiffPath As Boolean = False
    Private m_AttsDiffSaveMail As Boolean = False
    Private m_AttsDiffSaveParent As Boolean = False
    Private m_AttsDiffPathMail As String = ""
    Private m_AttsDiffPathParent As String = ""
    Private m_NameMailNew As String = ""
    Private m_NameParentNew As String = ""

    Private m_RemoveFromOL As Boolean = False
    Private m_RemoveAtts As Boolean = False

    Private m_IMAPStoreID As String = ""
    Private m_IMAPEntryID As String = ""
    Private m_ItemRemove As Outlook.MailItem = Nothing

    Private m_SaveAsMsgMail As Boolean = True
    Private m_SaveAsMsgParent As Boolean = True
    Private m_PrintMail As Boolean = False
    Private m_IsDemo As Boolean = True
    Private m_IsEasy As Boolean = True
    Private m_IsFull As Boolean = False

    Private m_SaveAttsMail As Boolean = False
    Private m_SaveAttsParent As Boolean = False

    Private m_ShowReFw As Boolean = False
    Private m_ShowAtts As Boolean = False
    Private m_MySubject As String = ""
    Private m_SaveAsXml As Boolean = False
    Private m_IsMsgFile As Boolean = False

    Private m_IsNewItem As Boolean = False

    Private m_Settings As SaveInfo_Settings
    Private m_FileName As FileName_Data = Nothing

    ''' <summary>
    ''' Both are set from outside through write-only properties and only compared by SameBody.
    ''' </summary>
    Private m_OriginalBody As String = ""
    Private m_LatestBody As String = ""
    ''' <summary>
    ''' HTMLBody and Body clear and refill these on every read, so no value survives from one read
    ''' to the next for callers to rely on.
    ''' </summary>
    Private m_HTMLBody As String = ""
    Private m_Body As String = ""

    ''' <summary>
    ''' Make resets this to Unknown. Save reads it only to choose which log line its DontSaveMail
    ''' branch writes.
    ''' </summary>
    Private m_AccountType As AccountType = AccountType.Unknown
    Private m_CurrentAccount As String = ""
    Private m_OriginalConversationIndex As String = ""
    Private m_OriginalConversationTopic As String = ""
    ''' <summary>
    ''' -1 marks the save type as not yet resolved. SaveAs resolves it once from the registry or
    ''' falls back to olMSGUnicode, and later calls skip that lookup.
    ''' </summary>
    Private m_SaveAsType As Redemption.rdoSaveAsType = CType(-1, Redemption.rdoSaveAsType)
    ''' <summary>
    ''' Entry and store IDs of the RDO item as cached by FillProps. Make uses them to re-fetch the
    ''' typed Outlook item. OLMail, OLReport and OLMeeting refresh them from the live m_RDOItem when
    ''' they have to resolve a typed object.
    ''' </summary>
    Private m_RDOItem_EntryID As String = ""
    Private m_RDOItem_StoreID As String = ""
    ''' <summary>
    ''' Store ID of the item's parent folder at Make time, or an empty string for a .msg-file item.
    ''' </summary>
    Private m_OriginalStoreID As String = ""
    ''' <summary>
    ''' True only after Make(Object) fetched the RDO objects of an existing, stored item that is not
    ''' a .msg file. While it is False, CopyToTempStore returns False without doing anything.
    ''' </summary>
    Private m_MakeCopy As Boolean = False
    ''' <summary>
    ''' Computed lazily by InternalID. An empty string means not yet computed, so a failed
    ''' computation is retried on the next read.
    ''' </summary>
    Private m_InternalID As String = ""
    ''' <summary>
    ''' Built lazily by MailID and kept once it is non-empty.
    ''' </summary>
    Private m_MailID As String = ""
    Private m_Destination As Outlook.MAPIFolder = Nothing

#End Region

    Friend Enum MailType
        Unknown
        OutlookMail
        MsgFile
    End Enum

    Public Enum MailSaveIO
        IODont
        IOWant
        IOSaved
        IOError
    End Enum

    ''' <summary>
    ''' Unknown stays 0 because MailStatus tests the status of a .msg item as a number: only a
    ''' nonzero, determined status returns early there.
    ''' </summary>
    Friend Enum M2F_MailStatus
        Unknown = 0
        Incoming = 1
        Outgoing = 2
        Internal = 3
    End Enum

    ''' <summary>
    ''' Chosen by Make and the M2F_ObjectType setter. Each nonzero value pairs with one typed
    ''' Outlook field.
    ''' </summary>
    Friend Enum ObjectType
        Unknown = 0
        OutlookEmail = 1
        OutlookReport = 2
        OutlookMeeting = 3
    End Enum

    Friend Enum AccountType
        Unknown
        ExchangeNoncached
        Other
    End Enum

    ''' <summary>
    ''' The FileName and Settings properties return copies of these structures. To change a field, a
    ''' caller must change a local copy and assign it back, or the change is lost.
    ''' </summary>
    Friend Structure FileName_Data
        Dim MsgSubjectPart As String
        Dim DateTimePart As String
        Dim SndRecPart As String
        Dim FromFormat As String
        Dim Extension As String
        Dim Prefix As String
        Dim AttSupPart As String ' the suffix that makes the name unique, before the extension
    End Structure

    Friend Structure SaveInfo_Data
        Dim FileTitle As String
        Dim RemoveFromOL As Boolean
        Dim PrintIt As Boolean
        Dim SI_DateTime As Date
        Dim Sender As String
        Dim NewName As String
        Dim Receivers() As String
        Dim FileRef As String
        Dim FilePath As String
        Dim SI_AttMailPath As String
        Dim SI_AttParentPath As String
        Dim filename As FileName_Data
        Dim Outgoing As Boolean
        Dim FolderID As String
        Dim StoreIDOriginal As String
        Dim StoreIDViaRDO As String
    End Structure

    Friend Structure SaveInfo_Settings
        Dim DateInFileName As Boolean
        Dim RenameAttachments As Boolean
        Dim SignFrom As String
        Dim SignTo As String
        Dim SignOpen As String
        Dim SignClose As String
    End Structure

    Friend Structure SaveInformation
        Dim ItemSending As Boolean
        Dim NewMail As Boolean

        Dim Settings As SaveInfo_Settings
        Dim Data As SaveInfo_Data

        Dim SaveAsOptions() As MailSaveIO
        Dim AttachmentIO() As AttIO

        Dim ProjectFolder As String
        Dim EWTxtFile As String
        Dim EWHtmFile As String
        Dim EWRtfFile As String

        Dim SaveMailAtts As Boolean
        Dim RemoveAtts As Boolean

        Dim InternalID As String
    End Structure

    Friend Structure TypPostBoekInfo
        Dim Referentie As String
        Dim AchterRef As String
        Dim VoorloopRef As String
    End Structure

    Friend Structure AttIO
        Dim Status As MailSaveIO
        Dim filename As String
        Dim FullName As String
        Dim OriginalName As String
        Dim DateTime As DateTime
        Dim RenameToZip As String
        Dim InlineStatus As M2F_Attachment.InLineResult
        Dim DoubleOccurrence As Boolean
    End Structure


    ''' <summary>
    ''' Loads a .msg file as the item. The name must end in a lower-case ".msg" and the file must
    ''' exist; the RDO session then opens it, with one more attempt if the first open throws.
    ''' FillProps caches the item's data, the item is flagged as a msg file, FilePath gets its
    ''' folder, and the type is detected. Any failure returns False with ErrorMsg set. When none of
    ''' the three type tests matches, it still returns True with the type left unchanged.
    ''' </summary>
    Friend Function Make(FullName As String) As Boolean
        m_ErrorReset()

        Try

            ' EndsWith is case-sensitive here, so a name ending in ".MSG" is rejected with "File
            ' is not valid".
            If Not FullName.EndsWith(".msg") Then
                m_ErrorMsg = "File is not valid ('" & FullName & "')"
                Return False
            End If

            If Not (Microsoft.VisualBasic.FileIO.FileSystem.FileExists(FullName)) Then
                m_ErrorMsg = "File not found ('" & FullName & "')"
                Return False
            End If

            Dim Retry As Boolean = False
            Try
                ' Opening is tried first. Only if that throws is the open tried once more; the
                ' CreateNew argument stays False, as True would replace the file with an empty message.
                m_RDOItem = RDO_S.GetMessageFromMsgFile(FullName)
            Catch ex As Exception
                Retry = True
            End Try

            If Retry Then
                Try
                    LogMessage("Make opens the file a second time", CLogger.LogCommandType.StandardLog_Command)
                    m_RDOItem = RDO_S.GetMessageFromMsgFile(FullName)
                Catch ex As Exception
                    m_ErrorMsg = ex.Message
                    LogError(ex.Message, "Make (FullName) [2nd time]")
                    Return False
                End Try
            End If

            FillProps()
            m_AccountType = AccountType.Unknown

            m_IsMsgFile = True
            ' Keeps everything before the last backslash: for C:\Mail\Note.msg that is C:\Mail.
            ' For a bare file name without a backslash, LastIndexOf returns -1, Substring throws,
            ' and the outer handler returns False even though the file was already opened.
            m_FilePath = FullName.Substring(0, FullName.LastIndexOf("\"))

            ' The Outlook fields are filled with TryCast, which yields Nothing when the RDO object
            ' does not also expose that Outlook interface. Members that read those fields then
            ' fall back to m_RDOItem.
            If IsEmail(m_RDOItem) Then
                m_CurrentObjectType = ObjectType.OutlookEmail
                olOutlookMailItem = TryCast(m_RDOItem, Outlook.MailItem)

            ElseIf IsReport(m_RDOItem) Then
                m_CurrentObjectType = ObjectType.OutlookReport
                olOutlookReportItem = TryCast(m_RDOItem, Outlook.ReportItem)
                ' FillProps only keeps a sender that passes the e-mail format check. For reports
                ' where no address was found, the sender's display name is used instead.
                If m_MySender = "" Then
                    If Not m_RDOItem.Sender Is Nothing Then
                        m_MySender = m_RDOItem.Sender.Name
                    End If
                End If

            ElseIf IsMeetingItem(m_RDOItem) Then
                m_CurrentObjectType = ObjectType.OutlookMeeting
                olOutlookMeetingItem = TryCast(m_RDOItem, Outlook.MeetingItem)

            End If
            Return True

        Catch ex As Exception
            m_ErrorMsg = ex.Message
            LogError(ex.Message, "Make (FullName)")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the item from a live Outlook object. It may save the object first, decides whether
    ''' the item is new, probes whether it sits in a store, fetches the RDO object, runs FillProps,
    ''' and then sets the type and the typed Outlook field. Each step appends a letter to lFlow,
    ''' upper case where an exception was caught; the trace is logged and handed back through flow.
    ''' For example, "abcx1" opens a run that saved the object, read its subject and took the
    ''' existing-item branch. Returns False only when an exception escapes the inner handlers.
    ''' </summary>
    Friend Function Make(olObject As Object, Optional DontSave As Boolean = False, Optional IsNewItem As Boolean = False, Optional ByRef flow As String = "") As Boolean
        ' Dont Save can only be true if object is already saved (i.e. New=False) !
        ' (Bij fouten, geeft de procedure aan dat niet tot opslaan overgegaan mag worden.)

        m_ErrorReset()

        Dim RetVal As Boolean
        Dim lFlow As String = "a"

        Try
            LogMethod("Make(Object)", True)
            LogValue("Object Is Nothing", (olObject Is Nothing).ToString)

            ' The save is skipped when the caller passes DontSave, when the object is blacklisted,
            ' when AddInCode.x0307 is set, or when PublicValues.pSkipSave is set. A failing save
            ' is logged as non-critical and the build continues.
            If Not DontSave And Not M2FMain.BlackListed(olObject) And Not AddInCode.x0307 Then
                Try
                    lFlow &= "b"
                    LogMessage("> Saving Object", CLogger.LogCommandType.StandardLog_Command)
                    If Not PublicValues.pSkipSave Then
                        olObject.Save()
                    End If
                    lFlow &= "c"
                Catch ex As Exception
                    lFlow &= "D"
                    LogError(ex.Message, "Make(object).Save [is not critical]")
                End Try
            End If

            ' The subject is read only for the log; a failure here adds Y to the flow and changes
            ' nothing else.
            Dim ObjSubject As String
            Try
                ObjSubject = olObject.Subject
                lFlow &= "x"
                LogValue("Subject", ObjSubject)
            Catch ex As Exception
                lFlow &= "Y"
                LogError(ex.Message, "Get object subject")
            End Try

            ' Decides m_IsNewItem. Reports are never new, and the IsNewItem argument forces new.
            ' Otherwise an item is new when its EntryID is empty or it is not sent, so a saved but
            ' unsent draft counts as new. Or evaluates both sides; if either property throws, the
            ' field keeps its previous value and F is added to the flow.
            Try
                If IsReport(olObject) Then
                    m_IsNewItem = False
                ElseIf IsNewItem Then
                    lFlow &= "e"
                    m_IsNewItem = True
                Else
                    lFlow &= "1"
                    m_IsNewItem = (olObject.EntryID.ToString = "" Or olObject.Sent = False)
                End If

                If m_IsNewItem Then
                    lFlow &= "2"
                    olOriginalItem = olObject
                End If
            Catch ex As Exception
                lFlow &= "F"
            End Try

            ' New triyng to solve file save problems
            Try

                ' Probes for a containing store. If the RDO object's parent has a StoreID, the
                ' item is treated as stored. If reading it throws, the item is treated as a
                ' .msg-file item, which is then never new. EW365StoreID only holds the probe
                ' result.
                Dim EW365StoreID As String
                Try
                    EW365StoreID = RDO_S.GetRDOObjectFromOutlookObject(olObject).Parent.StoreID
                    m_IsMsgFile = False
                    lFlow &= "1"
                Catch ex As Exception
                    lFlow &= "2"
                    m_IsMsgFile = True
                End Try

                If m_IsMsgFile Then
                    lFlow &= "3"
                    m_IsNewItem = False
                End If

            Catch ex As Exception

            End Try

            ' Existing stored item. Two RDO wrappers are taken from the same object: one is kept
            ' as the original together with its store ID, the other is worked on, and m_MakeCopy
            ' allows CopyToTempStore later. When AddInCode.x0307 is set, the item goes down the
            ' other branch instead.
            If Not m_IsNewItem And Not m_IsMsgFile And Not AddInCode.x0307 Then
                Try
                    lFlow &= "g"
                    Me.m_RDOItemOriginal = RDO_S.GetRDOObjectFromOutlookObject(olObject)
                    m_OriginalStoreID = m_RDOItemOriginal.Parent.StoreID
                    m_MakeCopy = True
                    Me.m_RDOItem = RDO_S.GetRDOObjectFromOutlookObject(olObject)
                Catch ex As Exception
                    lFlow &= "H"
                End Try

            Else
                ' New or .msg item. The RDO object is fetched once as is and, if that leaves it
                ' Nothing, again with the second argument set to True. If it is still Nothing here
                ' for a stored item, reading Parent throws and the outer handler returns False.
                Try
                    lFlow &= "1"
                    Me.m_RDOItem = RDO_S.GetRDOObjectFromOutlookObject(olObject)
                Catch ex As Exception
                    lFlow &= "2!"
                End Try

                If m_RDOItem Is Nothing Then
                    Try
                        lFlow &= "3"
                        Me.m_RDOItem = RDO_S.GetRDOObjectFromOutlookObject(olObject, True)
                        lFlow &= "4"
                    Catch ex As Exception
                        LogError(ex.Message, "Make RDOItem from Object")
                    End Try
                End If

                If m_IsMsgFile Then
                    m_OriginalStoreID = ""
                Else
                    m_OriginalStoreID = m_RDOItem.Parent.StoreID
                End If

            End If

            ' Set for every item, so R_FolderPath and OriginalOLItem see the passed object
            ' whichever branch ran above.
            olOriginalItem = olObject

            ' FillProps must run after m_RDOItem is known and before the typed field is chosen,
            ' because the branches below use the m_RDOItem_EntryID and m_RDOItem_StoreID it
            ' caches.
            FillProps()

            m_AccountType = AccountType.Unknown

            If IsEmail(olObject) Then
                lFlow &= "i"

                m_CurrentObjectType = ObjectType.OutlookEmail
                ' IsNewItem (met !clear session!) moet sneller reageren op Nieuwe Mail (olOutlookMailItem wordt dan niet correct bepaald!!!!!)
                ' > 01-02-2013 reden: veelvuldige crashes bij openen nieuwe mail.

                If m_RDOItem_EntryID <> "" And Not IsNewItem Then
                    ' With a cached EntryID and no IsNewItem flag from the caller, the typed item
                    ' is re-fetched from the MAPI namespace by entry and store ID; if that fails
                    ' or gives Nothing, the passed object is cast instead. The test uses the
                    ' IsNewItem argument, not m_IsNewItem, so an unsent draft that has an EntryID
                    ' still takes the re-fetch route.
                    Try
                        lFlow &= "k"
                        olOutlookMailItem = CType(FolderManipulation.getMAPI().GetItemFromID(m_RDOItem_EntryID, m_RDOItem_StoreID), Outlook.MailItem)
                    Catch ex As Exception
                        lFlow &= "L"
                    End Try

                    If olOutlookMailItem Is Nothing Then
                        lFlow &= "m"
                        LogMessage("LATE BINDING! (Email object)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookMailItem = CType(olObject, Outlook.MailItem)
                    End If

                Else
                    lFlow &= "n"
                    LogMessage("LATE BINDING! (Email object)", CLogger.LogCommandType.StandardLog_Command)
                    olOutlookMailItem = CType(olObject, Outlook.MailItem)
                End If

            ElseIf IsReport(olObject) Then
                lFlow &= "o"

                m_CurrentObjectType = ObjectType.OutlookReport
                ' Reports take the same re-fetch route but without a local handler: a failing
                ' GetItemFromID or cast ends in the outer handler, and Make returns False.
                If m_RDOItem_EntryID <> "" And Not IsNewItem Then
                    lFlow &= "1"
                    olOutlookReportItem = CType(FolderManipulation.getMAPI().GetItemFromID(m_RDOItem_EntryID, m_RDOItem_StoreID), Outlook.ReportItem)
                Else
                    LogMessage("LATE BINDING! (Report object)", CLogger.LogCommandType.StandardLog_Command)
                    olOutlookReportItem = CType(olObject, Outlook.ReportItem)
                End If

                ' A report whose RDO object could not be built earlier gets one more attempt from
                ' the typed report item.
                If m_RDOItem Is Nothing And Not olOutlookReportItem Is Nothing Then
                    Try
                        lFlow &= "2"
                        Me.m_RDOItem = RDO_S.GetRDOObjectFromOutlookObject(olOutlookReportItem)
                        lFlow &= "3"
                    Catch ex As Exception
                        LogError(ex.Message, "Make -> IsReport (trying to create RDOItem)")
                    End Try

                End If

            ElseIf IsMeetingItem(olObject) Then
                lFlow &= "p"

                m_CurrentObjectType = ObjectType.OutlookMeeting

                LogValue("m_RDOItem_EntryID", m_RDOItem_EntryID)
                LogValue("m_RDOItem_StoreID", m_RDOItem_StoreID)
                ' Both branches end with the passed object as the meeting item; only the logging
                ' differs.
                If m_RDOItem_EntryID <> "" And Not IsNewItem Then
                    lFlow &= "1"
                    olOutlookMeetingItem = olObject
                    lFlow &= "2"
                Else
                    lFlow &= "3"
                    LogMessage("LATE BINDING! (Meeting object)", CLogger.LogCommandType.StandardLog_Command)
                    lFlow &= "4"
                    olOutlookMeetingItem = CType(olObject, Outlook.MeetingItem)
                End If
            End If

            Try
                lFlow &= "q"
                LogValue("EmailDate initial", olObject.SentOn.ToString)
            Catch ex As Exception
                lFlow &= "R"
            End Try

            ' For a .msg-file item, the passed object is handed to M2FMain.KillObject once
            ' everything needed has been cached from it. For stored items, only the folder path is
            ' logged.
            If m_IsMsgFile Then
                M2FMain.KillObject(olObject, True)
            Else
                If m_RDOItem Is Nothing Then
                    LogError("Should not happen: RDOMail Is Nothing", "")
                Else
                    LogValue("Me.R_FolderPath", Me.R_FolderPath)
                End If

            End If
            lFlow &= "t"
            RetVal = True
        Catch ex As Exception
            lFlow &= "U"
            m_ErrorMsg = ex.Message
            LogError(ex.Message, "")
            RetVal = False
        Finally
            flow = lFlow
            LogMethod("Make(Object) (" & lFlow & ")", False)
        End Try

        Return RetVal

    End Function

    Friend ReadOnly Property oRDOMail() As Redemption.RDOMail
        Get
            Return m_RDOItem
        End Get
    End Property

    Friend ReadOnly Property OriginalOLItem() As Object
        Get
            Return olOriginalItem
        End Get
    End Property

    ''' <summary>
    ''' Moves work onto a copy in PublicValues.pM2FDefaultStoreSavedItemsFolder, only for items that
    ''' Make marked with m_MakeCopy. RDO CopyTo is tried first. If that throws and the item is an
    ''' email, an Outlook copy is made, moved into that folder and wrapped as the new m_RDOItem.
    ''' Afterwards m_RDOItem_EntryID and m_RDOItem_StoreID still hold the values FillProps cached,
    ''' until a lazy lookup in OLMail, OLReport or OLMeeting refreshes them. Returns False when
    ''' copying was not allowed or both routes failed.
    ''' </summary>
    Friend Function CopyToTempStore() As Boolean
        ' Flow collects one letter per step for the error log; upper-case letters mark the steps
        ' where an exception was caught.
        Dim Flow As String = "a"

        Try
            If Not m_MakeCopy Then
                Flow &= "b"
                Return False
            End If

            Dim NewSaved As Boolean = True
            Try
                Flow &= "c"
                ' CopyTo returns the copy it made in the temp folder.
                m_RDOItem = m_RDOItem.CopyTo(PublicValues.pM2FDefaultStoreSavedItemsFolder)
                Flow &= "d"
                Flow &= "e"
                NewSaved = True
            Catch ex As Exception
                Flow &= "F"
                NewSaved = False
            End Try

            If Not NewSaved Then
                Try
                    Flow &= "m"
                    ' The Outlook fallback exists only for mail items, so reports and meetings end
                    ' here with False once the RDO copy has failed.
                    If m_CurrentObjectType <> ObjectType.OutlookEmail Then
                        Call LogError("Current Item not saved because type=" & m_CurrentObjectType.ToString, "CopyToTempStore")
                        Flow &= "N"
                        Return False
                    End If

                    Dim OItem As Outlook.MailItem = CType(Me.OLMail.Copy, Outlook.MailItem)
                    Flow &= "o"
                    OItem.Move(PublicValues.pM2FDefaultStoreSavedItemsFolder)
                    Flow &= "p"
                    m_RDOItem = RDO_S.GetRDOObjectFromOutlookObject(OItem)
                    Flow &= "q"
                    NewSaved = True
                Catch ex As Exception
                    Flow &= "R"
                    NewSaved = False
                End Try
            End If

            If Not NewSaved Then
                Flow &= "s"
                Call LogError("Unable to move RDO mailitem to MailToFileTempStore", "CopyToTempStore (" & Flow & ")")
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Call LogError(ex.Message, "CopyToTempStore (" & Flow & ")")
            Return False
        End Try

    End Function

    Friend ReadOnly Property ErrorMsg() As String
        Get
            Return m_ErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Setting Report or Meeting while only a mail object is held tries to TryCast that mail object
    ''' to the requested interface; if the cast yields Nothing, the type falls back to OutlookEmail.
    ''' For example, setting OutlookMeeting on a plain mail item leaves M2F_ObjectType reading
    ''' OutlookEmail. With no mail object held, the value is stored unchecked.
    ''' </summary>
    Friend Property M2F_ObjectType() As ObjectType
        Get
            Return m_CurrentObjectType
        End Get
        Set(ByVal value As ObjectType)
            m_CurrentObjectType = value

            If Not olOutlookMailItem Is Nothing Then
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookReport
                        If olOutlookReportItem Is Nothing Then
                            Call LogMessage("TRYCAST! (Report object in M2F_ObjectType)", CLogger.LogCommandType.StandardLog_Command)
                            olOutlookReportItem = TryCast(olOutlookMailItem, Outlook.ReportItem)
                        End If
                        If olOutlookReportItem Is Nothing Then
                            m_CurrentObjectType = ObjectType.OutlookEmail
                        End If
                    Case ObjectType.OutlookMeeting
                        If olOutlookMeetingItem Is Nothing Then
                            Call LogMessage("TRYCAST! (Meeting object in M2F_ObjectType)", CLogger.LogCommandType.StandardLog_Command)
                            olOutlookMeetingItem = TryCast(olOutlookMailItem, Outlook.MeetingItem)
                        End If
                        If olOutlookMeetingItem Is Nothing Then
                            m_CurrentObjectType = ObjectType.OutlookEmail
                        End If
                End Select
            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns the user properties of the typed Outlook object for the current type, filling that
    ''' field by TryCast from m_RDOItem when it is still Nothing. When no typed object can be had,
    ''' or the type is Unknown, it falls back to the RDO item's UserProperties: first converted
    ''' implicitly, then with TryCast. It returns Nothing if both throw.
    ''' </summary>
    Friend ReadOnly Property UserProperties() As Outlook.UserProperties
        Get
            Dim Flow As String = "a"
            Try
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        Flow &= "b"
                        If olOutlookMailItem Is Nothing Then
                            Flow &= "c"
                            Call LogMessage("TRYCAST! (Mail object in UserProperties)", CLogger.LogCommandType.StandardLog_Command)
                            olOutlookMailItem = TryCast(m_RDOItem, Outlook.MailItem)
                        End If
                        If Not olOutlookMailItem Is Nothing Then
                            Flow &= "d"
                            Return olOutlookMailItem.UserProperties
                        End If

                    Case ObjectType.OutlookReport
                        Flow &= "e"
                        If olOutlookReportItem Is Nothing Then
                            Flow &= "k"
                            Call LogMessage("TRYCAST! (Report object in UserProperties)", CLogger.LogCommandType.StandardLog_Command)
                            olOutlookReportItem = TryCast(m_RDOItem, Outlook.ReportItem)
                        End If
                        If Not olOutlookReportItem Is Nothing Then
                            Return olOutlookReportItem.UserProperties
                        End If

                    Case ObjectType.OutlookMeeting
                        Flow &= "f"
                        If olOutlookMeetingItem Is Nothing Then
                            Flow &= "l"
                            Call LogMessage("TRYCAST! (Meeting object in UserProperties)", CLogger.LogCommandType.StandardLog_Command)
                            olOutlookMeetingItem = TryCast(m_RDOItem, Outlook.MeetingItem)
                        End If
                        If Not olOutlookMeetingItem Is Nothing Then
                            Return olOutlookMeetingItem.UserProperties
                        End If

                    Case Else
                        Flow &= "g"
                End Select

                Try
                    Return m_RDOItem.UserProperties
                Catch ex As Exception
                End Try

                Try
                    Return TryCast(m_RDOItem.UserProperties, Outlook.UserProperties)
                Catch ex As Exception
                End Try
                Return Nothing

            Catch ex As Exception
                LogError(ex.Message, "M2F_Item > UserProperties [GET] (" & Flow & ")")
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Works as find-or-add: the property is created with PropType only when Find returns Nothing,
    ''' and then its value is set, so a second call with the same name just overwrites the value.
    ''' For the three known types it returns True even when no typed object was found and nothing
    ''' was written. Unknown gives False, and any exception is logged and gives False.
    ''' </summary>
    Friend Function AddUserProperty(PropName As String, PropType As Outlook.OlUserPropertyType, PropValue As Object) As Boolean

        Try
            Select Case m_CurrentObjectType
                Case ObjectType.OutlookEmail
                    If olOutlookMailItem Is Nothing Then
                        Call LogMessage("TRYCAST! (Mail object in AddUserProperty)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookMailItem = TryCast(m_RDOItem, Outlook.MailItem)
                    End If
                    If Not olOutlookMailItem Is Nothing Then
                        If olOutlookMailItem.UserProperties.Find(PropName) Is Nothing Then
                            olOutlookMailItem.UserProperties.Add(PropName, PropType)
                        End If
                        olOutlookMailItem.UserProperties.Item(PropName).Value = PropValue
                    End If
                    Return True

                Case ObjectType.OutlookReport
                    If olOutlookReportItem Is Nothing Then
                        Call LogMessage("TRYCAST! (Report object in AddUserProperty)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookReportItem = TryCast(m_RDOItem, Outlook.ReportItem)
                    End If
                    If Not olOutlookReportItem Is Nothing Then
                        If olOutlookReportItem.UserProperties.Find(PropName) Is Nothing Then
                            olOutlookReportItem.UserProperties.Add(PropName, PropType)
                        End If
                        olOutlookReportItem.UserProperties.Item(PropName).Value = PropValue
                    End If
                    Return True

                Case ObjectType.OutlookMeeting
                    If olOutlookMeetingItem Is Nothing Then
                        Call LogMessage("TRYCAST! (Meeting object in AddUserProperty)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookMeetingItem = TryCast(m_RDOItem, Outlook.MeetingItem)
                    End If
                    If Not olOutlookMeetingItem Is Nothing Then
                        If olOutlookMeetingItem.UserProperties.Find(PropName) Is Nothing Then
                            olOutlookMeetingItem.UserProperties.Add(PropName, PropType)
                        End If
                        olOutlookMeetingItem.UserProperties.Item(PropName).Value = PropValue
                    End If
                    Return True

                Case Else
                    Return False
            End Select

        Catch ex As Exception
            Call LogMessage("Userprop '" & PropName & "' (value=" & PropValue.ToString & ") not added to Outlook item", CLogger.LogCommandType.StandardLog_Command)
            Call LogError(ex.Message, "AddUserProperty")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only meeting items have a location here. It is read late-bound from the RDO object, and any
    ''' failure returns an empty string.
    ''' </summary>
    Public ReadOnly Property GetMeetingLocation() As String
        Get
            Try

                If m_CurrentObjectType <> ObjectType.OutlookMeeting Then
                    Return ""
                End If

                Return CObj(m_RDOItem).Location
            Catch ex As Exception
                Call LogError(ex.Message, "GetMeetingLocation")
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads the importance from the typed Outlook object of the current type, then from the RDO
    ''' item. It answers olImportanceNormal when neither exists, when the type is Unknown, and on
    ''' any exception.
    ''' </summary>
    Public ReadOnly Property Importance() As Outlook.OlImportance
        Get
            Try
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If olOutlookMailItem Is Nothing Then
                            If m_RDOItem Is Nothing Then
                                Return Outlook.OlImportance.olImportanceNormal
                            Else
                                Return m_RDOItem.Importance
                            End If
                        Else
                            Return olOutlookMailItem.Importance
                        End If
                    Case ObjectType.OutlookReport
                        If olOutlookReportItem Is Nothing Then
                            If m_RDOItem Is Nothing Then
                                Return Outlook.OlImportance.olImportanceNormal
                            Else
                                Return m_RDOItem.Importance
                            End If
                        Else
                            Return olOutlookReportItem.Importance
                        End If
                    Case ObjectType.OutlookMeeting
                        If olOutlookMeetingItem Is Nothing Then
                            If m_RDOItem Is Nothing Then
                                Return Outlook.OlImportance.olImportanceNormal
                            Else
                                Return m_RDOItem.Importance
                            End If
                        Else
                            Return olOutlookMeetingItem.Importance
                        End If
                    Case Else
                        Return Outlook.OlImportance.olImportanceNormal
                End Select
            Catch ex As Exception
                Return Outlook.OlImportance.olImportanceNormal
            End Try
        End Get
    End Property

    ''' <summary>
    ''' For items in a store, the Outlook mail object answers first, then the meeting object. .msg
    ''' items, and items without those objects, use the RDO flag; no object at all gives False. An
    ''' exception returns True, so callers treat an unreadable item as already sent.
    ''' </summary>
    Friend ReadOnly Property Sent() As Boolean
        Get
            Try
                If Not m_IsMsgFile Then
                    If Not olOutlookMailItem Is Nothing Then
                        Return olOutlookMailItem.Sent
                    End If

                    If Not olOutlookMeetingItem Is Nothing Then
                        Return olOutlookMeetingItem.Sent
                    End If
                End If


                If Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.Sent
                Else
                    Return False
                End If

            Catch ex As Exception
                Call LogError(ex.Message, "M2F_Mail > Sent")
                Return True
            End Try
        End Get
    End Property

    Friend Property NewMail() As Boolean
        Get
            Return m_NewMail
        End Get
        Set(ByVal Value As Boolean)
            m_NewMail = Value
        End Set
    End Property

    Friend Property ItemSending() As Boolean
        Get
            Return m_ItemSending
        End Get
        Set(ByVal Value As Boolean)
            m_ItemSending = Value
        End Set
    End Property

    Friend Property FormTitle() As String
        Get
            Return m_FormTitle
        End Get
        Set(ByVal Value As String)
            m_FormTitle = Value
        End Set
    End Property

    Friend Property OneMail() As Boolean
        Get
            Return m_OneMail
        End Get
        Set(ByVal Value As Boolean)
            m_OneMail = Value
        End Set
    End Property

    Friend Property UseSimpleSave() As Boolean
        Get
            Return m_UseSimpleSave
        End Get
        Set(ByVal Value As Boolean)
            m_UseSimpleSave = Value
        End Set
    End Property

    Friend Property UseEasy() As Boolean
        Get
            Return m_UseEasy
        End Get
        Set(ByVal Value As Boolean)
            m_UseEasy = Value
        End Set
    End Property

    Friend Property UseFSDlg() As Boolean
        Get
            Return m_UseFSDlg
        End Get
        Set(ByVal Value As Boolean)
            m_UseFSDlg = Value
        End Set
    End Property

    Friend Property TitleDeleteSubdir() As String
        Get
            Return m_TitleDeleteSubdir
        End Get
        Set(ByVal Value As String)
            m_TitleDeleteSubdir = Value
        End Set
    End Property

    Friend Property TitleDeleteText() As String
        Get
            Return m_TitleDeleteText
        End Get
        Set(ByVal Value As String)
            m_TitleDeleteText = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached status unless it is Unknown or Redetermine is True. Otherwise it clears
    ''' the cache and works down a series of tests until one yields a status, judging folders with
    ''' M2FMain.IsSubfolderOfDefaultFolder and then ReceivedByName and Sent. The result is cached,
    ''' so only SetMailStatus or Redetermine changes it. An exception caches and returns Unknown,
    ''' which makes the next read try again.
    ''' </summary>
    Friend ReadOnly Property MailStatus(Optional Redetermine As Boolean = False) As M2F_MailStatus
        Get
            Try
                If m_M2F_MailStatus <> M2F_MailStatus.Unknown And Not Redetermine Then
                    Return m_M2F_MailStatus
                End If


                m_M2F_MailStatus = M2F_MailStatus.Unknown

                If m_IsMsgFile Then
                    If Not olOutlookMailItem Is Nothing Then
                        m_M2F_MailStatus = GetMailStatus(olOutlookMailItem)
                    ElseIf Not m_RDOItem Is Nothing Then
                        m_M2F_MailStatus = GetMailStatus(m_RDOItem)
                    End If

                    ' The status is tested as a number here. Unknown is 0, so any determined
                    ' status returns, while an Unknown one moves on to the folder tests below.
                    If m_M2F_MailStatus Then
                        Return m_M2F_MailStatus
                    End If
                End If

                ' Outlook path: folder tests come first, Sent Items before Inbox. GetMailStatus
                ' only yields Unknown when it throws, so the two checks after it apply only in
                ' that case: an unsent mail becomes Outgoing, and a named receiver makes it
                ' Incoming. Example: a mail in a custom folder with an empty ReceivedByName ends
                ' as Outgoing from GetMailStatus.
                If Not Me.olOutlookMailItem Is Nothing Then
                    If M2FMain.IsSubfolderOfDefaultFolder(CType(olOutlookMailItem.Parent, Outlook.Folder), Outlook.OlDefaultFolders.olFolderSentMail, CStr(olOutlookMailItem.Parent.StoreID)) Then
                        m_M2F_MailStatus = M2F_MailStatus.Outgoing
                    ElseIf M2FMain.IsSubfolderOfDefaultFolder(CType(olOutlookMailItem.Parent, Outlook.Folder), Outlook.OlDefaultFolders.olFolderInbox, CStr(olOutlookMailItem.Parent.StoreID)) Then
                        m_M2F_MailStatus = M2F_MailStatus.Incoming
                    End If
                    If m_M2F_MailStatus = M2F_MailStatus.Unknown Then
                        m_M2F_MailStatus = GetMailStatus(Me.olOutlookMailItem)
                    End If
                    If m_M2F_MailStatus = M2F_MailStatus.Unknown And Not Me.olOutlookMailItem.Sent Then
                        m_M2F_MailStatus = M2F_MailStatus.Outgoing
                    End If

                    If m_M2F_MailStatus = M2F_MailStatus.Unknown And olOutlookMailItem.ReceivedByName <> "" Then
                        m_M2F_MailStatus = M2F_MailStatus.Incoming
                    End If

                ElseIf Not m_RDOItem Is Nothing Then
                    ' RDO-only path: reports are Incoming without any folder check. Other items
                    ' test Inbox before Sent Items, the reverse of the Outlook path, and then use
                    ' the same ReceivedByName and Sent fallbacks.
                    If m_CurrentObjectType = ObjectType.OutlookReport Then
                        m_M2F_MailStatus = M2F_MailStatus.Incoming
                    Else
                        If M2FMain.IsSubfolderOfDefaultFolder(CType(Me.m_RDOItem.Parent, Redemption.RDOFolder), Redemption.rdoDefaultFolders.olFolderInbox, CStr(m_RDOItem.Parent.StoreID)) Then
                            m_M2F_MailStatus = M2F_MailStatus.Incoming
                        ElseIf M2FMain.IsSubfolderOfDefaultFolder(CType(Me.m_RDOItem.Parent, Redemption.RDOFolder), Redemption.rdoDefaultFolders.olFolderSentMail, CStr(m_RDOItem.Parent.StoreID)) Then
                            m_M2F_MailStatus = M2F_MailStatus.Outgoing
                        End If
                    End If

                    If m_M2F_MailStatus = M2F_MailStatus.Unknown Then
                        m_M2F_MailStatus = GetMailStatus(Me.m_RDOItem)
                    End If
                    If m_M2F_MailStatus = M2F_MailStatus.Unknown And Not Me.m_RDOItem.Sent Then
                        m_M2F_MailStatus = M2F_MailStatus.Outgoing
                    End If

                    If m_M2F_MailStatus = M2F_MailStatus.Unknown And m_RDOItem.ReceivedByName <> "" Then
                        m_M2F_MailStatus = M2F_MailStatus.Incoming
                    End If
                End If

                Return m_M2F_MailStatus
            Catch ex As Exception
                LogError(ex.Message, "GetMailStatus")
                m_M2F_MailStatus = M2F_MailStatus.Unknown
                Return m_M2F_MailStatus
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reading this runs MailStatus, so it may compute and cache the status as a side effect.
    ''' </summary>
    Friend ReadOnly Property MailStatusLiteral As String
        Get
            Select Case MailStatus()
                Case M2F_MailStatus.Incoming
                    Return "Incoming"
                Case M2F_MailStatus.Internal
                    Return "Internal"
                Case M2F_MailStatus.Outgoing
                    Return "Outgoing"
                Case M2F_MailStatus.Unknown
                    Return "Unknown"
                Case Else
                    Return "<Unknown>"
            End Select
        End Get
    End Property

#Region "Incoming/Outgoing"
    ''' <summary>
    ''' Reports count as Incoming. For any other item, an empty or missing ReceivedByName gives
    ''' Outgoing and a non-empty one gives Incoming. Unknown comes back only when reading the item
    ''' throws; a failing report test is ignored and the name check still runs.
    ''' </summary>
    Private Function GetMailStatus(RDOItem As Redemption.RDOMail) As M2F_MailStatus
        Try
            Try
                If IsReport(RDOItem) Then
                    Return M2F_MailStatus.Incoming
                End If
            Catch ex As Exception
            End Try

            Dim ReceivedByName As String = ""
            If Not RDOItem.ReceivedByName Is Nothing Then
                ReceivedByName = RDOItem.ReceivedByName.ToString
            End If

            LogValue("RDOItem.ReceivedByName", ReceivedByName)

            If ReceivedByName = "" Then
                Return M2F_MailStatus.Outgoing
            Else
                Return M2F_MailStatus.Incoming
            End If
        Catch ex As Exception
            LogError(ex.Message, "GetMailStatus [RDO]")
            Return M2F_MailStatus.Unknown
        End Try
    End Function

    ''' <summary>
    ''' Same rule as the RDO overload, applied to an Outlook mail item: a report gives Incoming, an
    ''' empty ReceivedByName gives Outgoing, anything else gives Incoming, and Unknown only on an
    ''' exception.
    ''' </summary>
    Private Function GetMailStatus(OLMItem As Outlook.MailItem) As M2F_MailStatus
        Try
            Try
                If IsReport(OLMItem) Then
                    Return M2F_MailStatus.Incoming
                End If
            Catch ex As Exception
            End Try

            Dim ReceivedByName As String = ""
            If Not OLMItem.ReceivedByName Is Nothing Then
                ReceivedByName = OLMItem.ReceivedByName.ToString
            End If

            LogValue("EMail.ReceivedByName", ReceivedByName)

            If ReceivedByName = "" Then
                Return M2F_MailStatus.Outgoing
            Else
                Return M2F_MailStatus.Incoming
            End If
        Catch ex As Exception
            LogError(ex.Message, "GetMailStatus [OL]")
            Return M2F_MailStatus.Unknown
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Lazily derives an ID from the Internet message ID, read through the Outlook mail's
    ''' PropertyAccessor. The string's GetHashCode value is stored as its decimal text, so it can be
    ''' negative. Only mail items with an Outlook object get one; other items and failed reads
    ''' return an empty string and are retried on the next read. A non-empty value passed to the
    ''' setter is kept and never recomputed.
    ''' </summary>
    Friend Property InternalID As String
        Get
            If m_InternalID = "" Then
                Try
                    If olOutlookMailItem Is Nothing Then
                        Return ""
                    End If
                    Dim PR_InternetMessageId As String = "http://schemas.microsoft.com/mapi/proptag/0x007D001E"
                    Dim MessageID As String = olOutlookMailItem.PropertyAccessor.GetProperty(PR_InternetMessageId)
                    ' The hash maps message IDs onto a 32-bit number, so two different messages
                    ' can end up with the same InternalID.
                    m_InternalID = MessageID.GetHashCode()

                    LogMessage("InternalID set to: " & m_InternalID, CLogger.LogCommandType.StandardLog_Command)
                Catch ex As Exception
                    Call LogError(ex.Message, "InternalID [GET]")
                End Try
            End If
            Return m_InternalID
        End Get

        Set(ByVal Value As String)
            m_InternalID = Value
        End Set
    End Property

    ''' <summary>
    ''' Built once as the date formatted from SaveProcedures.EMailDate, then a space, then the
    ''' result of SaveProcedures.GetFromFormat; both helpers receive this item. A failure leaves the
    ''' value empty and logged, so the next read tries again.
    ''' </summary>
    Friend ReadOnly Property MailID As String
        Get
            If m_MailID = "" Then
                Try
                    m_MailID = Conversions.M2FDateFormat(SaveProcedures.EMailDate(Me), False) & " " & SaveProcedures.GetFromFormat(Me)
                Catch ex As Exception
                    Call LogError(ex.Message, "MailID [GET]")
                End Try
            End If
            Return m_MailID
        End Get
    End Property


    ''' <summary>
    ''' Lets callers preset the direction. MailStatus then returns it without recomputing, unless it
    ''' is asked to redetermine.
    ''' </summary>
    Friend WriteOnly Property SetMailStatus() As M2F_MailStatus
        Set(Value As M2F_MailStatus)
            m_M2F_MailStatus = Value
        End Set
    End Property

    Friend Property IsMsgFile() As Boolean
        Get
            Return m_IsMsgFile
        End Get
        Set(Value As Boolean)
            m_IsMsgFile = Value
        End Set
    End Property

#Region "Informatie"
#Region "Uitgebreide Informatie"

    Friend Property Settings() As SaveInfo_Settings
        Get
            Return m_Settings
        End Get
        Set(value As SaveInfo_Settings)
            m_Settings = value
        End Set
    End Property

    Friend Property FileName() As FileName_Data
        Get
            Return m_FileName
        End Get
        Set(value As FileName_Data)
            m_FileName = value
        End Set
    End Property

    Friend Property UseDirectory1 As Boolean
        Get
            Return m_UseDirectory1
        End Get
        Set(value As Boolean)
            m_UseDirectory1 = value
        End Set
    End Property

    Friend Property UseDirectory2 As Boolean
        Get
            Return m_UseDirectory2
        End Get
        Set(value As Boolean)
            m_UseDirectory2 = value
        End Set
    End Property

    Friend Property UseDirectory3 As Boolean
        Get
            Return m_UseDirectory3
        End Get
        Set(value As Boolean)
            m_UseDirectory3 = value
        End Set
    End Property

    Friend Property InitRadio As Integer
        Get
            Return m_InitRadio
        End Get
        Set(value As Integer)
            m_InitRadio = value
        End Set
    End Property

    Friend Property DefaultDirectory1 As String
        Get
            Return m_DefaultDirectory1
        End Get
        Set(value As String)
            m_DefaultDirectory1 = value
        End Set
    End Property

    Friend Property DefaultDirectory2 As String
        Get
            Return m_DefaultDirectory2
        End Get
        Set(value As String)
            m_DefaultDirectory2 = value
        End Set
    End Property

    Friend Property DefaultDirectory3 As String
        Get
            Return m_DefaultDirectory3
        End Get
        Set(value As String)
            m_DefaultDirectory3 = value
        End Set
    End Property

    Friend Property RootDirectory1 As String
        Get
            Return m_RootDirectory1
        End Get
        Set(value As String)
            m_RootDirectory1 = value
        End Set
    End Property

    Friend Property RootDirectory2 As String
        Get
            Return m_RootDirectory2
        End Get
        Set(value As String)
            m_RootDirectory2 = value
        End Set
    End Property

    Friend Property RootDirectory3 As String
        Get
            Return m_RootDirectory3
        End Get
        Set(value As String)
            m_RootDirectory3 = value
        End Set
    End Property

    Friend Property MidDirectory1 As String
        Get
            Return m_MidDirectory1
        End Get
        Set(value As String)
            m_MidDirectory1 = value
        End Set
    End Property

    Friend Property MidDirectory2 As String
        Get
            Return m_MidDirectory2
        End Get
        Set(value As String)
            m_MidDirectory2 = value
        End Set
    End Property

    Friend Property Sub1Directory1 As String
        Get
            Return m_Sub1Directory1
        End Get
        Set(value As String)
            m_Sub1Directory1 = value
        End Set
    End Property

    Friend Property Sub1Directory2 As String
        Get
            Return m_Sub1Directory2
        End Get
        Set(value As String)
            m_Sub1Directory2 = value
        End Set
    End Property

    Friend Property Sub2Directory1 As String
        Get
            Return m_Sub2Directory1
        End Get
        Set(value As String)
            m_Sub2Directory1 = value
        End Set
    End Property

    Friend Property Sub2Directory2 As String
        Get
            Return m_Sub2Directory2
        End Get
        Set(value As String)
            m_Sub2Directory2 = value
        End Set
    End Property

    Friend Property DefaultFavDirectory As String
        Get
            Return m_DefaultFavDirectory
        End Get
        Set(value As String)
            m_DefaultFavDirectory = value
        End Set
    End Property

    Friend Property FavoritesDirectory As String
        Get
            Return m_FavoritesDirectory
        End Get
        Set(value As String)
            m_FavoritesDirectory = value
        End Set
    End Property

    Friend Property RootPrevious As String
        Get
            Return m_RootPrevious
        End Get
        Set(value As String)
            m_RootPrevious = value
        End Set
    End Property

#End Region

    Friend Property FileRef() As String
        Get
            Return m_FileRef
        End Get
        Set(Value As String)
            m_FileRef = Value
        End Set
    End Property

    Friend Property CentralDBRef As String
        Get
            Return m_CentralDBRef
        End Get
        Set(value As String)
            m_CentralDBRef = value
        End Set
    End Property

    Friend Property CentralDB As String
        Get
            Return m_CentralDB
        End Get
        Set(value As String)
            m_CentralDB = value
        End Set
    End Property

    Friend Property ProjectDir() As String
        Get
            Return m_ProjectDir
        End Get
        Set(Value As String)
            m_ProjectDir = Value
        End Set
    End Property

    Friend Property DirProject() As Boolean
        Get
            Return m_DirProject
        End Get
        Set(Value As Boolean)
            m_DirProject = Value
        End Set
    End Property

    Friend Property FilePath() As String
        Get
            Return m_FilePath
        End Get
        Set(Value As String)
            m_FilePath = Value
        End Set
    End Property

    Friend Property FileTitle() As String
        Get
            Return m_FileTitle
        End Get
        Set(Value As String)
            m_FileTitle = Value
        End Set
    End Property

    Friend Property ChangeName() As Boolean
        Get
            Return m_ChangeName
        End Get
        Set(Value As Boolean)
            m_ChangeName = Value
        End Set
    End Property

    ''' <summary>
    ''' Sender shown for the item, filled lazily. FillProps may already have cached a valid address.
    ''' If not, the display name from MySenderName is used, and only if that is empty the address
    ''' from MySenderAddress. With CheckSender, a non-incoming item has its sender replaced by the
    ''' SMTP address of its send account when the two differ beyond letter case. On an error it
    ''' returns whatever is cached.
    ''' </summary>
    Friend Property MySender(Optional CheckSender As Boolean = False) As String
        Get
            Dim Flow As String = "a"
            Try
                If m_MySender = "" Then
                    Flow &= "b"
                    m_MySender = MySenderName()
                End If

                If m_MySender = "" Then
                    Flow &= "c"
                    m_MySender = MySenderAddress()
                End If

                If CheckSender Then
                    Flow &= "d"
                    Try
                        ' Reads the field rather than MailStatus, so no status computation happens
                        ' here, and an item whose status is still Unknown is treated like an
                        ' outgoing one.
                        If m_M2F_MailStatus <> M2F_MailStatus.Incoming Then
                            Dim NewSender As String
                            If Not OLMail Is Nothing Then
                                If OLMail.SendUsingAccount IsNot Nothing Then

                                    If StrComp(m_MySender, OLMail.SendUsingAccount.SmtpAddress, vbTextCompare) <> 0 Then
                                        Flow &= "e"
                                        NewSender = OLMail.SendUsingAccount.SmtpAddress
                                        Call LogMessage("Sender address Changed from " & m_MySender & " to " & NewSender, CLogger.LogCommandType.StandardLog_Command)
                                        m_MySender = NewSender
                                    End If
                                Else
                                    Call LogMessage("Sender address not checked because SendUsingAccount Is Nothing", CLogger.LogCommandType.StandardLog_Command)
                                End If
                            Else
                                Call LogMessage("Sender address not checked because x0383 Is Nothing", CLogger.LogCommandType.StandardLog_Command)
                            End If
                        End If
                    Catch ex As Exception
                        Flow &= "F"
                    End Try
                End If

                Flow &= "g"
                Return m_MySender

            Catch ex As Exception
                Call LogError(ex.Message, "MySender (" & Flow & ")")
                Return m_MySender
            End Try
        End Get

        Set(Value As String)
            m_MySender = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on every read. The typed object of the current type supplies SenderName, with
    ''' Sender.Name as a fallback for mail and reports. When that leaves nothing, the RDO item's
    ''' SenderName and then Sender.Name are tried, which also covers meetings.
    ''' </summary>
    Friend ReadOnly Property MySenderName() As String
        Get
            Try
                m_MySenderName = ""

                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            m_MySenderName = olOutlookMailItem.SenderName
                            If m_MySenderName = "" Then
                                If Not olOutlookMailItem.Sender Is Nothing Then
                                    m_MySenderName = olOutlookMailItem.Sender.Name
                                End If
                            End If
                        End If

                    Case ObjectType.OutlookReport
                        If Not m_RDOItem Is Nothing Then
                            m_MySenderName = m_RDOItem.SenderName
                            If m_MySenderName = "" Then
                                If Not m_RDOItem.Sender Is Nothing Then
                                    m_MySenderName = m_RDOItem.Sender.Name
                                End If
                            End If

                        End If

                    Case ObjectType.OutlookMeeting
                        If Not olOutlookMeetingItem Is Nothing Then
                            m_MySenderName = olOutlookMeetingItem.SenderName
                        End If

                End Select

                If m_MySenderName = "" Then
                    If Not m_RDOItem Is Nothing Then
                        m_MySenderName = m_RDOItem.SenderName
                        If m_MySenderName = "" Then
                            If Not m_RDOItem.Sender Is Nothing Then
                                m_MySenderName = m_RDOItem.Sender.Name
                            End If
                        End If
                    End If
                End If

                Return m_MySenderName

            Catch ex As Exception
                Call LogError(ex.Message, "MySenderName")
                m_MySenderName = ""
                Return m_MySenderName
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Cached unless Redetermine is True. Candidates are tried in order: the Outlook mail's account
    ''' SMTP address for outgoing mail or its SenderEmailAddress otherwise, then the RDO
    ''' SenderEmailAddress, the store account's current user for outgoing items, the RDO sender's
    ''' SMTP address, and a final per-type pass. Each candidate must pass IsValidEmailFormat, either
    ''' directly or after PossibleExchange; one that fails is cleared and the next is tried.
    ''' </summary>
    Friend ReadOnly Property MySenderAddress(Optional Redetermine As Boolean = False, Optional IsOutgoing As Boolean = False) As String
        Get
            Dim Flow As String = "a"
            Try
                LogMethod("MySenderAddress", True)

                If Redetermine Then m_MySenderAddress = ""

                If Not m_MySenderAddress = "" Then
                    Return m_MySenderAddress
                End If

                If Not olOutlookMailItem Is Nothing Then
                    Try
                        Flow &= "b"

                        ' With IsOutgoing, and only when an Outlook mail object exists, the item's
                        ' stored status becomes Outgoing. This persists, so MailStatus reports
                        ' Outgoing afterwards as well unless it is redetermined.
                        If IsOutgoing Then m_M2F_MailStatus = M2F_MailStatus.Outgoing
                        If m_M2F_MailStatus = M2F_MailStatus.Outgoing Then
                            If olOutlookMailItem.SendUsingAccount Is Nothing Then
                                m_MySenderAddress = olOutlookMailItem.SenderEmailAddress
                            Else
                                m_MySenderAddress = olOutlookMailItem.SendUsingAccount.SmtpAddress
                            End If
                        Else
                            m_MySenderAddress = olOutlookMailItem.SenderEmailAddress
                        End If

                        LogValue("m_MySenderAddress (1)", m_MySenderAddress)

                        ' Example: a sender address beginning with /o fails the format check.
                        ' PossibleExchange then swaps in the SMTP address of the Exchange account
                        ' whose ExchangeName matches it, ignoring case. If no account matches, the
                        ' candidate is cleared.
                        If IsValidEmailFormat(m_MySenderAddress) = False Then
                            m_MySenderAddress = PossibleExchange(m_MySenderAddress)
                            If IsValidEmailFormat(m_MySenderAddress) = False Then
                                m_MySenderAddress = ""
                            End If
                        End If

                    Catch ex As Exception
                        m_MySenderAddress = ""
                    End Try
                End If

                If m_MySenderAddress = "" Then
                    If Not m_RDOItem Is Nothing Then
                        Flow &= "c"
                        m_MySenderAddress = m_RDOItem.SenderEmailAddress

                        LogValue("m_MySenderAddress (2)", m_MySenderAddress)

                        If IsValidEmailFormat(m_MySenderAddress) = False Then
                            m_MySenderAddress = PossibleExchange(m_MySenderAddress)
                            If IsValidEmailFormat(m_MySenderAddress) = False Then
                                m_MySenderAddress = ""
                            End If
                        End If

                        ' Only outgoing items use the SMTP address of the current user of the
                        ' store's account; incoming items skip straight to the sender's own SMTP
                        ' address.
                        If m_MySenderAddress = "" Then
                            If m_M2F_MailStatus = M2F_MailStatus.Outgoing Then
                                Flow &= "d"
                                Try
                                    If Not m_RDOItem.Store Is Nothing Then
                                        If Not m_RDOItem.Store.StoreAccount Is Nothing Then
                                            If Not m_RDOItem.Store.StoreAccount.CurrentUser Is Nothing Then
                                                Flow &= "e"
                                                m_MySenderAddress = m_RDOItem.Store.StoreAccount.CurrentUser.SMTPAddress

                                                LogValue("m_MySenderAddress (3)", m_MySenderAddress)
                                                If IsValidEmailFormat(m_MySenderAddress) = False Then
                                                    m_MySenderAddress = PossibleExchange(m_MySenderAddress)
                                                    If IsValidEmailFormat(m_MySenderAddress) = False Then
                                                        m_MySenderAddress = ""
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    Flow &= "1"
                                End Try
                            End If
                        End If

                        If m_MySenderAddress = "" Then
                            Flow &= "f"
                            Try
                                If Not m_RDOItem.Sender Is Nothing Then
                                    Flow &= "g"
                                    m_MySenderAddress = m_RDOItem.Sender.SMTPAddress
                                    LogValue("m_MySenderAddress (4)", m_MySenderAddress)

                                    If IsValidEmailFormat(m_MySenderAddress) = False Then
                                        m_MySenderAddress = PossibleExchange(m_MySenderAddress)
                                        If IsValidEmailFormat(m_MySenderAddress) = False Then
                                            m_MySenderAddress = ""
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                Flow &= "2"
                            End Try
                        End If
                    End If
                End If

                If m_MySenderAddress <> "" Then
                    Flow &= "l"
                    Return m_MySenderAddress
                End If

                ' Last pass, when every candidate was empty. Mail repeats the Outlook lookup,
                ' silently ignoring a failure when there is no send account. Meetings take
                ' SenderEmailAddress without any format check, so a meeting can return an address
                ' that is not in SMTP form.
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        Flow &= "m"
                        If Not olOutlookMailItem Is Nothing Then
                            Flow &= "n"
                            If m_M2F_MailStatus = M2F_MailStatus.Outgoing Then
                                Try
                                    Flow &= "o"
                                    m_MySenderAddress = olOutlookMailItem.SendUsingAccount.SmtpAddress
                                Catch ex As Exception
                                End Try
                            Else
                                m_MySenderAddress = olOutlookMailItem.SenderEmailAddress
                            End If

                            LogValue("m_MySenderAddress (6)", m_MySenderAddress)

                            If Not IsValidEmailFormat(m_MySenderAddress) Then
                                m_MySenderAddress = PossibleExchange(m_MySenderAddress)
                                If Not IsValidEmailFormat(m_MySenderAddress) Then
                                    m_MySenderAddress = ""
                                End If
                            End If

                        End If

                    Case ObjectType.OutlookMeeting
                        Flow &= "r"
                        If Not olOutlookMeetingItem Is Nothing Then
                            Flow &= "s"
                            m_MySenderAddress = olOutlookMeetingItem.SenderEmailAddress
                        End If

                End Select
                Flow &= "t"
                Return m_MySenderAddress

            Catch ex As Exception
                Call LogError(ex.Message, "")
                m_MySenderAddress = ""
                Return m_MySenderAddress

            Finally
                LogValue("m_MySenderAddress", m_MySenderAddress)
                LogMethod("MySenderAddress (" & Flow & ")", False)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' The RDO value overrides the Outlook value whenever an RDO item exists, even when it is
    ''' empty. Reports and meetings only ever get the RDO value.
    ''' </summary>
    Friend ReadOnly Property SentOnBehalfOfName As String
        Get
            Try
                Dim RetVal As String = ""
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            RetVal = olOutlookMailItem.SentOnBehalfOfName
                        End If

                    Case ObjectType.OutlookReport


                    Case ObjectType.OutlookMeeting


                End Select

                If m_RDOItem IsNot Nothing Then
                    RetVal = m_RDOItem.SentOnBehalfOfName
                End If

                Return RetVal
            Catch ex As Exception
                LogError(ex.Message, "[M2F_Mail].SentOnBehalfOfName")
                Return ""
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Mail items answer from Outlook. Other types, and mail without an Outlook object, use the RDO
    ''' format cast to the Outlook enum. olFormatUnspecified is returned when no object exists or
    ''' reading throws.
    ''' </summary>
    Friend ReadOnly Property BodyFormat As Outlook.OlBodyFormat
        Get
            Try
                Select Case m_CurrentObjectType

                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            Return olOutlookMailItem.BodyFormat
                        End If


                    Case ObjectType.OutlookReport


                    Case ObjectType.OutlookMeeting


                End Select

                If Not m_RDOItem Is Nothing Then
                    Return CType(m_RDOItem.BodyFormat, Outlook.OlBodyFormat)
                End If

                Return Outlook.OlBodyFormat.olFormatUnspecified
            Catch ex As Exception
                LogError(ex.Message, "[M2F_Mail].BodyFormat")
                Return Outlook.OlBodyFormat.olFormatUnspecified
            End Try

        End Get
    End Property


#Region "MyRecipients"
    ''' <summary>
    ''' Returns recipient addresses. For items other than mail and meetings, the cache is cleared
    ''' and an empty list comes back. Otherwise RDO recipients go through GetRecipientRdm, and then,
    ''' only if that found nothing, Outlook recipients go through GetRecipientOL; recipients without
    ''' a usable address are left out. With OnlyTo, only recipients whose Type is 1 (olTo) are kept,
    ''' except on the meeting path, which keeps all. An exception returns Nothing, which callers
    ''' must handle.
    ''' </summary>
    Friend Property MyRecipients(Optional OnlyTo As Boolean = False) As List(Of String)
        Get
            Dim Flow As String = "a"
            Try
                LogMethod("MyRecipients [GET]", True)
                Dim Rcp As String = ""

                If Not (m_CurrentObjectType = ObjectType.OutlookEmail Or m_CurrentObjectType = ObjectType.OutlookMeeting) Then
                    Flow &= "b"
                    m_MyRecipients.Clear()
                    Return m_MyRecipients
                End If

                If m_MyRecipients Is Nothing Then
                    Flow &= "XXX"
                    m_MyRecipients = New List(Of String)
                End If

                ' The list is built once and then reused. FillProps fills it first with raw
                ' recipient addresses, so this RDO loop only runs when FillProps added none.
                ' OnlyTo builds a list of its own each time and leaves the cached one as it is.
                Dim Recips As List(Of String) = If(OnlyTo, New List(Of String), m_MyRecipients)
                If Recips.Count = 0 Then
                    Flow &= "c"

                    If Not m_RDOItem Is Nothing Then
                        Flow &= "d"

                        For Each Recip As Redemption.RDORecipient In m_RDOItem.Recipients
                            Flow &= "e"
                            If OnlyTo Then
                                Flow &= "f"
                                If Recip.Type <> 1 Then
                                    Continue For
                                End If
                            End If

                            Rcp = GetRecipientRdm(Recip)

                            Flow &= "g"

                            If Rcp <> "" Then
                                Flow &= "h"
                                Recips.Add(Rcp)
                            End If
                        Next
                    End If

                End If
                Flow &= "i"

                ' The Outlook pass runs only when the RDO pass added nothing, for example when
                ' m_RDOItem is Nothing or none of its recipients yielded a valid address.
                If Recips.Count = 0 Then
                    Flow &= "j"
                    Select Case m_CurrentObjectType
                        Case ObjectType.OutlookEmail
                            Flow &= "k"
                            If Not olOutlookMailItem Is Nothing Then
                                Flow &= "l"
                                For Each Recip As Outlook.Recipient In olOutlookMailItem.Recipients
                                    Flow &= "m"
                                    If OnlyTo Then
                                        Flow &= "n"
                                        If Recip.Type <> 1 Then
                                            Continue For
                                        End If
                                    End If

                                    Rcp = GetRecipientOL(Recip)

                                    Flow &= "o"

                                    If Rcp <> "" Then
                                        Flow &= "p"
                                        Recips.Add(Rcp)
                                    End If
                                Next
                            End If

                        Case ObjectType.OutlookMeeting
                            If Not olOutlookMeetingItem Is Nothing Then
                                Flow &= "q"
                                For Each Recip As Outlook.Recipient In olOutlookMeetingItem.Recipients
                                    Flow &= "r"
                                    Rcp = GetRecipientOL(Recip)
                                    If Rcp <> "" Then
                                        Flow &= "s"
                                        Recips.Add(Rcp)
                                    End If
                                Next
                            End If

                    End Select
                End If

                Flow &= "u"

                If Recips.Count > 0 Then
                    LogValue("m_MyRecipients.Item(0)", Recips(0))

                End If

                Return Recips
            Catch ex As Exception
                Call LogError(ex.Message, "")
                Return Nothing
            Finally
                LogMethod("MyRecipients [GET] (" & Flow & ")", False)

            End Try
        End Get

        Set(Value As List(Of String))
            ' Nothing is replaced by an empty list, so the cache is never Nothing after a set.
            m_MyRecipients = Value
            If m_MyRecipients Is Nothing Then m_MyRecipients = New List(Of String)
        End Set

    End Property

    ''' <summary>
    ''' Appends without any format or duplicate check. An address added here also stops MyRecipients
    ''' from reading the recipients itself, because the cache is no longer empty.
    ''' </summary>
    Friend Sub AddRecipients(Recip As String)
        Try
            If m_MyRecipients Is Nothing Then
                m_MyRecipients = New List(Of String)
            End If

            m_MyRecipients.Add(Recip)
        Catch ex As Exception
            Call LogError(ex.Message, "AddRecipients")
        End Try
    End Sub

    ''' <summary>
    ''' Picks one address per Outlook recipient. A Name that passes the format check is taken first,
    ''' otherwise AddressEntry.Address, then Address. Name is checked again afterwards without the
    ''' empty test, so a valid Name always wins. Only when nothing valid was found does the Exchange
    ''' display-name parse supply a value, and that value is not format-checked. Each read goes
    ''' through a helper that returns an empty string on failure, so one bad property does not end
    ''' the search.
    ''' </summary>
    Private Function GetRecipientOL(Recip As Outlook.Recipient) As String
        Dim RetVal As String = ""
        Dim Flow As String = "a"
        Try
            Dim TestAddress As String = ""
            LogMethod("GetRecipientOL", True)

            Flow &= "b"
            TestAddress = GetRecipNameOL(Recip)
            LogValue("Recip.Name", TestAddress)
            If IsValidEmailFormat(TestAddress) Then RetVal = TestAddress


            Flow &= "c"
            TestAddress = GetRecipAddressEntryAddressOL(Recip)
            LogValue("Recip.AddressEntry.Address", TestAddress)
            If IsValidEmailFormat(TestAddress) AndAlso RetVal = "" Then RetVal = TestAddress

            Flow &= "d"
            TestAddress = GetRecipAddressOL(Recip)
            LogValue("Recip.Address", TestAddress)
            If IsValidEmailFormat(TestAddress) AndAlso RetVal = "" Then RetVal = TestAddress

            Flow &= "e"
            TestAddress = GetRecipNameOL(Recip)
            LogValue("Recip.Name", TestAddress)
            If IsValidEmailFormat(TestAddress) Then RetVal = TestAddress

            Flow &= "f"

            Flow &= "g"
            TestAddress = GetExchangeMailAddressOL(Recip.AddressEntry)
            LogValue("GetExchangeMailAddressOL", TestAddress)
            If TestAddress <> "" AndAlso RetVal = "" Then RetVal = TestAddress

            Flow &= "h"
            Return RetVal

        Catch ex As Exception
            Call LogError(ex.Message, "")
            Return ""

        Finally
            LogValue("GetRecipientOL", RetVal)
            LogMethod("GetRecipientOL (" & Flow & ")", False)
        End Try
    End Function

    ''' <summary>
    ''' Picks one address per RDO recipient, and the first valid one wins, in this order:
    ''' AddressEntry.SMTPAddress, Recip.SMTPAddress, Name, AddressEntry.Address, Address. A missing
    ''' AddressEntry or SMTPAddress yields an empty candidate that fails the check. The first read
    ''' of Address is only logged; it is tested later in the chain. An empty string comes back when
    ''' no candidate passes.
    ''' </summary>
    Private Function GetRecipientRdm(Recip As Redemption.RDORecipient) As String
        Dim RetVal = ""

        Dim Flow As String = "a"
        Try
            Dim TestAddress As String = ""

            LogMethod("GetRecipientRdm", True)

            Try
                If Recip.AddressEntry Is Nothing Then
                    Flow &= "b"
                    TestAddress = ""
                ElseIf Recip.AddressEntry.SMTPAddress Is Nothing Then
                    Flow &= "c"
                    TestAddress = ""
                Else
                    Flow &= "d"
                    TestAddress = Recip.AddressEntry.SMTPAddress
                End If
                LogValue("Recip.AddressEntry.SMTPAddress", TestAddress)

                Flow &= "e"
            Catch ex As Exception
                Flow &= "F"
            End Try

            If IsValidEmailFormat(TestAddress) Then RetVal = TestAddress

            Flow &= "g"
            TestAddress = GetRecipSMTPAddressRdm(Recip)
            LogValue("Recip.SMTPAddress", TestAddress)
            If IsValidEmailFormat(TestAddress) AndAlso RetVal = "" Then RetVal = TestAddress

            Flow &= "h"
            TestAddress = GetRecipAddressRdm(Recip)
            LogValue("Recip.Address", TestAddress)

            Flow &= "i"
            TestAddress = GetRecipNameRdm(Recip)
            LogValue("Recip.Name", TestAddress)
            If IsValidEmailFormat(TestAddress) AndAlso RetVal = "" Then RetVal = TestAddress

            Call LogMessage("Start of temporary logging", CLogger.LogCommandType.StandardLog_Command)

            Flow &= "j"
            TestAddress = GetRecipAddressEntryAddressRdm(Recip)
            LogValue("Recip.AddressEntry.Address", TestAddress)
            If IsValidEmailFormat(TestAddress) AndAlso RetVal = "" Then RetVal = TestAddress

            Flow &= "k"
            TestAddress = GetRecipAddressRdm(Recip)
            LogValue("Recip.Address", TestAddress)
            If IsValidEmailFormat(TestAddress) AndAlso RetVal = "" Then RetVal = TestAddress

            Flow &= "l"

            Flow &= "m"
            Return RetVal

        Catch ex As Exception
            Call LogError(ex.Message, "")
            Return ""

        Finally
            LogValue("GetRecipientRdm", RetVal)
            LogMethod("GetRecipientRdm (" & Flow & ")", False)
        End Try
    End Function

    ''' <summary>
    ''' Pulls an address out of an Exchange display name of the form text (address). Only entries
    ''' whose Type equals "ex" and whose name contains both parentheses qualify. Everything from the
    ''' first "(" on is kept, and all parentheses are removed. Example: "Alpha (beta) gamma" becomes
    ''' "beta gamma". Other entries give an empty string.
    ''' </summary>
    Private Function GetExchangeMailAddressOL(Recip As Outlook.AddressEntry) As String
        Try
            If Recip Is Nothing Then
                Return ""
            End If

            If Recip.Type <> "ex" Then
                Return ""
            End If

            Dim RetVal As String = Recip.Name
            If Not (RetVal.Contains("(") And RetVal.Contains(")")) Then
                Return ""
            End If

            RetVal = RetVal.Substring(RetVal.IndexOf("("))

            RetVal = RetVal.Replace("(", "").Replace(")", "")

            Return RetVal

        Catch ex As Exception
            Call LogError(ex.Message, "GetExchangeMailAddressOL")
            Return ""
        End Try
    End Function

    ' Separate functions until it resolves the exchange format address

    Private Function GetRecipSMTPAddressRdm(Recip As Redemption.RDORecipient) As String
        Try
            Return Recip.SMTPAddress
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipSMTPAddressRdm")
            Return ""
        End Try
    End Function

    Private Function GetRecipAddressRdm(Recip As Redemption.RDORecipient) As String
        Try
            Return Recip.Address
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipAddressRdm")
            Return ""
        End Try
    End Function

    Private Function GetRecipAddressOL(Recip As Outlook.Recipient) As String
        Try
            Return Recip.Address
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipAddressOL")
            Return ""
        End Try
    End Function

    Private Function GetRecipNameRdm(Recip As Redemption.RDORecipient) As String
        Try
            Return Recip.Name
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipNameRdm")
            Return ""
        End Try
    End Function

    Private Function GetRecipNameOL(Recip As Outlook.Recipient) As String
        Try
            Return Recip.Name
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipNameOL")
            Return ""
        End Try
    End Function


    Private Function GetRecipAddressEntryAddressRdm(Recip As Redemption.RDORecipient) As String
        Try
            Return Recip.AddressEntry.Address
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipAddressEntryAddressRdm")
            Return ""
        End Try
    End Function
    Private Function GetRecipAddressEntryAddressOL(Recip As Outlook.Recipient) As String
        Try
            Return Recip.AddressEntry.Address
        Catch ex As Exception
            Call LogError(ex.Message, "GetRecipAddressEntryAddressOL")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Diagnostic logging only. It reads three MAPI properties, named by the constants, from the
    ''' recipient's address entry through an Outlook PropertyAccessor and logs each one as text.
    ''' Each read has its own empty handler, so a missing property is skipped silently; only a
    ''' failure to get the accessor is logged as an error.
    ''' </summary>
    Private Sub LogPropertyAccessorRdm(Recip As Redemption.RDORecipient)
        Try
            LogMethod("LogPropertyAccessorRdm", True)
            Dim ResString As String = ""

            Dim PC As Outlook.PropertyAccessor = CObj(Recip.AddressEntry).PropertyAccessor
            Try
                Const PR_REPLY_RECIPIENT_ENTRIES = "http://schemas.microsoft.com/mapi/proptag/0x004F0102"
                ResString = PC.BinaryToString(PC.GetProperty(PR_REPLY_RECIPIENT_ENTRIES))
                LogValue("PR_REPLY_RECIPIENT_ENTRIES", ResString)
            Catch ex As Exception
            End Try

            Try
                Const PR_REPLY_RECIPIENT_NAMES = "http://schemas.microsoft.com/mapi/proptag/0x0050001E"
                ResString = PC.BinaryToString(PC.GetProperty(PR_REPLY_RECIPIENT_NAMES))
                LogValue("PR_REPLY_RECIPIENT_NAMES", ResString)
            Catch ex As Exception
            End Try


            Try
                Const PR_MESSAGE_RECIPIENTS = "http://schemas.microsoft.com/mapi/proptag/0x0E12000D"
                ResString = PC.BinaryToString(PC.GetProperty(PR_MESSAGE_RECIPIENTS))
                LogValue("PR_MESSAGE_RECIPIENTS", ResString)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            Call LogError(ex.Message, "")

        Finally
            LogMethod("LogPropertyAccessorRdm", False)

        End Try
    End Sub

    ''' <summary>
    ''' Outlook-recipient twin of LogPropertyAccessorRdm, reading the same three properties from
    ''' Recipient.AddressEntry with the same silent skipping.
    ''' </summary>
    Private Sub LogPropertyAccessorOL(Recip As Outlook.Recipient)
        Try
            LogMethod("LogPropertyAccessorOL", True)
            Dim ResString As String = ""

            Dim PC As Outlook.PropertyAccessor = Recip.AddressEntry.PropertyAccessor
            Try
                Const PR_REPLY_RECIPIENT_ENTRIES = "http://schemas.microsoft.com/mapi/proptag/0x004F0102"
                ResString = PC.BinaryToString(PC.GetProperty(PR_REPLY_RECIPIENT_ENTRIES))
                LogValue("PR_REPLY_RECIPIENT_ENTRIES", ResString)
            Catch ex As Exception
            End Try

            Try
                Const PR_REPLY_RECIPIENT_NAMES = "http://schemas.microsoft.com/mapi/proptag/0x0050001E"
                ResString = PC.BinaryToString(PC.GetProperty(PR_REPLY_RECIPIENT_NAMES))
                LogValue("PR_REPLY_RECIPIENT_NAMES", ResString)
            Catch ex As Exception
            End Try


            Try
                Const PR_MESSAGE_RECIPIENTS = "http://schemas.microsoft.com/mapi/proptag/0x0E12000D"
                ResString = PC.BinaryToString(PC.GetProperty(PR_MESSAGE_RECIPIENTS))
                LogValue("PR_MESSAGE_RECIPIENTS", ResString)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            Call LogError(ex.Message, "")

        Finally
            LogMethod("LogPropertyAccessorOL", False)

        End Try
    End Sub

#End Region

    Friend Property MyDateTime() As DateTime
        Get
            Return m_MyDateTime
        End Get
        Set(Value As DateTime)
            m_MyDateTime = Value
        End Set
    End Property

    Friend Property MyAttachments() As List(Of M2F_Attachment)
        Get
            Return m_MyAttachments
        End Get
        Set(Value As List(Of M2F_Attachment))
            m_MyAttachments = Value
            If m_MyAttachments Is Nothing Then
                m_MyAttachments = New List(Of M2F_Attachment)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Live Outlook attachment collection of the current item. Mail and reports go through OLMail
    ''' and OLReport, which may look the item up by EntryID, and fall back to a TryCast of the RDO
    ''' attachments; that TryCast gives Nothing when the collection is not an Outlook one. Meetings
    ''' use OLMeeting with no fallback, so a missing meeting object ends in the handler and returns
    ''' Nothing.
    ''' </summary>
    Friend ReadOnly Property Attachments() As Outlook.Attachments
        Get
            Dim Flow As String = "a"
            Try
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        Flow &= "b"
                        ' OLMail can itself resolve the item by EntryID, so the TryCast fallback
                        ' runs only when that lookup also produced nothing.
                        If OLMail Is Nothing Then
                            Flow &= "c"
                            Call LogMessage("TRYCAST! (Mail object in Attachments)", CLogger.LogCommandType.StandardLog_Command)
                            Return TryCast(m_RDOItem.Attachments, Outlook.Attachments)
                        Else
                            Flow &= "d"
                            Return OLMail.Attachments
                        End If

                    Case ObjectType.OutlookMeeting
                        Flow &= "e"
                        Return OLMeeting.Attachments
                    Case ObjectType.OutlookReport
                        Flow &= "f"
                        If OLReport Is Nothing Then
                            Flow &= "g"
                            Call LogMessage("TRYCAST! (Report object in Attachments)", CLogger.LogCommandType.StandardLog_Command)
                            Return (TryCast(m_RDOItem.Attachments, Outlook.Attachments))
                        Else
                            Flow &= "h"
                            Return OLReport.Attachments
                        End If
                    Case Else
                        Flow &= "i"
                        Return Nothing
                End Select
            Catch ex As Exception
                Call LogError(ex.Message, "Attachments (" & Flow & ")")
                Return Nothing
            End Try
        End Get
    End Property

    Friend Property SaveMailAtts() As Boolean
        Get
            Return m_SaveMailAtts
        End Get
        Set(Value As Boolean)
            m_SaveMailAtts = Value
        End Set
    End Property

    Friend Property AttMailPath() As String
        Get
            Return m_AttMailPath
        End Get
        Set(Value As String)
            m_AttMailPath = Value
        End Set
    End Property

    Friend Property AttParentPath() As String
        Get
            Return m_AttParentPath
        End Get
        Set(Value As String)
            m_AttParentPath = Value
        End Set
    End Property

    Friend Property SavedFolderID() As String
        Get
            Return m_FolderID
        End Get
        Set(Value As String)
            m_FolderID = Value
        End Set
    End Property

    Friend Property StoreIDViaFolder() As String
        Get
            Return m_StoreIDViaFolder
        End Get
        Set(Value As String)
            m_StoreIDViaFolder = Value
        End Set
    End Property

    ''' <summary>
    ''' Read live from m_RDOItem on each call. After CopyToTempStore it is the temp store's ID,
    ''' while StoreIDOriginal still holds the source store's ID.
    ''' </summary>
    Friend ReadOnly Property StoreIDViaRDO() As String
        Get
            Return Get_RDOMail_StoreID()
        End Get
    End Property

    Friend Property StoreIDOriginal() As String
        Get
            Return m_OriginalStoreID
        End Get
        Set(Value As String)
            m_OriginalStoreID = Value
        End Set
    End Property

    ''' <summary>
    ''' Tries the Outlook mail or meeting object first, then the RDO item; reports always use the
    ''' RDO value. Nothing converts to DateTime.MinValue, which is what callers get when no object
    ''' exists or reading fails.
    ''' </summary>
    Friend ReadOnly Property SentOn() As Date
        Get
            Try
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            Return olOutlookMailItem.SentOn
                        End If

                    Case ObjectType.OutlookMeeting
                        If Not olOutlookMeetingItem Is Nothing Then
                            Return olOutlookMeetingItem.SentOn
                        End If

                End Select

                If Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.SentOn
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "SentOn")
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same lookup order and default as SentOn, applied to the received time.
    ''' </summary>
    Friend ReadOnly Property ReceivedOn() As Date
        Get
            Try
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            Return olOutlookMailItem.ReceivedTime
                        End If

                    Case ObjectType.OutlookMeeting
                        If Not olOutlookMeetingItem Is Nothing Then
                            Return olOutlookMeetingItem.ReceivedTime
                        End If

                End Select

                If Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.ReceivedTime
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "ReceivedOn")
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Getter: the Outlook mail or meeting setting first, then the RDO one, and finally the default
    ''' Sent Items folder from FolderManipulation. A known item therefore normally gets a folder
    ''' back, and an Unknown type skips straight to the RDO and default steps.
    ''' </summary>
    Friend Property SaveSentMessageFolder() As Outlook.MAPIFolder
        Get
            Dim RetVal As Outlook.MAPIFolder = Nothing
            Try
                If m_CurrentObjectType <> ObjectType.Unknown Then
                    If Not olOutlookMailItem Is Nothing Then
                        Try
                            RetVal = olOutlookMailItem.SaveSentMessageFolder
                        Catch ex As Exception
                        End Try

                    ElseIf Not olOutlookMeetingItem Is Nothing Then
                        Try
                            RetVal = olOutlookMeetingItem.SaveSentMessageFolder
                        Catch ex As Exception
                        End Try

                    End If

                End If

                If RetVal Is Nothing Then
                    If Not m_RDOItem Is Nothing Then
                        Try
                            RetVal = m_RDOItem.SaveSentMessageFolder
                        Catch ex As Exception
                        End Try
                    End If

                End If

                If RetVal Is Nothing Then
                    RetVal = FolderManipulation.GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail, "", True)
                End If

                Return RetVal
            Catch ex As Exception
                Call LogError(ex.Message, "SaveSentMessageFolder Get")
                Return RetVal
            End Try
        End Get

        Set(Value As Outlook.MAPIFolder)
            ' Setter, used only for known types. It writes to the Outlook mail item when there is
            ' one and otherwise to the RDO item, so meetings are never set through their Outlook
            ' object. The values before and after are logged, and each step has its own handler,
            ' so a failed assignment only shows in the flow letters and the log.
            Dim Flow As String = "a"
            Try
                If m_CurrentObjectType <> ObjectType.Unknown Then
                    Flow &= "b"
                    If olOutlookMailItem Is Nothing Then
                        Flow &= "c"
                        If Not m_RDOItem Is Nothing Then
                            Flow &= "d"
                            Try
                                Flow &= "e"
                                Call LogValue("RDOMail.SaveSentMessageFolder (before)", m_RDOItem.SaveSentMessageFolder.FolderPath)
                            Catch ex As Exception
                                Flow &= "F"
                                Call LogError(ex.Message, "SaveSentMessageFolder Set RDOMail 1")
                            End Try

                            Try
                                Flow &= "g"
                                m_RDOItem.SaveSentMessageFolder = Value
                                Flow &= "h"
                                Call LogValue("RDOMail.SaveSentMessageFolder (after)", m_RDOItem.SaveSentMessageFolder.FolderPath)
                            Catch ex As Exception
                                Flow &= "I"
                                Call LogError(ex.Message, "SaveSentMessageFolder Set RDOMail 2")
                            End Try
                        End If
                    Else
                        Flow &= "j"
                        Try
                            Flow &= "k"
                            Call LogValue("OLMailItem.SaveSentMessageFolder (before)", olOutlookMailItem.SaveSentMessageFolder.FolderPath)
                        Catch ex As Exception
                            Flow &= "L"
                        End Try

                        Try
                            Flow &= "m"
                            olOutlookMailItem.SaveSentMessageFolder = Value
                            Flow &= "n"

                            Call LogValue("OLMailItem.SaveSentMessageFolder (after)", olOutlookMailItem.SaveSentMessageFolder.FolderPath)
                        Catch ex As Exception
                            Flow &= "O"
                        End Try
                    End If
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "SaveSentMessageFolder Set (" & Flow & ")")
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Stored as given, Nothing included; the setter only adds logging of the folder path.
    ''' </summary>
    Friend Property ItemDefaultSaveSentMessageFolder As Outlook.MAPIFolder
        Get
            Return m_DefaultSaveSentMessageFolder
        End Get
        Set(value As Outlook.MAPIFolder)
            Try
                If value Is Nothing Then
                    LogValue("ItemDefaultSaveSentMessageFolder [SET]", "Nothing")
                Else
                    LogValue("ItemDefaultSaveSentMessageFolder [SET]", value.FolderPath)
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "ItemDefaultSaveSentMessageFolder [SET]")
            End Try
            m_DefaultSaveSentMessageFolder = value
        End Set
    End Property

    ''' <summary>
    ''' The Outlook mail's To line wins. OnlyOLMailItem returns an empty string instead of falling
    ''' back to the RDO item.
    ''' </summary>
    Friend ReadOnly Property MyTo(Optional OnlyOLMailItem As Boolean = False) As String
        Get
            Try
                If Not olOutlookMailItem Is Nothing Then
                    Return olOutlookMailItem.To
                End If

                If OnlyOLMailItem Then
                    Return ""
                End If

                If Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.To
                End If

                Return ""
            Catch ex As Exception
                Call LogError(ex.Message, "MyTo")
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same order and OnlyOLMailItem rule as MyTo, for the CC line.
    ''' </summary>
    Friend ReadOnly Property MyCC(Optional OnlyOLMailItem As Boolean = False) As String
        Get
            Try
                If Not olOutlookMailItem Is Nothing Then
                    Return olOutlookMailItem.CC
                End If

                If OnlyOLMailItem Then
                    Return ""
                End If

                If Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.CC
                End If

                Return ""
            Catch ex As Exception
                Call LogError(ex.Message, "MyCC")
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same order and OnlyOLMailItem rule as MyTo, for the BCC line.
    ''' </summary>
    Friend ReadOnly Property MyBCC(Optional OnlyOLMailItem As Boolean = False) As String
        Get
            Try
                If Not olOutlookMailItem Is Nothing Then
                    Return olOutlookMailItem.BCC
                End If

                If OnlyOLMailItem Then
                    Return ""
                End If

                If Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.BCC
                End If

                Return ""
            Catch ex As Exception
                Call LogError(ex.Message, "MyBCC")
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The first object that exists answers, in the order mail, meeting, report, RDO, regardless of
    ''' the current type. There is no handler, so a COM error reaches the caller.
    ''' </summary>
    Friend ReadOnly Property Conversation_Index As String
        Get
            If Not olOutlookMailItem Is Nothing Then
                Return olOutlookMailItem.ConversationIndex
            ElseIf Not olOutlookMeetingItem Is Nothing Then
                Return olOutlookMeetingItem.ConversationIndex
            ElseIf Not olOutlookReportItem Is Nothing Then
                Return olOutlookReportItem.ConversationIndex
            ElseIf Not m_RDOItem Is Nothing Then
                Return m_RDOItem.ConversationIndex
            Else
                Return ""
            End If

        End Get
    End Property

    ''' <summary>
    ''' Same order and error behaviour as Conversation_Index.
    ''' </summary>
    Friend ReadOnly Property Conversation_Topic As String
        Get
            If Not olOutlookMailItem Is Nothing Then
                Return olOutlookMailItem.ConversationTopic
            ElseIf Not olOutlookMeetingItem Is Nothing Then
                Return olOutlookMeetingItem.ConversationTopic
            ElseIf Not olOutlookReportItem Is Nothing Then
                Return olOutlookReportItem.ConversationTopic
            ElseIf Not m_RDOItem Is Nothing Then
                Return m_RDOItem.ConversationTopic
            Else
                Return ""
            End If
        End Get
    End Property

    Friend Property NewName() As String
        Get
            Return m_NewName
        End Get
        Set(Value As String)
            m_NewName = Value
        End Set
    End Property

    Friend Property AttsDiffPath() As Boolean
        Get
            Return m_AttsDiffPath
        End Get
        Set(Value As Boolean)
            m_AttsDiffPath = Value
        End Set
    End Property

    Friend Property AttsDiffSaveMail() As Boolean
        Get
            Return m_AttsDiffSaveMail
        End Get
        Set(Value As Boolean)
            m_AttsDiffSaveMail = Value
        End Set
    End Property

    Friend Property AttsDiffSaveParent() As Boolean
        Get
            Return m_AttsDiffSaveParent
        End Get
        Set(Value As Boolean)
            m_AttsDiffSaveParent = Value
        End Set
    End Property

    Friend Property AttsDiffPathMail() As String
        Get
            Return m_AttsDiffPathMail
        End Get
        Set(Value As String)
            m_AttsDiffPathMail = Value
        End Set
    End Property

    Friend Property AttsDiffPathParent() As String
        Get
            Return m_AttsDiffPathParent
        End Get
        Set(Value As String)
            m_AttsDiffPathParent = Value
        End Set
    End Property

    Friend Property NameMailNew() As String
        Get
            Return m_NameMailNew
        End Get
        Set(Value As String)
            m_NameMailNew = Value
        End Set
    End Property

    Friend Property NameParentNew() As String
        Get
            Return m_NameParentNew
        End Get
        Set(Value As String)
            m_NameParentNew = Value
        End Set
    End Property

    Friend Property RemoveFromOL() As Boolean
        Get
            Return m_RemoveFromOL
        End Get
        Set(Value As Boolean)
            m_RemoveFromOL = Value
        End Set
    End Property

    Friend Property RemoveAtts() As Boolean
        Get
            Return m_RemoveAtts
        End Get
        Set(Value As Boolean)
            m_RemoveAtts = Value
        End Set
    End Property

    Friend Property IMAPStoreID() As String
        Get
            Return m_IMAPStoreID
        End Get
        Set(Value As String)
            m_IMAPStoreID = Value
        End Set
    End Property

    Friend Property SaveAsMsgMail() As Boolean
        Get
            Return m_SaveAsMsgMail
        End Get
        Set(Value As Boolean)
            m_SaveAsMsgMail = Value
        End Set
    End Property

    Friend Property SaveAsMsgParent() As Boolean
        Get
            Return m_SaveAsMsgParent
        End Get
        Set(Value As Boolean)
            m_SaveAsMsgParent = Value
        End Set
    End Property

    Friend Property PrintMail() As Boolean
        Get
            Return m_PrintMail
        End Get
        Set(Value As Boolean)
            m_PrintMail = Value
        End Set
    End Property

    ''' <summary>
    ''' Refuses to print while the stored status is Unknown. It reads the field, so MailStatus or
    ''' SetMailStatus must have run first. It prints through the Outlook mail object when there is
    ''' one, otherwise through the RDO item, and returns False when neither exists or printing
    ''' throws.
    ''' </summary>
    Friend Function PrintOLMail() As Boolean
        Try
            If m_M2F_MailStatus = M2F_MailStatus.Unknown Then
                Return False
            End If

            If Not olOutlookMailItem Is Nothing Then
                olOutlookMailItem.PrintOut()
                Return True

            ElseIf Not m_RDOItem Is Nothing Then
                m_RDOItem.PrintOut()
                Return True

            Else
                Return False
            End If

        Catch ex As Exception
            Call LogError(ex.Message, "PrintOLMail")
            Return False
        End Try
    End Function

    Friend Property IsDemo() As Boolean
        Get
            Return m_IsDemo
        End Get
        Set(Value As Boolean)
            m_IsDemo = Value
        End Set
    End Property

    Friend Property IsEasy() As Boolean
        Get
            Return m_IsEasy
        End Get
        Set(Value As Boolean)
            m_IsEasy = Value
        End Set
    End Property

    Friend Property IsFull() As Boolean
        Get
            Return m_IsFull
        End Get
        Set(Value As Boolean)
            m_IsFull = Value
        End Set
    End Property

    Friend Property SaveAttsParent() As Boolean
        Get
            Return m_SaveAttsParent
        End Get
        Set(Value As Boolean)
            m_SaveAttsParent = Value
        End Set
    End Property

    Friend Property ShowReFw() As Boolean
        Get
            Return m_ShowReFw
        End Get
        Set(Value As Boolean)
            m_ShowReFw = Value
        End Set
    End Property

    Friend Property ShowAtts() As Boolean
        Get
            Return m_ShowAtts
        End Get
        Set(Value As Boolean)
            m_ShowAtts = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the subject cached by FillProps or set by a caller. For items not loaded from a .msg
    ''' file, SaveAs writes this value into the RDO subject before saving, so a change made here
    ''' ends up in the saved file.
    ''' </summary>
    Friend Property MySubject(Optional GetCached As Boolean = False) As String
        Get
            Return m_MySubject
        End Get

        Set(Value As String)
            m_MySubject = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the subject live, from the Outlook mail object when there is one and otherwise from
    ''' the RDO item, without using the cached MySubject.
    ''' </summary>
    Friend ReadOnly Property OutlookSubject() As String
        Get
            Try

                If Not OLMail Is Nothing Then
                    Return OLMail.Subject
                ElseIf Not m_RDOItem Is Nothing Then
                    Return m_RDOItem.Subject
                Else
                    Return ""
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "M2F_Mail.OutlookSubject")
                Return ""
            End Try
        End Get
    End Property

    Friend Property SaveAsXml() As Boolean
        Get
            Return m_SaveAsXml
        End Get
        Set(Value As Boolean)
            m_SaveAsXml = Value
        End Set
    End Property

    ''' <summary>
    ''' Marks the item read by clearing UnRead on the typed object of the current type, writing only
    ''' when UnRead is set. Returns True even when there was no object to change; only an exception
    ''' gives False.
    ''' </summary>
    Public Function IsRead() As Boolean

        Try

            Select Case m_CurrentObjectType
                Case ObjectType.OutlookEmail
                    If Not olOutlookMailItem Is Nothing Then
                        If olOutlookMailItem.UnRead Then olOutlookMailItem.UnRead = False
                    End If

                Case ObjectType.OutlookReport
                    If Not olOutlookReportItem Is Nothing Then
                        If olOutlookReportItem.UnRead Then olOutlookReportItem.UnRead = False
                    End If

                Case ObjectType.OutlookMeeting
                    If Not olOutlookMeetingItem Is Nothing Then
                        If olOutlookMeetingItem.UnRead Then olOutlookMeetingItem.UnRead = False
                    End If

            End Select

            Return True

        Catch ex As Exception
            Call LogError(ex.Message, "IsRead")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the typed Outlook object of the current type and then the RDO item. After
    ''' CopyToTempStore, m_RDOItem is the temp copy, so the RDO delete removes that copy. An
    ''' exception in the first delete skips the second and is only logged.
    ''' </summary>
    Public Sub Delete()

        Try

            Select Case m_CurrentObjectType
                Case ObjectType.OutlookEmail
                    If Not olOutlookMailItem Is Nothing Then
                        olOutlookMailItem.Delete()
                    End If

                Case ObjectType.OutlookReport
                    If Not olOutlookReportItem Is Nothing Then
                        olOutlookReportItem.Delete()
                    End If

                Case ObjectType.OutlookMeeting
                    If Not olOutlookMeetingItem Is Nothing Then
                        olOutlookMeetingItem.Delete()
                    End If

            End Select

            If Not m_RDOItem Is Nothing Then
                m_RDOItem.Delete()
            End If
        Catch ex As Exception
            Call LogError(ex.Message, "Delete")
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Clears ErrorMsg. Both Make overloads call the private variant first, so a message always
    ''' belongs to the latest build.
    ''' </summary>
    Friend Sub ErrorReset()
        m_ErrorReset()
    End Sub

    Private Sub m_ErrorReset()
        m_ErrorMsg = ""
    End Sub

    ''' <summary>
    ''' Hands the report, meeting, mail and RDO objects to M2FMain.KillObject in that order. An
    ''' exception stops the rest, and the flow letter in the log shows how far it got.
    ''' </summary>
    Friend Sub KillAllObjects()
        Dim Flow As String = "a"

        Try

            M2FMain.KillObject(olOutlookReportItem, False)
            Flow &= "b"
            M2FMain.KillObject(olOutlookMeetingItem, False)
            Flow &= "c"
            M2FMain.KillObject(olOutlookMailItem, False)
            Flow &= "d"
            M2FMain.KillObject(m_RDOItem, False)
            Flow &= "e"

        Catch ex As Exception
            Call LogError(ex.Message, "M2F_Mail.KillAllObjects (" & Flow & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing unless the type is OutlookEmail. Otherwise it returns the cached mail object
    ''' or, if there is none, looks the item up through the MAPI namespace by the RDO item's current
    ''' EntryID and store ID. This refreshes m_RDOItem_EntryID, and also m_RDOItem_StoreID when an
    ''' EntryID exists. An item without an EntryID is TryCast from the RDO object instead. The
    ''' result is cached in olOutlookMailItem.
    ''' </summary>
    Friend ReadOnly Property OLMail() As Outlook.MailItem
        Get

            Try
                If m_CurrentObjectType <> ObjectType.OutlookEmail Then
                    Return Nothing
                End If

                If Not olOutlookMailItem Is Nothing Then
                    Return olOutlookMailItem

                Else
                    m_RDOItem_EntryID = Get_RDOMail_EntryID()
                    If m_RDOItem_EntryID <> "" Then
                        m_RDOItem_StoreID = Get_RDOMail_StoreID()
                        olOutlookMailItem = CType(FolderManipulation.getMAPI().GetItemFromID(m_RDOItem_EntryID, m_RDOItem_StoreID), Outlook.MailItem)
                    Else
                        Call LogMessage("TRYCAST! (Mail object in x0383)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookMailItem = TryCast(m_RDOItem, Outlook.MailItem)
                    End If
                    Return olOutlookMailItem
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "Property M2F_Mail>x0383")
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Like OLMail but for reports, and without a type check. It attempts the lookup for any item,
    ''' and a failing cast to ReportItem is caught and returns Nothing.
    ''' </summary>
    Friend ReadOnly Property OLReport() As Outlook.ReportItem
        Get
            Try
                If Not olOutlookReportItem Is Nothing Then
                    Return olOutlookReportItem
                Else
                    m_RDOItem_EntryID = Get_RDOMail_EntryID()
                    If m_RDOItem_EntryID <> "" Then
                        m_RDOItem_StoreID = Get_RDOMail_StoreID()
                        olOutlookReportItem = CType(FolderManipulation.getMAPI().GetItemFromID(m_RDOItem_EntryID, m_RDOItem_StoreID), Outlook.ReportItem)
                    Else
                        Call LogMessage("TRYCAST! (Report object in OLReport)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookReportItem = TryCast(m_RDOItem, Outlook.ReportItem)
                    End If
                    Return olOutlookReportItem
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "Property M2F_Mail>OLReport")
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Meeting counterpart of OLReport, also without a type check; failures are logged and return
    ''' Nothing.
    ''' </summary>
    Friend ReadOnly Property OLMeeting() As Outlook.MeetingItem
        Get
            Try
                If Not olOutlookMeetingItem Is Nothing Then
                    Return olOutlookMeetingItem
                Else
                    m_RDOItem_EntryID = Get_RDOMail_EntryID()
                    If m_RDOItem_EntryID <> "" Then
                        m_RDOItem_StoreID = Get_RDOMail_StoreID()
                        olOutlookMeetingItem = CType(FolderManipulation.getMAPI().GetItemFromID(m_RDOItem_EntryID, m_RDOItem_StoreID), Outlook.MeetingItem)
                    Else
                        Call LogMessage("TRYCAST! (Meeting object in OLMeeting)", CLogger.LogCommandType.StandardLog_Command)
                        olOutlookMeetingItem = TryCast(m_RDOItem, Outlook.MeetingItem)
                    End If
                    Return olOutlookMeetingItem
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "Property M2F_Mail>OLMeeting")
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The archive ID kept in the item's user properties through UserPropsModule, or NoID when the
    ''' type is Unknown or no ID exists.
    ''' </summary>
    Friend ReadOnly Property SavedArchiveID As Integer
        Get
            If m_CurrentObjectType <> ObjectType.Unknown Then
                If UserPropsModule.existsID(Me) Then
                    Return UserPropsModule.getID(Me)
                Else
                    Return NoID
                End If
            Else
                Return NoID
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sentinel for "no archive ID": -2 in a trial version and -1 otherwise, so callers must
    ''' compare against NoID rather than a fixed number.
    ''' </summary>
    Friend ReadOnly Property NoID As Integer
        Get
            If PublicValues.IsTrialVersion Then
                Return -2
            Else
                Return -1
            End If
        End Get
    End Property


    'Don't perform adaptatons to this function as it is in use in the migration
    Friend Function SenderDomainKnown() As Boolean
        ' Returns True for a sender treated as internal. A sender address containing /o or /cn=,
        ' in any case, counts as internal at once. Otherwise the part GetFromWhereRev returns for
        ' "@" is compared, ignoring case through InSArray, with the semicolon-separated list from
        ' M2FLib.GetBedrijfsExtensie; an empty list gives False. A missing RDO item, or any other
        ' exception, gives False.
        Try
            LogMethod("SenderDomainKnown", True)
            Dim SenderAddress As String = ""
            If m_RDOItem.Sender IsNot Nothing Then
                SenderAddress = m_RDOItem.Sender.Address
            End If
            LogValue("SenderAddress", SenderAddress)

            If SenderAddress.ToLower.Contains("/o") Or SenderAddress.ToLower.Contains("/cn=") Then
                LogMessage("Sender has company exchange address so this is an internal mail", CLogger.LogCommandType.StandardLog_Command)
                Return True
            End If

            Dim AddressDomain As String = StringManipulations.GetFromWhereRev(SenderAddress, "@", True)
            LogValue("AddressDomain", AddressDomain)
            LogValue("GetBedrijfsExtensie", M2FLib.GetBedrijfsExtensie())
            If M2FLib.GetBedrijfsExtensie() = "" Then
                SenderDomainKnown = False
                Exit Function
            Else
                ' Split keeps empty pieces: a list of two entries with a trailing semicolon gives
                ' three elements, the last one empty, which InSArray skips.
                Dim OwnDomains() As String = Split(M2FLib.GetBedrijfsExtensie(), ";")
                LogMessage("After OwnDomains", CLogger.LogCommandType.StandardLog_Command)
                SenderDomainKnown = InSArray(AddressDomain, OwnDomains)
            End If

        Catch ex As Exception
            Call LogError(ex.Message, "")
            Return False
        Finally
            LogMethod("SenderDomainKnown", False)

        End Try
    End Function

    ''' <summary>
    ''' Membership test that ignores case, skips entries that are blank after trimming, and stops at
    ''' the first match. Any exception gives False.
    ''' </summary>
    Private Function InSArray(ByRef SElement As String, ByRef SArray() As String) As Boolean
        Try
            Dim ArrayIndex As Int16
            Dim RetVal As Boolean = False

            For ArrayIndex = LBound(SArray) To UBound(SArray) - LBound(SArray)
                If Not Trim(SArray(ArrayIndex)) Like "" Then
                    If StrComp(SArray(ArrayIndex), SElement, vbTextCompare) = 0 Then
                        RetVal = True
                    End If
                End If
                If RetVal Then
                    Exit For
                End If
            Next

            Return RetVal
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the TypPostBoekInfo reference stored in the item's user properties. An empty
    ''' reference comes back when the type is Unknown, when LanReg.REG.UseDB is off, or when a split
    ''' database has no central database set. An existing reference is returned as is, unless it is
    ''' empty or MakeNewRef is True; then it is deleted and a new one is added from NewRefString. An
    ''' item without a reference gets one added.
    ''' </summary>
    Friend ReadOnly Property Reference(Optional MakeNewRef As Boolean = False, Optional NewRefString As String = "") As TypPostBoekInfo
        Get
            Dim Flow As String = "a"
            Try
                If m_CurrentObjectType = ObjectType.Unknown Then
                    Return EmptyReference()
                End If
                Flow &= "b"
                If Not LanReg.REG.UseDB Then
                    Return EmptyReference()
                End If
                Flow &= "c"
                If PublicValues.pSplitDB Then
                    If m_CentralDB = "" Then
                        Return EmptyReference()
                    End If
                End If
                Flow &= "d"
                If UserPropsModule.existsReference(Me) Then

                    LogValue("existsReference", "True")

                    If UserPropsModule.IsEmptyReference(Me) Or MakeNewRef Then
                        Flow &= "e"
                        UserPropsModule.DeleteReference(Me)
                        LogMessage("Delete Ref en Add Ref", CLogger.LogCommandType.StandardLog_Command)
                        Return UserPropsModule.addReference(Me, NewRefString)
                    End If
                    Flow &= "f"

                    LogMessage("Get Ref", CLogger.LogCommandType.StandardLog_Command)
                    Return UserPropsModule.getReference(Me)

                Else

                    LogValue("existsReference", "False")
                    LogMessage("Add Ref", CLogger.LogCommandType.StandardLog_Command)
                    Return UserPropsModule.addReference(Me, NewRefString)

                End If

            Catch ex As Exception
                Call LogError(ex.Message, "Reference (" & Flow & ")")
                Return EmptyReference()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Assigns through the implicit function-name variable, so the caller gets a structure whose
    ''' three fields are empty strings.
    ''' </summary>
    Private Function EmptyReference() As TypPostBoekInfo

        EmptyReference.AchterRef = ""
        EmptyReference.Referentie = ""
        EmptyReference.VoorloopRef = ""

    End Function

    ''' <summary>
    ''' Returns NoID for an Unknown type or a .msg-file item. Force always adds a new ID. Otherwise
    ''' an existing ID is reused, and an ID is added only when none exists. addID receives -1 in
    ''' both add cases, and any exception yields NoID.
    ''' </summary>
    Friend Function MakeArchiveID(Optional ByRef Force As Boolean = False) As Integer
        Try
            If m_CurrentObjectType = ObjectType.Unknown Then
                Return NoID
            End If

            If m_IsMsgFile Then
                Return NoID
            End If

            If Force Then
                Return UserPropsModule.addID(Me, -1)
            End If

            If UserPropsModule.existsID(Me) Then
                Return UserPropsModule.getID(Me)
            End If
            Return UserPropsModule.addID(Me, -1)

        Catch ex As Exception
            Call LogError(ex.Message, "MakeArchiveID [M2F_Mail]")
            Return NoID
        End Try
    End Function


    ''' <summary>
    ''' Moves the typed object of the current type to DestFldr and returns what Outlook's Move
    ''' returns, or Nothing. A failing mail move is caught locally (flow 2) and also gives Nothing,
    ''' while failures for reports and meetings reach the outer handler. This method does not touch
    ''' m_RDOItem or the cached IDs.
    ''' </summary>
    Friend Function Move(ByRef DestFldr As Outlook.MAPIFolder) As Object
        Dim Flow As String = "a"
        Try
            LogMethod("Move", True)

            Flow &= "b"
            Select Case m_CurrentObjectType
                Case ObjectType.OutlookEmail

                    Flow &= "c"
                    If Not olOutlookMailItem Is Nothing Then
                        Flow &= "d"
                        Try
                            Dim MovedItem As Object = olOutlookMailItem.Move(DestFldr)
                            Flow &= "1"
                            Return MovedItem
                        Catch ex As Exception
                            Flow &= "2"
                        End Try
                    End If

                Case ObjectType.OutlookReport
                    Flow &= "e"
                    If Not olOutlookReportItem Is Nothing Then Return olOutlookReportItem.Move(DestFldr)

                Case ObjectType.OutlookMeeting
                    Flow &= "f"
                    If Not olOutlookMeetingItem Is Nothing Then Return olOutlookMeetingItem.Move(DestFldr)
            End Select

            Return Nothing

        Catch ex As Exception
            Call LogError(ex.Message, "")
            Return Nothing
        Finally
            LogMethod("Move (" & Flow & ")", False)

        End Try
    End Function

    ''' <summary>
    ''' Writes the RDO item to FullName as a Unicode .msg file. FullName is cleaned with
    ''' ApplyAllowedChars, and since it is ByRef the caller sees the cleaned name. An existing file
    ''' is made writable and deleted; if it still exists, the save is skipped with an error logged.
    ''' An Unknown type does nothing at all. With no RDO item, the old file is still deleted but
    ''' nothing is written.
    ''' </summary>
    Friend Sub SaveAs(ByRef FullName As String)
        Dim Flow As String = "a"

        Try
            LogMethod("SaveAs", True)
            If m_CurrentObjectType = ObjectType.Unknown Then
                Flow &= "b"
                Call LogMessage("m_CurrentObjectType Unknown! ([err]?)", CLogger.LogCommandType.StandardLog_Command)
                Exit Sub
            End If

            ' Resolved once per instance. The SaveAsType registry value is converted with CInt
            ' when present; when it is absent, the type becomes olMSGUnicode. The log line shows
            ' both the enum name and its number.
            If m_SaveAsType = -1 Then
                Flow &= "c"
                Dim SType As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SaveAsType", "")
                If SType <> "" Then
                    Flow &= "d"
                    m_SaveAsType = CInt(SType)
                End If
                If m_SaveAsType = -1 Then
                    Flow &= "e"
                    m_SaveAsType = Redemption.rdoSaveAsType.olMSGUnicode
                End If
                Call LogMessage("SaveAsType = " & m_SaveAsType.ToString & " (" & (CInt(m_SaveAsType) * 1).ToString & ")", CLogger.LogCommandType.StandardLog_Command)
            End If

            FullName = PublicValues.ApplyAllowedChars(FullName)

            Flow &= "f"
            ' The read-only attribute is cleared with ClearReadOnlyNew, then ClearReadOnlyFSO,
            ' then ClearReadOnly, stopping at the first success. The attribute is then checked
            ' again, and the file is deleted here only if it is no longer read-only.
            If System.IO.File.Exists(FullName) Then
                Flow &= "g"
                Dim isReadOnlyFSO As Boolean = FileSystemManipulation.isReadOnly(FullName)
                LogValue("isReadOnlyFSO (1)", isReadOnlyFSO.ToString)
                If isReadOnlyFSO Then
                    Flow &= "h"
                    Call LogMessage("Remove ReadOnly attribute...", CLogger.LogCommandType.StandardLog_Command)
                    Dim ReadOnlyCleared As Boolean = FileSystemManipulation.ClearReadOnlyNew(FullName)
                    If Not ReadOnlyCleared Then
                        ReadOnlyCleared = FileSystemManipulation.ClearReadOnlyFSO(FullName)
                    End If

                    If Not ReadOnlyCleared Then
                        Flow &= "i"
                        Call LogMessage("Not successful using both 'ClearReadOnlyNew' and 'ClearReadOnlyFSO'", CLogger.LogCommandType.StandardLog_Command)

                        If Not FileSystemManipulation.ClearReadOnly(FullName) Then
                            Flow &= "j"
                            Call LogMessage("Not successful using 'ClearReadOnly'", CLogger.LogCommandType.StandardLog_Command)
                        End If

                    End If

                    isReadOnlyFSO = FileSystemManipulation.isReadOnly(FullName)
                    Flow &= "k"
                    LogValue("isReadOnlyFSO (2)", isReadOnlyFSO.ToString)
                End If

                If Not isReadOnlyFSO Then
                    Flow &= "l"
                    Kill(FullName)
                    Flow &= "m"
                End If
            End If

            Flow &= "n"
            ' A read-only file that could not be cleared reaches this Kill, which throws. The
            ' outer handler logs it, and nothing is saved.
            If System.IO.File.Exists(FullName) Then
                Flow &= "o"
                Kill(FullName)
                Flow &= "p"
            End If

            If System.IO.File.Exists(FullName) Then
                Flow &= "q"
                Call LogError("File not removed (" & FullName & ")", "")

            Else
                If Not m_RDOItem Is Nothing Then
                    Flow &= "r"
                    SaveProcedures.RenameVariableToM2F(FullName)
                    Flow &= "s"

                    ' The cached subject is written only into stored, non-blacklisted items. A
                    ' .msg-file item keeps the subject it was loaded with, and a failing write is
                    ' ignored.
                    If Not m_IsMsgFile Then
                        Try
                            If Not M2FMain.BlackListed(m_RDOItem) Then
                                m_RDOItem.Subject = m_MySubject
                            End If
                        Catch ex As Exception

                        End Try

                    End If

                    m_RDOItem.SaveAs(FullName, Outlook.OlSaveAsType.olMSGUnicode)
                    Flow &= "t"
                Else
                    Flow &= "u"

                End If
            End If

        Catch ex As Exception
            Call LogError(ex.Message, "")
        Finally
            LogMethod("SaveAs (" & Flow & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Only the typed Outlook objects can answer. With none for the current type it returns False,
    ''' which makes a caller treat the item as unsaved.
    ''' </summary>
    Friend ReadOnly Property Saved() As Boolean
        Get
            Try
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            Return olOutlookMailItem.Saved
                        End If

                    Case ObjectType.OutlookReport
                        If Not olOutlookReportItem Is Nothing Then
                            Return olOutlookReportItem.Saved
                        End If

                    Case ObjectType.OutlookMeeting
                        If Not olOutlookMeetingItem Is Nothing Then
                            Return olOutlookMeetingItem.Saved
                        End If
                End Select

                Return False

            Catch ex As Exception
                Call LogError(ex.Message, "Saved [M2F_Mail]")
                Return False
            End Try
        End Get

    End Property

#Region "BodyHTML"
    Friend WriteOnly Property OriginalBody As String
        Set(value As String)
            m_OriginalBody = value
        End Set
    End Property

    Friend WriteOnly Property LatestBody As String
        Set(value As String)
            m_LatestBody = value
        End Set
    End Property

    ''' <summary>
    ''' Getter: the Outlook mail HTML is read first, then the RDO HTML overwrites it whenever an RDO
    ''' item exists, so the RDO value wins. Setter: writes the value to both objects, keeping them
    ''' in step.
    ''' </summary>
    Friend Property HTMLBody() As String
        Get
            Try
                m_HTMLBody = ""

                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            m_HTMLBody = olOutlookMailItem.HTMLBody
                        End If

                    Case ObjectType.OutlookReport

                    Case ObjectType.OutlookMeeting

                End Select
                If Not m_RDOItem Is Nothing Then
                    m_HTMLBody = m_RDOItem.HTMLBody
                End If

                Return m_HTMLBody
            Catch ex As Exception
                Call LogError(ex.Message, "HTMLBody [GET]")
                Return ""
            End Try
        End Get

        Set(ByVal Value As String)
            Try
                m_HTMLBody = Value
                If m_CurrentObjectType = ObjectType.OutlookEmail Then
                    If Not olOutlookMailItem Is Nothing Then
                        olOutlookMailItem.HTMLBody = m_HTMLBody
                    End If
                End If
                If Not m_RDOItem Is Nothing Then
                    m_RDOItem.HTMLBody = m_HTMLBody
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "HTMLBody [SET]")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The typed object's body is read first. A non-Nothing RDO body that differs replaces it, so
    ''' the RDO text wins whenever it exists. Errors give an empty string.
    ''' </summary>
    Friend ReadOnly Property Body() As String
        Get
            Try
                m_Body = ""
                Select Case m_CurrentObjectType
                    Case ObjectType.OutlookEmail
                        If Not olOutlookMailItem Is Nothing Then
                            m_Body = olOutlookMailItem.Body
                        End If

                    Case ObjectType.OutlookReport
                        If Not olOutlookReportItem Is Nothing Then
                            m_Body = olOutlookReportItem.Body
                        End If

                    Case ObjectType.OutlookMeeting
                        If Not olOutlookMeetingItem Is Nothing Then
                            m_Body = olOutlookMeetingItem.Body
                        End If

                End Select
                If Not m_RDOItem Is Nothing Then
                    If Not m_RDOItem.Body Is Nothing Then
                        If m_Body <> m_RDOItem.Body Then
                            m_Body = m_RDOItem.Body
                        End If
                    End If
                End If
            Catch ex As Exception
                Call LogError(ex.Message, "Body [GET]")
                m_Body = ""
            End Try
            Return m_Body

        End Get
    End Property
#End Region
    ''' <summary>
    ''' True only when the Outlook mail item has a send account whose SMTP address
    ''' M2FMain.IsExchangeAccount recognises. Reports, meetings and items known only through RDO
    ''' always give False here.
    ''' </summary>
    Friend ReadOnly Property IsExchange() As Boolean
        Get
            Try
                If Not olOutlookMailItem Is Nothing Then
                    If Not olOutlookMailItem.SendUsingAccount Is Nothing Then
                        Try
                            If M2FMain.IsExchangeAccount(olOutlookMailItem.SendUsingAccount.SmtpAddress) Then
                                Return True
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
                Return False
            Catch ex As Exception
                Call LogError(ex.Message, "Property IsExchange")
                Return False
            End Try
        End Get
    End Property
    ''' <summary>
    ''' With DontSaveMail, nothing is saved: a log line names the reason and True comes back.
    ''' Otherwise the typed object of the current type is saved only when it is not Saved or
    ''' ForceSave is set. Mail goes through EmailBewerkingen.EMailSave, whose result is returned;
    ''' reports and meetings go through M2FMain helpers, after which True is returned. A missing
    ''' typed object also gives True.
    ''' </summary>
    Friend Function Save(Optional DontSaveMail As Boolean = False, Optional ForceSave As Boolean = False) As Boolean
        Try
            If DontSaveMail Then
                If m_AccountType = AccountType.ExchangeNoncached Then
                    LogMessage(">>Exchange > [IsEXMail or IsMsgFile, not saved!]", CLogger.LogCommandType.StandardLog_Command)

                ElseIf m_IsMsgFile Then
                    LogMessage("[IsMsgFile, not saved!]", CLogger.LogCommandType.StandardLog_Command)

                Else
                    LogMessage("[not saved!]", CLogger.LogCommandType.StandardLog_Command)
                End If
                Return True
            End If

            Select Case m_CurrentObjectType
                Case ObjectType.OutlookEmail
                    If Not olOutlookMailItem Is Nothing Then
                        If Not olOutlookMailItem.Saved Or ForceSave Then
                            Return EmailBewerkingen.EMailSave(Me, ForceSave, False)
                        End If
                    End If

                Case ObjectType.OutlookReport
                    If Not olOutlookReportItem Is Nothing Then
                        If Not olOutlookReportItem.Saved Or ForceSave Then
                            M2FMain.SaveReportItem(Me, "x")
                        End If
                    End If

                Case ObjectType.OutlookMeeting
                    If Not olOutlookMeetingItem Is Nothing Then
                        If Not olOutlookMeetingItem.Saved Or ForceSave Then
                            M2FMain.SaveMeetingItem(Me, "x")
                        End If
                    End If

            End Select

            Return True
        Catch ex As Exception
            Call LogError(ex.Message, "SaveMail [M2F_Mail]")
            Return False
        End Try
    End Function


#Region "Declare eigen properties or functions"

    ''' <summary>
    ''' Caches values from m_RDOItem that later members rely on; with no RDO item nothing changes.
    ''' The order is: entry and store IDs; the sender, as the first valid address among
    ''' SenderEmailAddress, Sender.SMTPAddress and the account's current user; every recipient; then
    ''' the received time and subject. An exception in the recipient loop or after it skips the
    ''' remaining steps and is logged with the flow letters.
    ''' </summary>
    Private Sub FillProps()
        Dim Flow As String = "a"
        Try
            If m_RDOItem Is Nothing Then Exit Sub

            With m_RDOItem
                Try

                    m_RDOItem_EntryID = .EntryID
                    Flow &= "0"
                    If Not .Store Is Nothing Then
                        Flow &= "1"
                        m_RDOItem_StoreID = .Store.EntryID
                    End If

                Catch ex As Exception
                    Flow &= "2"
                End Try

                Try
                    Flow &= "b"
                    m_MySender = .SenderEmailAddress
                    If IsValidEmailFormat(m_MySender) = False Then
                        m_MySender = ""
                    End If
                    Flow &= "x"
                Catch ex As Exception
                    Flow &= "X"
                End Try

                If m_MySender = "" Then
                    Try
                        Flow &= "c"
                        If Not m_RDOItem.Sender Is Nothing Then
                            Flow &= "1"
                            m_MySender = m_RDOItem.Sender.SMTPAddress
                            If IsValidEmailFormat(m_MySender) = False Then
                                m_MySender = ""
                            End If
                        End If
                        Flow &= "d"
                    Catch ex As Exception
                        Flow &= "E"
                    End Try
                End If

                ' Last sender fallback: reads the current user of the RDO item's account. An
                ' invalid result leaves the sender empty, and MySender fills it later on demand.
                If m_MySender = "" Then
                    Try
                        Flow &= "c"
                        If Not m_RDOItem.Account Is Nothing Then
                            Flow &= "2"
                            m_MySender = m_RDOItem.Account.CurrentUser.SMTPAddress
                            If IsValidEmailFormat(m_MySender) = False Then
                                m_MySender = ""
                            End If
                        End If
                        Flow &= "d"
                    Catch ex As Exception
                        Flow &= "E"
                    End Try
                End If

                For Each Rcp As Redemption.RDORecipient In .Recipients
                    Flow &= "f"
                    ' Recipients are added with no format check, preferring SMTPAddress, then the
                    ' address entry's SMTP address, then Address. The tests only check for
                    ' Nothing, so an empty string is added as is and still makes the cache
                    ' non-empty for MyRecipients.
                    If Not Rcp.SMTPAddress Is Nothing Then
                        Flow &= "1"
                        m_MyRecipients.Add(Rcp.SMTPAddress)
                    ElseIf Not Rcp.AddressEntry Is Nothing Then
                        Flow &= "3"
                        m_MyRecipients.Add(Rcp.AddressEntry.SMTPAddress)
                    Else
                        Flow &= "2"
                        If Not Rcp.Address Is Nothing Then
                            Flow &= "3"
                            m_MyRecipients.Add(Rcp.Address)
                        End If
                    End If
                Next
                Flow &= "g"
                Me.m_MyDateTime = .ReceivedTime
                Flow &= "j"
                If Not .Subject Is Nothing Then
                    Me.m_MySubject = .Subject
                End If


                Flow &= "k"
            End With

        Catch ex As Exception
            Call LogError(ex.Message, "FillProps (" & Flow & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Appends an M2F_Attachment for each selected RDO attachment, keeping the RDO object and its
    ''' Hidden flag; calling it twice lists each attachment twice. By default, only by-value files
    ''' and embedded items whose file name ends in .msg, in any case, are taken. So a by-value PDF
    ''' is kept, an embedded item named Note.msg is kept, and other kinds are skipped. With
    ''' AttSpecial, every attachment is taken.
    ''' </summary>
    Friend Sub FillAttachments(Optional AttSpecial As Boolean = False)

        Try
            If m_RDOItem Is Nothing Then Exit Sub

            With m_RDOItem
                Dim Att As M2F_Attachment = Nothing

                If Not AttSpecial Then
                    For Each rdoA As Redemption.RDOAttachment In .Attachments
                        If rdoA.Type = Redemption.rdoAttachmentType.olByValue Or
                            (rdoA.Type = Redemption.rdoAttachmentType.olEmbeddedItem And
                             rdoA.FileName.ToLower.EndsWith(".msg")) Then

                            Att = New M2F_Attachment(rdoA.FileName, rdoA.DisplayName)
                            Att.AttObject = rdoA
                            Att.Hidden = rdoA.Hidden
                            Me.m_MyAttachments.Add(Att)
                            Att = Nothing
                        End If
                    Next
                Else
                    ' The walk runs by index from 1 to Count because the RDO collection is
                    ' 1-based. The same attachment is read both through the default indexer and
                    ' through Item.
                    For AttNdx As Integer = 1 To .Attachments.Count
                        Att = New M2F_Attachment(.Attachments(AttNdx).FileName,
                                                 .Attachments(AttNdx).DisplayName)
                        Att.AttObject = .Attachments.Item(AttNdx)
                        Att.Hidden = .Attachments.Item(AttNdx).Hidden
                        Me.m_MyAttachments.Add(Att)
                        Att = Nothing
                    Next
                End If

            End With

        Catch ex As Exception
            Call LogError(ex.Message, "FillAttachments")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the live EntryID. A missing RDO item or a failing read is logged and gives an empty
    ''' string, which OLMail, OLReport and OLMeeting answer with a TryCast instead of a lookup.
    ''' </summary>
    Private Function Get_RDOMail_EntryID() As String
        Try
            Return CStr(m_RDOItem.EntryID)
        Catch ex As Exception
            Call LogError(ex.Message, "Get_RDOMail_EntryID")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Store ID taken from the RDO item's store, or an empty string when the item has no store or
    ''' reading fails.
    ''' </summary>
    Private Function Get_RDOMail_StoreID() As String
        Try

            With m_RDOItem
                If Not .Store Is Nothing Then
                    Return CStr(.Store.EntryID)
                Else
                    Return ""
                End If
            End With

        Catch ex As Exception
            Call LogError(ex.Message, "Get_RDOMail_StoreID")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' This property and R_FolderID, R_FolderName and R_EntryID read m_RDOItem live, so after
    ''' CopyToTempStore they describe the temp copy.
    ''' </summary>
    Friend ReadOnly Property R_StoreID() As String
        Get
            Try

                If m_RDOItem.Store Is Nothing Then
                    Return ""
                End If

                Return m_RDOItem.Store.EntryID
            Catch ex As Exception
                Call LogError(ex.Message, "Property R_StoreID")
                Return ""
            End Try
        End Get
    End Property

    Friend ReadOnly Property R_FolderID() As String
        Get
            Try

                Return m_RDOItem.Parent.EntryID
            Catch ex As Exception
                Call LogError(ex.Message, "Property R_FolderID")
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Prefers the parent folder of the object passed to Make, read late-bound, so the source
    ''' folder is reported even after a temp copy. It falls back to the RDO item's parent when there
    ''' is no such object or the read throws.
    ''' </summary>
    Friend ReadOnly Property R_FolderPath As String
        Get
            Try
                If Not olOriginalItem Is Nothing Then
                    Return olOriginalItem.parent.FolderPath
                End If
            Catch ex As Exception

            End Try
            Try
                If m_RDOItem Is Nothing Then
                    Return ""
                End If
                If m_RDOItem.Parent Is Nothing Then
                    Return ""
                End If
                Return m_RDOItem.Parent.FolderPath
            Catch ex As Exception
                Call LogError(ex.Message, "Property R_FolderPath")
                Return ""
            End Try
        End Get
    End Property

    Friend ReadOnly Property R_FolderName() As String
        Get
            Try
                Return m_RDOItem.Parent.Name
            Catch ex As Exception
                Call LogError(ex.Message, "Property R_FolderName")
                Return ""
            End Try
        End Get
    End Property

    Friend ReadOnly Property R_EntryID() As String
        Get
            Try
                Return m_RDOItem.EntryID
            Catch ex As Exception
                Call LogError(ex.Message, "Property R_EntryID")
                Return ""
            End Try
        End Get
    End Property

    Friend Property Destination() As Outlook.MAPIFolder
        Get
            Return m_Destination
        End Get
        Set(value As Outlook.MAPIFolder)
            m_Destination = value
        End Set
    End Property

    ''' <summary>
    ''' Checks that the item lives in the temp store. It stops with a logged error when the temp
    ''' store's ID is unknown, and also when the item's store is a different one, logging only the
    ''' hash of that store's ID.
    ''' </summary>
    Friend Sub RemoveTempStoreMail()
        Try
            If PublicValues.pM2FDefaultStoreID = "" Then
                Call LogError("Cannot remove emails permanently because StoreID of M2FTempStorage store in unknown", "DoRemove")
                Exit Sub
            Else
                Try
                    If m_RDOItem.Store.EntryID <> PublicValues.pM2FDefaultStoreID Then
                        Call LogError("NOT REMOVING MAIL BECAUSE MAIL.StoreID = " & m_RDOItem.Store.EntryID.GetHashCode.ToString, "RemoveTempStoreMail")
                        Exit Sub
                    End If

                Catch ex As Exception
                    Call LogError(ex.Message, "RemoveTempStoreMail 1")
                End Try
            End If
        Catch ex As Exception
            Call LogError(ex.Message, "RemoveTempStoreMail 2")
        End Try
    End Sub

    ''' <summary>
    ''' Compares OriginalBody with LatestBody, first exactly and then after normalising each side
    ''' that ends in a line break. Normalising drops the last character, turns each pair of CRLF
    ''' into one CRLF in a single pass, and drops a remaining trailing CR. Example: A CRLF CRLF B
    ''' CRLF becomes A CRLF B, which matches a latest body of A CRLF B. Any exception gives False.
    ''' </summary>
    Friend Function SameBody() As Boolean
        Try
            Dim MBody As String = m_OriginalBody
            Dim MLatestBody As String = m_LatestBody
            If MBody = MLatestBody Then
                Return True
            End If

            If MBody.EndsWith(vbCrLf) Or MBody.EndsWith(vbCr) Then
                MBody = MBody.Substring(0, MBody.Length - 1)
                ' Replace works left to right without overlap, so three CRLFs in a row become two,
                ' not one.
                MBody = MBody.Replace(vbCrLf & vbCrLf, vbCrLf)
                If MBody.EndsWith(vbCr) Then MBody = MBody.Substring(0, MBody.Length - 1)
            End If
            If MLatestBody.EndsWith(vbCrLf) Or MLatestBody.EndsWith(vbCr) Then
                MLatestBody = MLatestBody.Substring(0, MLatestBody.Length - 1)
                MLatestBody = MLatestBody.Replace(vbCrLf & vbCrLf, vbCrLf)
                If MLatestBody.EndsWith(vbCr) Then MLatestBody = MLatestBody.Substring(0, MLatestBody.Length - 1)
            End If

            Return MBody = MLatestBody
        Catch ex As Exception
            Call LogError(ex.Message, "SameBody")
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Maps an Exchange-style address to SMTP. An empty address, one shorter than four characters,
    ''' or one not starting with /o in any case comes back unchanged. Otherwise the first Exchange
    ''' account in M2FMain.AllAccounts whose ExchangeName equals the whole address, ignoring case,
    ''' supplies its SMTPAddress. No match, or an exception, returns the input.
    ''' </summary>
    Private Function PossibleExchange(AddressIn As String) As String
        Try
            If AddressIn = "" Then Return AddressIn
            If AddressIn.Length < 4 Then Return AddressIn
            If AddressIn.ToLower.StartsWith("/o") Then
                For nx As Integer = 0 To M2FMain.AllAccounts.Count - 1
                    If M2FMain.AllAccounts.Item(nx).IsExchange Then
                        If M2FMain.AllAccounts.Item(nx).ExchangeName.ToLower = AddressIn.ToLower Then
                            Return M2FMain.AllAccounts.Item(nx).SMTPAddress
                        End If
                    End If
                Next
            End If
            Return AddressIn
        Catch ex As Exception
            Call LogError(ex.Message, "PossibleExchange")
            Return AddressIn
        End Try
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Releases the RDO item and the three typed Outlook objects with Marshal.ReleaseComObject,
        ' each in its own handler, and sets each field to Nothing even when the release throws.
        ' m_RDOItemOriginal, olOriginalItem and the folder fields are not released here. After the
        ' first call, disposedValue makes later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Not m_RDOItem Is Nothing Then
                    Try
                        Marshal.ReleaseComObject(m_RDOItem)
                    Catch ex As Exception
                    Finally
                        m_RDOItem = Nothing
                    End Try

                End If

                If Not olOutlookMailItem Is Nothing Then
                    Try
                        Marshal.ReleaseComObject(olOutlookMailItem)
                    Catch ex As Exception
                    Finally
                        olOutlookMailItem = Nothing
                    End Try
                End If

                If Not olOutlookReportItem Is Nothing Then
                    Try
                        Marshal.ReleaseComObject(olOutlookReportItem)
                    Catch ex As Exception
                    Finally
                        olOutlookReportItem = Nothing
                    End Try
                End If

                If Not olOutlookMeetingItem Is Nothing Then
                    Try
                        Marshal.ReleaseComObject(olOutlookMeetingItem)
                    Catch ex As Exception
                    Finally
                        olOutlookMeetingItem = Nothing
                    End Try
                End If

            End If
        End If

        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Resolves each recipient listed in a named item property, for example To. The value is split
    ''' on semicolons, each part is trimmed, and the recipient of that name is resolved through
    ''' Recipients.Item. Example: "A; B" resolves A and then B. The first failure stops the loop and
    ''' is logged with the property name.
    ''' </summary>
    Private Sub CheckNames(cName As String)
        Try
            Dim rNames As String = CStr(olOutlookMailItem.ItemProperties(cName).Value)

            If rNames <> "" Then
                LogValue(cName & " recipient", rNames)
                LogMessage("Resolve before", CLogger.LogCommandType.StandardLog_Command)
                For Each MyRecipient As String In rNames.Split(";")
                    MyRecipient = MyRecipient.Trim
                    olOutlookMailItem.Recipients.Item(MyRecipient).Resolve()
                Next
                LogMessage("Resolve after", CLogger.LogCommandType.StandardLog_Command)

            End If
        Catch ex As Exception
            Call LogError(ex.Message, "Resolving " & cName & " recipient")
        End Try
    End Sub

#Region "ICloneable Support"
    ' ICloneable
    Friend Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone is shallow: the clone shares the same COM objects and the same recipient
        ' and attachment lists. Disposing either instance releases objects the other still refers
        ' to, and a recipient added through one shows up in both.
        Return Me.MemberwiseClone
    End Function

#End Region

#Region "M2FProp structure"
    ' Declare the structure. 
    Private Structure M2FProp
        Public PropName As String
        Public PropValue As String
        Public PropType As Outlook.OlUserPropertyType

        ' Create a constructor for the structure. 
        Public Sub New(ByVal NewPropName As String,
                       ByVal NewPropValue As Object,
                       ByVal NewPropType As Outlook.OlUserPropertyType)
            PropName = NewPropName
            ' The constructor takes the value as Object and stores it in a String field, so it is
            ' converted to text on assignment.
            PropValue = NewPropValue
            PropType = NewPropType
        End Sub

    End Structure
#End Region

End Class
