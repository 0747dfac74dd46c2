' Works out which Outlook store a mail belongs to, classifies a mail's attachments as inline or
' real, and builds the sender, recipient, attachment and status strings used when a mail is saved.
' CheckStoreID reads the shared M2FMain.MyStores and M2FMain.AllAccounts lists and tries several
' lookups in turn before it falls back to the default store. The attachment routines first refill
' EMail.MyAttachments and then set each entry's Status and InlineStatus, which
' GetAttachmentsFormat later reads to leave inline items out. The sender and recipient formatters
' all produce the same "Name (address)" shape, through JoinM2F or CombineRecipient.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports AlriTo.LanReg
Imports Microsoft.Office.Interop
Partial Module SaveProcedures
    ''' <summary>
    ''' Returns Store_ID unchanged if a known store already has it. Otherwise it tries these lookups
    ''' in order: the store whose StorePath matches the path of the account owning Store_ID, a
    ''' hash-code match on m2f.R_StoreID, the store of the account whose SMTP address equals the
    ''' sender address, and a walk up the mail's parent folders to a folder named like a store. If
    ''' all of them fail, it uses the default store's ID and then the original Store_ID.
    ''' </summary>
    Private Function CheckStoreID(ByVal m2f As M2F_Mail, ByVal Store_ID As String) As String
        ' Holds the result to return on an exception. It starts as Store_ID and becomes the
        ' default store's ID once the loop near the end has run, so an exception before that point
        ' returns the caller's Store_ID.
        Dim CheckStoreID_Err As String = Store_ID
        ' Gets one letter per branch reached and is logged in Finally to show the path taken. For
        ' example, "ab" means a direct match, and "acgm" with no other letters means nothing
        ' matched and the default store was looked up.
        Dim Result As String = "a"
        Try
            LogHashCode("CheckStoreID", True)
            Dim MyStoreID As String = ""
            For n = 0 To M2FMain.MyStores.Count - 1
                ' An empty Store_ID never matches here, so it always goes on to the fallback
                ' lookups.
                If Store_ID <> "" AndAlso M2FMain.MyStores(n).StoreID = Store_ID Then
                    Result &= "b"
                    LogMessage("Store_ID NOT Changed", CLogger.LogCommandType.StandardLog_Command)
                    Return Store_ID
                End If
            Next
            Dim MyStorePath As String = ""
            For n = 0 To M2FMain.AllAccounts.Count - 1
                Result &= "c"
                ' Only the first account whose StoreID equals Store_ID is used. Its StorePath is
                ' then matched against the stores below.
                If M2FMain.AllAccounts(n).StoreID = Store_ID Then
                    Result &= "d"
                    MyStorePath = M2FMain.AllAccounts(n).StorePath
                    Exit For
                End If
            Next
            ' This parses as (MyStorePath = "") = False, so the path lookup runs only when an
            ' account supplied a non-empty StorePath.
            If MyStorePath = "" = False Then
                For n = 0 To M2FMain.MyStores.Count - 1
                    Result &= "e"
                    If M2FMain.MyStores(n).StorePath = MyStorePath Then
                        Result &= "f"
                        MyStoreID = M2FMain.MyStores(n).StoreID
                        Exit For
                    End If
                Next
            End If
            If MyStoreID = "" Then
                ' Compares hash codes rather than strings. The match counts only if
                ' StoreIDHashcode was filled from the same kind of GetHashCode call.
                Dim sid As Integer = m2f.R_StoreID.GetHashCode
                For n = 0 To M2FMain.MyStores.Count - 1
                    Result &= "x"
                    If M2FMain.MyStores(n).StoreIDHashcode = sid Then
                        Result &= "y"
                        MyStoreID = M2FMain.MyStores(n).StoreID
                        Exit For
                    End If
                Next
            End If
            If MyStoreID = "" Then
                Dim id As Integer = -1
                For i = 0 To M2FMain.AllAccounts.Count - 1
                    Result &= "0"
                    ' With an empty sender address no account can match, so id stays -1 and the
                    ' store lookup by AccountID is skipped.
                    If Not m2f.MySenderAddress(False, False) = "" Then
                        Result &= "1"
                        If StrComp(M2FMain.AllAccounts(i).SMTPAddress, m2f.MySenderAddress(False, False), vbTextCompare) = 0 Then
                            Result &= "2"
                            id = M2FMain.AllAccounts(i).ID
                            Exit For
                        End If
                    End If
                Next
                If id >= 0 Then
                    Result &= "3"
                    For i = 0 To M2FMain.MyStores.Count - 1
                        Result &= "4"
                        If M2FMain.MyStores(i).AccountID = id Then
                            Result &= "5"
                            MyStoreID = M2FMain.MyStores(i).StoreID
                            Exit For
                        End If
                    Next
                End If
            End If
            ' The folder walk is the last lookup. It runs only when every earlier step left
            ' MyStoreID empty.
            If MyStoreID = "" Then
                Result &= "g"
                Dim f As Outlook.Folder = m2f.OLMail.Parent
                Dim MyStores As String = ""
                ' The walk is skipped for mail in the default Inbox, compared by FolderPath
                ' without regard to case.
                If Not StrComp(f.FolderPath, GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).FolderPath, vbTextCompare) = 0 Then
                    Result &= "h"
                    For i = 0 To M2FMain.MyStores.Count - 1
                        ' Builds a list such as "Mailbox;Archive;", so the loop below can test
                        ' membership with Contains(f.Name & ";").
                        MyStores = MyStores & M2FMain.MyStores(i).StoreName & ";"
                    Next
                    LogMessage("Looking in stores " & MyStores, CLogger.LogCommandType.StandardLog_Command)
                    Dim j As Integer = 1
                    ' Each pass moves f to its parent. The loop stops when f's name is in the list
                    ' or f becomes Nothing, and Contains here compares with case.
                    While Not f Is Nothing AndAlso MyStores.Contains(f.Name & ";") = False
                        Result &= "i"
                        Try
                            ' Logging runs in its own Try so that a failing Name read cannot end
                            ' the walk.
                            LogValue("x0450.Name (" & j.ToString & ")", f.Name)
                        Catch ex As Exception
                        End Try
                        j = j + 1
                        Try
                            ' If Parent cannot be read or assigned to a Folder, f becomes Nothing
                            ' and the walk ends with no store found.
                            f = f.Parent
                        Catch ex As Exception
                            f = Nothing
                        End Try
                    End While
                    If Not f Is Nothing Then
                        Result &= "j"
                        For i = 0 To M2FMain.MyStores.Count - 1
                            Result &= "k"
                            ' Picks the first store whose name equals the folder's name, compared
                            ' without regard to case.
                            If StrComp(M2FMain.MyStores(i).StoreName, f.Name, vbTextCompare) = 0 Then
                                Result &= "l"
                                MyStoreID = M2FMain.MyStores(i).StoreID
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            ' Runs on every path, even after a match, so CheckStoreID_Err holds the default
            ' store's ID, or Store_ID when no store is flagged as default.
            For i = 0 To M2FMain.MyStores.Count - 1
                If M2FMain.MyStores(i).IsDefaultStore Then
                    Result &= "m"
                    CheckStoreID_Err = M2FMain.MyStores(i).StoreID
                    Exit For
                End If
            Next
            ' Fallback order: the matched store, then the default store, then the Store_ID that
            ' was passed in.
            If MyStoreID = "" Then MyStoreID = CheckStoreID_Err
            If MyStoreID = "" Then MyStoreID = Store_ID
            If MyStoreID = Store_ID Then
                Result &= "n"
                LogMessage("Store_ID NOT Changed", CLogger.LogCommandType.StandardLog_Command)
            Else
                Result &= "o"
                LogHashCode(MyStoreID, "Changed-into Store_ID", False)
            End If
            Return MyStoreID
        Catch ex As Exception
            LogError(ex.Message, "")
            Return CheckStoreID_Err
        Finally
            LogHashCode("CheckStoreID (" & Result & ")", False)
        End Try
    End Function
    ''' <summary>
    ''' Searches the top-level folders of getMAPI whose FolderPath starts with OLStore, where
    ''' OLStore is used as a Like pattern. Within them it returns the first direct child folder
    ''' whose FolderPath matches the OLFolderPath pattern. Deeper folders are never searched.
    ''' </summary>
    Private Function GetOLStoreFolder(ByRef OLStore As String, ByRef OLFolderPath As String) As Outlook.MAPIFolder
        On Error GoTo ReturnError
        ' An empty Like pattern matches only an empty string, so an empty store name returns
        ' Nothing at once.
        If OLStore Like "" Then Return Nothing
        Dim Store As Outlook.MAPIFolder
        Dim OutlookFolderInStore As Outlook.MAPIFolder
        Dim MyFolders As Outlook.Folders
        For Each Store In getMAPI.Folders
            If Left(Store.FolderPath, Len(OLStore)) Like OLStore Then
                MyFolders = Store.Folders
                ' A matching store with no child folders ends the whole search, so later stores
                ' are not checked and the function returns Nothing.
                If Not MyFolders.Count > 0 Then Exit For
                For Each OutlookFolderInStore In MyFolders
                    If OutlookFolderInStore.FolderPath Like OLFolderPath Then Return OutlookFolderInStore
                Next
            End If
        Next
        Return Nothing
ReturnError:
        LogError("GetOLStoreFolder: " & Err.Description, CStr(Err.Number))
        ' The function's own return variable was never assigned, so an error returns Nothing after
        ' logging.
        Return GetOLStoreFolder
    End Function
    Private Function GetInspector(ByRef EMail As M2F_Mail) As Outlook.Inspector
        Return AddInCode.FindMailInspector(EMail)
    End Function
    ''' <summary>
    ''' Maps a save option to a file extension that includes the dot. Any other value gives "".
    ''' </summary>
    Public Function GetExt(ByRef sao As SaveAsOption) As String
        Select Case sao
            Case SaveAsOption.saoMSG : Return ".msg"
            Case SaveAsOption.saoPDF : Return ".pdf"
            Case SaveAsOption.saoRTF : Return ".rtf"
            Case SaveAsOption.saoTXT : Return ".txt"
            Case SaveAsOption.saoHTM : Return ".htm"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Reloads EMail.MyAttachments and classifies each entry in place. Inline items get IODont,
    ''' real attachments get IOWant with date and file name, and failures get IOError. The same list
    ''' object is returned, or a new empty list if an exception escapes the loop.
    ''' </summary>
    Friend Function CalcAttachmentList(ByRef EMail As M2F_Mail, ByRef SaveAtt As Boolean, Optional ByRef Sending As Boolean = False) As List(Of M2F_Attachment)
        Dim Result As String = "a"
        Try
            LogHashCode("CalcAttachmentList", True)

            ' This must run first, so that MyAttachments matches the mail's current attachments
            ' before the loop below indexes them by position.
            EMail.FillAttachments(False)

            Dim MyAttachmentList As List(Of M2F_Attachment) = EMail.MyAttachments
            ' With no RDO attachments the list is returned as filled, and none of its entries is
            ' classified.
            If EMail.oRDOMail.Attachments Is Nothing Then
                Result &= "b"
                Return MyAttachmentList
            End If
            If EMail.oRDOMail.Attachments.Count = 0 Then
                Result &= "c"
                Return MyAttachmentList
            End If
            Result &= "d"
            Dim InLineR As M2F_Attachment.InLineResult = M2F_Attachment.InLineResult.ILError
            Dim HTMLBody As String = EMail.oRDOMail.HTMLBody
            Dim BodyFormat As Redemption.rdoBodyFormat = EMail.oRDOMail.BodyFormat
            Dim A1 As M2F_Attachment = Nothing
            Dim AttList As List(Of M2F_Attachment) = EMail.MyAttachments
            Result &= "e"
            ' Entry n is paired with RDO attachment n + 1 because the RDO collection is 1-based.
            ' This pairing holds only while MyAttachments keeps the RDO order.
            For n = 0 To AttList.Count - 1
                Result &= "f"
                A1 = AttList(n)
                Try
                    ' The item's own AttObject is preferred. The RDO attachment at the same
                    ' position is fetched only when AttObject is missing.
                    If A1.AttObject IsNot Nothing Then
                        Result &= "g"
                        InLineR = IsInlineAttachmentM2F_Item(A1.AttObject, BodyFormat, HTMLBody)
                    Else
                        Result &= "h"
                        Dim RDOAtt As Redemption.RDOAttachment = EMail.oRDOMail.Attachments.Item(n + 1)
                        Result &= "i"
                        InLineR = IsInlineAttachmentM2F_Item(RDOAtt, BodyFormat, HTMLBody)
                        LogValue("IsInLineResult", InLineR.ToString)
                    End If
                Catch ex As Exception
                    Result &= "J"
                    ' Any exception while classifying one item marks just that item as an error,
                    ' and the loop goes on.
                    InLineR = M2F_Attachment.InLineResult.ILError
                End Try
                LogValue("IsInLineResult", InLineR.ToString)
                ' ILError and ILUnknown are both treated as failures. Any other result leaves the
                ' item's earlier Status untouched.
                If InLineR = M2F_Attachment.InLineResult.ILError Or InLineR = M2F_Attachment.InLineResult.ILUnknown Then
                    Result &= "k"
                    A1.Status = M2F_Attachment.AttachmentSaveIO.IOError
                    A1.InlineStatus = M2F_Attachment.InLineResult.ILError
                ElseIf InLineR = M2F_Attachment.InLineResult.ILIsInline Then
                    Result &= "l"
                    A1.Status = M2F_Attachment.AttachmentSaveIO.IODont
                    A1.InlineStatus = M2F_Attachment.InLineResult.ILIsInline
                ElseIf InLineR = M2F_Attachment.InLineResult.ILIsAttachment Then
                    Result &= "m"
                    A1.DateTime = EMailDate(EMail)
                    If A1.AttObject IsNot Nothing Then
                        Result &= "n"
                        A1.Filename = A1.AttObject.FileName
                    End If
                    A1.OriginalName = A1.Filename
                    A1.Status = M2F_Attachment.AttachmentSaveIO.IOWant
                    A1.InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment
                End If
                Result &= "o"
                ' When SaveAtt is False every item becomes IODont but keeps its InlineStatus, so
                ' GetAttachmentsFormat can still list it.
                If SaveAtt = False Then
                    Result &= "p"
                    A1.Status = M2F_Attachment.AttachmentSaveIO.IODont
                End If
                Result &= "q"
                AttList(n) = A1
            Next
            AttList = Nothing
            Return EMail.MyAttachments
        Catch ex As Exception
            LogError(ex.Message, "")
            Return New List(Of M2F_Attachment)
        Finally
            LogHashCode("CalcAttachmentList (" & Result & ")", False)
        End Try
    End Function
    ''' <summary>
    ''' Classifies the single attachment at zero-based index l, paired with RDO item l + 1. It
    ''' differs from CalcAttachmentList in one way: while Sending, a real attachment gets IOError
    ''' instead of IOWant.
    ''' </summary>
    Public Function CalcSingleAttachment(ByRef EMail As M2F_Mail, ByRef l As Integer, ByRef SaveAtt As Boolean, Optional ByRef Sending As Boolean = False, Optional ByRef ff As Short = 0S) As M2F_Attachment
        Dim A1 As New M2F_Attachment
        Try
            LogHashCode("CalcSingleAttachment", True)
            ' The early return happens only for a mail that exists but has no Outlook item and no
            ' RDO item. A Nothing EMail falls through, the next member access throws, and the
            ' catch returns the new error attachment.
            If EMail Is Nothing OrElse (EMail.OLMail Is Nothing And EMail.OLReport Is Nothing And EMail.OLMeeting Is Nothing) Then
                If EMail Is Nothing = False Then
                    If EMail.oRDOMail Is Nothing Then
                        A1.Status = M2F_Attachment.AttachmentSaveIO.IOError
                        A1.InlineStatus = M2F_Attachment.InLineResult.ILError
                        Return A1
                    End If
                End If
            End If
            A1.Filename = ""
            Dim InLineR As M2F_Attachment.InLineResult
            Dim HTMLBody As String = EMail.HTMLBody
            Dim OlBodyFormat As Outlook.OlBodyFormat = EMail.BodyFormat
            ' The new attachment is replaced by the stored entry. If l is out of range this
            ' throws, and the catch marks and returns the fresh object created at the top.
            A1 = EMail.MyAttachments(l)
            InLineR = IsInlineAttachmentM2F_Item(EMail.oRDOMail.Attachments.Item(l + 1), OlBodyFormat, HTMLBody)

            LogValue("IsInLineResult", InLineR.ToString)
            If InLineR = M2F_Attachment.InLineResult.ILError Or InLineR = M2F_Attachment.InLineResult.ILUnknown Then
                A1.Status = M2F_Attachment.AttachmentSaveIO.IOError
                A1.InlineStatus = M2F_Attachment.InLineResult.ILError
            ElseIf InLineR = M2F_Attachment.InLineResult.ILIsInline Then
                A1.Status = M2F_Attachment.AttachmentSaveIO.IODont
                A1.InlineStatus = M2F_Attachment.InLineResult.ILIsInline
            ElseIf InLineR = M2F_Attachment.InLineResult.ILIsAttachment Then
                A1.DateTime = EMailDate(EMail)
                A1.Filename = EMail.oRDOMail.Attachments.Item(l + 1).FileName
                A1.OriginalName = A1.Filename
                If Sending Then
                    A1.Status = M2F_Attachment.AttachmentSaveIO.IOError
                    A1.InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment
                Else
                    A1.Status = M2F_Attachment.AttachmentSaveIO.IOWant
                    A1.InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment
                End If
            End If
            ' SaveAtt False overrides any status set above, but InlineStatus is kept.
            If SaveAtt = False Then
                A1.Status = M2F_Attachment.AttachmentSaveIO.IODont
            End If
            LogValue("CalcSingleAttachment.Status", A1.Status.ToString)
            Return A1
        Catch ex As Exception
            LogError(ex.Message, "")
            A1.Filename = ""
            A1.OriginalName = ""
            A1.Status = M2F_Attachment.AttachmentSaveIO.IOError
            Return A1
        Finally
            LogHashCode("CalcSingleAttachment", False)
        End Try
    End Function
    ''' <summary>
    ''' GetToFormat, GetCCFormat and GetBCCFormat all hand the raw recipient string to
    ''' AddRecipientAddress and return "" for a Nothing mail or on any error.
    ''' </summary>
    Public Function GetToFormat(ByRef M2FMail As M2F_Mail) As String
        Try
            If M2FMail Is Nothing Then Return ""
            Return AddRecipientAddress(M2FMail, M2FMail.MyTo(False))
        Catch ex As Exception
            LogError(ex.Message, "GetToFormat")
            Return ""
        End Try
    End Function
    Public Function GetCCFormat(ByRef EMail As M2F_Mail) As String
        Try
            If EMail Is Nothing Then Return ""
            Return AddRecipientAddress(EMail, EMail.MyCC(False))
        Catch ex As Exception
            LogError(ex.Message, "GetCCFormat")
            Return ""
        End Try
    End Function
    Public Function GetBCCFormat(ByRef EMail As M2F_Mail) As String
        Try
            If EMail Is Nothing Then Return ""
            Return AddRecipientAddress(EMail, EMail.MyBCC(False))
        Catch ex As Exception
            LogError(ex.Message, "GetBCCFormat")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Takes display names separated by semicolons. Each name that matches a recipient of oRDOMail,
    ''' without regard to case, becomes "Name (address)" through JoinM2F, and the parts are joined
    ''' with ", ". For example, "A;B" where only A resolves to X gives "A (X), B". For MSG files, or
    ''' with no RDO item, the names are only rejoined.
    ''' </summary>
    Private Function AddRecipientAddress(ByRef M2FMail As M2F_Mail, ByRef RecipientName As String) As String
        Try
            Dim lonQ As Short
            Dim T As Short
            Dim CalcAddress As String = ""
            If M2FMail Is Nothing Then Return RecipientName
            If RecipientName = "" Then Return ""
            If InStr(RecipientName, ";") > 0 Then
                Dim x = Split(RecipientName, ";")
                CalcAddress = ""
                For T = LBound(x) To UBound(x)
                    Dim Part As String = x(T)
                    If Not M2FMail.IsMsgFile Then
                        If Not M2FMail.oRDOMail Is Nothing Then
                            With M2FMail.oRDOMail.Recipients
                                For lonQ = 1 To .Count
                                    ' The part is trimmed only for this comparison. A part with no
                                    ' match is kept with its spaces, so "A; B" keeps the space
                                    ' before B.
                                    If StrComp(.Item(lonQ).Name, Trim(Part), Microsoft.VisualBasic.CompareMethod.Text) = 0 Then
                                        With .Item(lonQ)
                                            Dim Name As String = .Name
                                            Dim EMailAddress As String = M2FMain.GetValidAddress(.Address)
                                            Dim Joined As String = JoinM2F(Name, EMailAddress)
                                            .Name = Name
                                            Part = Joined
                                        End With
                                        Exit For
                                    End If
                                Next lonQ
                            End With
                        End If
                    End If
                    CalcAddress = CalcAddress & Part & ", "
                Next
                ' Removes the trailing ", ". A semicolon always gives at least two parts, so the
                ' string is long enough; for example "A;" gives "A, ".
                CalcAddress = VB.Left(CalcAddress, Len(CalcAddress) - 2)
            Else
                CalcAddress = RecipientName
                If Not M2FMail.IsMsgFile Then
                    If Not M2FMail.oRDOMail Is Nothing Then
                        With M2FMail.oRDOMail.Recipients
                            For lonQ = 1 To .Count
                                ' With a single name, only the first recipient whose name matches
                                ' is used. When none matches, the name is returned as given.
                                If StrComp(.Item(lonQ).Name, CalcAddress, Microsoft.VisualBasic.CompareMethod.Text) = 0 Then
                                    With .Item(lonQ)
                                        Dim Name As String = .Name
                                        Dim EMailAddress As String = M2FMain.GetValidAddress(.Address)
                                        Dim Joined As String = JoinM2F(Name, EMailAddress)
                                        .Name = Name
                                        CalcAddress = Joined
                                    End With
                                    Exit For
                                End If
                            Next lonQ
                        End With
                    End If
                End If
            End If
            Return CalcAddress
        Catch ex As Exception
            LogError(ex.Message, "AddRecipientAddress")
            Return RecipientName
        End Try
    End Function
    ''' <summary>
    ''' Appends " (address)" only when the address is not empty and differs from the name without
    ''' regard to case. For example, "Ann" with "X" gives "Ann (X)", while "x" with "X" stays "x".
    ''' Trim is applied only when text was appended.
    ''' </summary>
    Public Function JoinM2F(ByRef Naam As String, ByRef EmailAdres As String) As String
        Try
            Dim naam2 As String = Naam
            If Not StrComp(Naam, EmailAdres, Microsoft.VisualBasic.CompareMethod.Text) = 0 And Not EmailAdres = "" Then
                naam2 = naam2 & " (" & EmailAdres & ")"
                naam2 = naam2.Trim
            End If
            Return naam2
        Catch ex As Exception
            LogError(ex.Message, "JoinM2F")
            Return Naam
        End Try
    End Function
    ''' <summary>
    ''' Reads the sender name and address separately and lets CombineRecipient pick the format. Trim
    ''' removes the trailing space that CombineRecipient leaves after ")".
    ''' </summary>
    Public Function GetFromFormat(ByRef M2FMail As M2F_Mail) As String
        Try
            Dim Name As String = GetSenderName(M2FMail)
            Dim Address As String = GetSenderAddress(M2FMail)
            Dim Joined As String = CombineRecipient(Name, Address)
            Return Trim(Joined)
        Catch ex As Exception
            LogError(ex.Message, "GetFromFormat")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Lists the OriginalName of each attachment that is not inline, separated by semicolons. It
    ''' relies on InlineStatus having been set by CalcAttachmentList; entries with an empty
    ''' OriginalName are skipped, and a Nothing mail throws and returns "".
    ''' </summary>
    Public Function GetAttachmentsFormat(ByRef EMail As M2F_Mail) As String
        Try
            If EMail.MyAttachments.Count = 0 Then Return ""
            Dim Result As String = ""
            For Each Att In EMail.MyAttachments
                If Not Att Is Nothing Then
                    If Not Att.InlineStatus = M2F_Attachment.InLineResult.ILIsInline Then
                        If Not Att.OriginalName = "" Then
                            If Not Result = "" Then Result &= ";"
                            Result = Result & Att.OriginalName
                        End If
                    End If
                End If
            Next
            LogValue("GetAttachmentsFormat", Result)
            Return Result
        Catch ex As Exception
            LogError(ex.Message, "GetAttachmentsFormat")
            Return ""
        End Try
    End Function
    Public Function GetMailIDFormat(ByRef EMail As M2F_Mail) As String
        ' Gives the mail's date formatted by M2FDateFormat, a space, and then the same sender text
        ' that GetFromFormat builds.
        Return M2FDateFormat(EMailDate(EMail), False) & " " & GetFromFormat(EMail)
    End Function
    Public Function GetStatusFormat(ByRef EMail As M2F_Mail) As String
        Try
            If EMail Is Nothing Then Return ""
            ' Only high and low importance produce text, so normal importance gives "".
            Select Case EMail.Importance
                Case Outlook.OlImportance.olImportanceHigh : Return "High Urgency"
                Case Outlook.OlImportance.olImportanceLow : Return "Low Urgency"
                Case Else : Return ""
            End Select
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The fallbacks run only when the sender name is empty and isUitMail accepts the mail. They
    ''' are tried in order: the current user's name, SentOnBehalfOfName, and then the RDO session's
    ''' current user.
    ''' </summary>
    Private Function GetSenderName(ByRef EMail As M2F_Mail) As String
        Try
            Dim S As String = EMail.MySenderName
            If S = "" AndAlso isUitMail(EMail, False) Then
                S = EmailBewerkingen.GetSafeCurrentUser.Name
                If S = "" Then S = EMail.SentOnBehalfOfName
                If S = "" AndAlso EMail.oRDOMail IsNot Nothing Then S = EMail.oRDOMail.ReplyRecipients.Session.CurrentUser.Name
            End If
            Return S
        Catch ex As Exception
            LogError(ex.Message, "GetSenderName [M2F_Mail]")
            Return ""
        End Try
    End Function
    Private Function GetSenderAddress(ByRef EMail As M2F_Mail) As String
        Try
            LogHashCode("GetSenderAddress", True)
            ' The stored sender address first passes through GetValidAddress. The fallbacks below
            ' follow the same order and conditions as in GetSenderName.
            Dim S As String = GetValidAddress(EMail.MySenderAddress(False, False))
            LogValue("EMail.MySenderAddress", S)
            If S = "" AndAlso isUitMail(EMail, False) Then
                S = EmailBewerkingen.GetSafeCurrentUser.Address
                LogValue("GetSafeCurrentUser.Address", S)
                If S = "" Then
                    S = EMail.SentOnBehalfOfName
                    LogValue("EMail.SentOnBehalfOfName", S)
                End If
                If S = "" AndAlso EMail.oRDOMail IsNot Nothing Then
                    S = EMail.oRDOMail.ReplyRecipients.Session.CurrentUser.Address
                    LogValue("EMail.oRDOMail.ReplyRecipients.Session.CurrentUser.Address", S)
                End If
                If IsValidEmailFormat(S) = False Then S = ""
            End If
            ' Whatever the source, even a name such as SentOnBehalfOfName, a candidate that fails
            ' IsValidEmailFormat is returned as "".
            If IsValidEmailFormat(S) = False Then S = ""
            LogValue("Return Value", S)
            Return S
        Catch ex As Exception
            LogError(ex.Message, "")
            Return ""
        Finally
            LogHashCode("GetSenderAddress", False)
        End Try
    End Function
    ''' <summary>
    ''' Like with an empty pattern is true only for an empty string, so each test checks for
    ''' emptiness. With both values present the result is "Name (Address) " with a trailing space.
    ''' Name Like Address treats the address as a pattern, so an identical pair returns the name
    ''' alone.
    ''' </summary>
    Private Function CombineRecipient(ByRef Name As String, ByRef Address As String) As String
        If Name Like "" And Address Like "" Then
            ' When both are empty, Name, which is passed ByRef, is filled from common resource
            ' string 12 and then from the current user's address.
            If Name Like "" Then Name = LAN().ResString(12, ILang.ResStringType.RSCommon, Nothing)
            If Name Like "" Then Name = EmailBewerkingen.GetSafeCurrentUser.Address
            Return Name
        ElseIf Name Like "" Then
            Return Address
        ElseIf Address Like "" Then
            Return Name
        ElseIf Name Like Address Then
            Return Name
        Else
            Return Name & " " & "(" & Address & ") "
        End If
    End Function
End Module
