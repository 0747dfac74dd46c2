' Finds the mail that a reply or forward being composed answers, and classifies compose items from
' their Sent flag, recipients and subject. GetM2FParent first decides whether the item can have a
' parent at all, using the shared inline-response state, whether the item sits in Drafts, and
' HasReplyForwardInspector, which calls GetInspectorType. It then looks for the parent in three
' ways: by a known EntryID, by the selection of the explorer whose handle equals the previous
' foreground window, or by the current item of a matching inspector. A candidate is dropped when
' it sits in Outbox or Drafts, when its conversation topic or index prefix disagrees with the
' reply's, or when it is the reply itself. PreviousActiveOLWindow supplies the window handle that
' GetM2FParent matches windows against, and all results travel back through ByRef parameters.
Imports Microsoft.Office.Interop

Module InspectorControl
    ''' <summary>
    ''' Compose-window kinds held as bit values. Reply (2) and Forward (4) are separate bits, so
    ''' ReplyForwardInspector is 6, and an And with it is non-zero only for those two kinds; NewMail
    ''' (0) and OpenMail (1) both give 0.
    ''' </summary>
    Public Enum InspectorType
        NewMailInspector = 0
        OpenMailInspector = 1
        ReplyMailInspector = 2
        ForwardMailInspector = 4
        ReplyForwardInspector = (ReplyMailInspector Or ForwardMailInspector)
    End Enum

    ''' <summary>
    ''' Results are written only through the ByRef parameters. On each "no parent" exit the handle
    ''' and IDs are cleared, while ParentType is set only when a window match succeeds and otherwise
    ''' keeps the caller's value. ParentEntryID is also an input: a non-empty value on entry is
    ''' tried first through GetItemFromID.
    ''' </summary>
    Public Sub GetM2FParent(ByRef Inspector_Curr_MyItem As M2F_Mail, ByVal PreviousWindowHandle As Integer,
                                   ByRef ParentType As InspectorWrapper.ParentTypes, ByRef ParentHandle As Integer,
                                Optional ByRef ParentEntryID As String = "", Optional ByRef ParentStoreID As String = "")
        ' Trail of single characters appended as each branch is passed and logged at exit, so the
        ' log shows the path taken; upper-case letters mark the exception branches.
        Dim strBreak As String = "a"
        Dim strReturn As String
        Dim blnParentFound As Boolean
        Dim MailSubject As String
        Dim MyExplorer As Outlook.Explorer
        Dim ExplorerHandle As Integer
        Dim ParentMail As Object = Nothing

        Try
            PublicValues.LogMethod("GetM2FParent", True)
            MailSubject = Inspector_Curr_MyItem.OutlookSubject
            PublicValues.LogValue("Subject (from Outlook)", MailSubject)
            ' Reading IsExchange is wrapped so that a failure only records "C" and does not stop
            ' the search.
            Try
                strBreak = strBreak & "b"
                PublicValues.LogValue("Inspector_Curr_MyItem.IsExchange", Inspector_Curr_MyItem.IsExchange.ToString())
            Catch ex As Exception
                strBreak = strBreak & "C"
            End Try
            Dim ItemFolderPath As String = ""
            Dim DraftsFolderPath As String = ""
            If Not Inspector_Curr_MyItem.OLMail Is Nothing Then
                strBreak = strBreak & "1"
                If PublicValues.pInlineResponse Then   ' <== MUST come before the IsReply test
                    ' The inline parent's IDs are captured here. The Finally clears the shared
                    ' flag and parent on every path, so the state set for one inline response is
                    ' used by a single call only.
                    Try
                        If Not PublicValues.pInlineParent Is Nothing Then
                            ParentEntryID = PublicValues.pInlineParent.EntryID
                            ParentStoreID = PublicValues.pInlineParent.Parent.StoreID
                        Else
                            PublicValues.LogError("InlineParent object Is Nothing", -3474)
                        End If
                    Catch ex As Exception
                        PublicValues.LogError(ex.Message, "InlineResponse")
                    Finally
                        PublicValues.pInlineResponse = False
                        PublicValues.pInlineParent = Nothing
                    End Try
                ElseIf Not Inspector_Curr_MyItem.OLMail.Parent Is Nothing Then
                    strBreak = strBreak & "2"
                    Try
                        ' A failure reading the folder path leaves it empty, which the next test
                        ' treats the same as an item with no folder.
                        ItemFolderPath = Inspector_Curr_MyItem.OLMail.Parent.FolderPath
                        strBreak = strBreak & "3"
                    Catch ex As Exception
                    End Try
                    ' An item without a folder path is treated as having no parent; all outputs
                    ' are cleared before leaving.
                    If ItemFolderPath = "" Then
                        strBreak = strBreak & "4"
                        ParentHandle = 0
                        ParentEntryID = ""
                        ParentStoreID = ""
                        PublicValues.LogMessage("ItemFolderPath is empty or not found so has no Parent", CLogger.LogCommandType.StandardLog_Command)
                        Exit Sub
                    End If
                    Try
                        ' Drafts folder of the item's original store, looked up with True as the
                        ' third argument. Any failure leaves the path empty, and the test below
                        ' then ends the search.
                        DraftsFolderPath = FolderManipulation.GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderDrafts, Inspector_Curr_MyItem.StoreIDOriginal, True).FolderPath
                        strBreak = strBreak & "5"
                    Catch ex As Exception
                    End Try
                    If DraftsFolderPath = "" Then
                        strBreak = strBreak & "6"
                        ParentHandle = 0
                        ParentEntryID = ""
                        ParentStoreID = ""
                        PublicValues.LogMessage("Drafts folder not found so has no Parent", CLogger.LogCommandType.StandardLog_Command)
                        Exit Sub
                    End If

                    PublicValues.LogValue("Mail folderpath", ItemFolderPath)
                    PublicValues.LogValue("Drafts folderpath", DraftsFolderPath)
                    ' Case-insensitive path match: an item that already lives in Drafts is treated
                    ' as having no parent.
                    If StrComp(ItemFolderPath, DraftsFolderPath, CompareMethod.Text) = 0 Then
                        strBreak = strBreak & "7"
                        ParentHandle = 0
                        ParentEntryID = ""
                        ParentStoreID = ""
                        PublicValues.LogMessage("Is in drafts folder so has no Parent", CLogger.LogCommandType.StandardLog_Command)
                        Exit Sub
                    End If
                Else
                    ' "8" and "9" only record that there is no parent folder or no mail object;
                    ' the reply test below still runs in both cases.
                    strBreak = strBreak & "8"
                End If
            Else
                strBreak = strBreak & "9"
            End If
            ' check whether it looks like a reply
            If Not HasReplyForwardInspector(Inspector_Curr_MyItem) Then
                strBreak = strBreak & "d"
                ParentHandle = 0
                ParentEntryID = ""
                ParentStoreID = ""
                PublicValues.LogValue("HasReplyForwardInspector so has no Parent", "False")
                Exit Sub
            End If
            strBreak = strBreak & "e"
            blnParentFound = False
            ExplorerHandle = 0
            strReturn = ""
            ' A known EntryID, from the inline response or supplied by the caller, is resolved
            ' directly. When no store ID came with it, the item's original store is assumed.
            If ParentEntryID <> "" Then
                Try
                    strBreak = strBreak & "f"
                    If ParentStoreID = "" Then
                        strBreak = strBreak & "g"
                        ParentStoreID = Inspector_Curr_MyItem.StoreIDOriginal
                        PublicValues.LogMessage("ParentStoreID set to " & ParentStoreID.GetHashCode, CLogger.LogCommandType.StandardLog_Command)
                    End If
                    ParentMail = CType(FolderManipulation.getMAPI, Outlook._NameSpace).GetItemFromID(ParentEntryID, ParentStoreID)
                    blnParentFound = (ParentMail IsNot Nothing)
                Catch ex As Exception
                    strBreak = strBreak & "H"
                    PublicValues.LogMessage("Make Parent via GetItemFromID not successful, parent may be deleted or moved", CLogger.LogCommandType.StandardLog_Command)
                    ParentEntryID = ""
                    ParentStoreID = ""
                    ParentMail = Nothing
                    ' Setting the flag to True skips the window search below. Because ParentMail
                    ' is Nothing, the recheck after the search then ends the call as "not made".
                    blnParentFound = True
                End Try
            End If
            '
            If Not blnParentFound Then
                strBreak = strBreak & "i"
                ' Search the explorers for the one whose window was in front before this item
                ' opened; its first selected item is taken as the parent.
                For Each MyExplorer In PublicValues.AddIn.GetOLExplorers(False)
                    ExplorerHandle = InteropForms.GetSafeExplorerHandle(MyExplorer)
                    ' A handle of 0 or less never matches, so a previous-window value of 0 or -99
                    ' from PreviousActiveOLWindow skips every explorer.
                    If ExplorerHandle > 0 And ExplorerHandle = PreviousWindowHandle Then
                        ' selected item may be an explorer
                        ' So we SHOULD only get a parent in separate windows for Replies/Forwards
                        Try
                            strBreak = strBreak & "j"
                            ' Selection.Item is 1-based; an empty selection throws here and leaves
                            ' ParentMail as Nothing.
                            ParentMail = MyExplorer.Selection.Item(1)
                        Catch ex As Exception
                            strBreak = strBreak & "K"
                            ParentMail = Nothing
                        End Try
                        '
                        If ParentMail IsNot Nothing Then
                            Try
                                strBreak = strBreak & "l"
                                ParentEntryID = ParentMail.EntryID
                                ParentStoreID = ParentMail.Parent.StoreID
                                blnParentFound = True
                            Catch ex As Exception
                                strBreak = strBreak & "M"
                                blnParentFound = False
                            End Try
                        End If
                        '
                        If Not blnParentFound Then
                            Exit For  ' break out of the For Loop
                        End If
                        strBreak = strBreak & "n"
                        PublicValues.LogMessage("Parent found in Explorers", CLogger.LogCommandType.StandardLog_Command)
                        strReturn = ParentMail.Parent.folderpath
                        ' Or evaluates both sides, so both default-folder lookups run. A selected
                        ' item sitting in Outbox or Drafts is not a parent, and the call ends with
                        ' cleared outputs.
                        If strReturn = FolderManipulation.GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderOutbox, ParentStoreID, False).FolderPath Or _
                           strReturn = FolderManipulation.GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderDrafts, ParentStoreID, False).FolderPath Then
                            strBreak = strBreak & "o"
                            PublicValues.LogMessage("Parent mail folder is outbox or drafts so parent mail dismissed", CLogger.LogCommandType.StandardLog_Command)
                            blnParentFound = True
                            ParentMail = Nothing
                            ParentEntryID = ""
                            ParentStoreID = ""
                            ParentHandle = 0
                            Exit Sub
                        End If
                        strBreak = strBreak & "p"
                        ' Success: the explorer's handle becomes the parent handle, and ParentType
                        ' records that the parent came from an explorer.
                        ParentType = InspectorWrapper.ParentTypes.ParentTypeExplorer
                        ParentHandle = ExplorerHandle
                        Exit For
                    End If
                Next
                '
                If Not blnParentFound Then
                    ' Fallback: look for an open inspector whose window matches the previous
                    ' foreground window, and use its current item.
                    strBreak = strBreak & "q"
                    Dim MyActiveInspector As InspectorWrapper
                    Dim InspectorHandle As Integer = 0
                    For i As Integer = 0 To PublicValues.AddIn.GetOLActiveIInspectors(False).Count - 1 Step 1
                        MyActiveInspector = PublicValues.AddIn.GetOLActiveIInspectors(False)(i)
                        ' Entries without a wrapper or without CV_Item are skipped, because their
                        ' handle and item could not be tested.
                        If MyActiveInspector Is Nothing OrElse MyActiveInspector.CV_Item Is Nothing Then Continue For
                        InspectorHandle = InteropForms.GetSafeInspectorHandle(MyActiveInspector.InspectorObject, True)
                        If InspectorHandle > 0 And InspectorHandle = PreviousWindowHandle Then
                            'SENT items must be treated with great care
                            If MyActiveInspector.CV_Item.IsMsgFile Then
                                ' An item opened from a .msg file is never taken as a parent; the
                                ' loop ends with the IDs cleared.
                                strBreak = strBreak & "r"
                                blnParentFound = False
                                ParentEntryID = ""
                                ParentStoreID = ""
                                ParentMail = Nothing
                                Exit For
                            End If
                            '
                            'selected item may be an inspector
                            Try
                                strBreak = strBreak & "s"
                                ParentEntryID = MyActiveInspector.InspectorObject.CurrentItem.EntryID
                                ParentStoreID = MyActiveInspector.InspectorObject.CurrentItem.Parent.StoreID
                                ' The current item is fetched again by EntryID and store so that
                                ' ParentMail refers to the stored item. Any failure clears the
                                ' IDs, logs the error and ends the loop.
                                ParentMail = CType(FolderManipulation.getMAPI, Outlook._NameSpace).GetItemFromID(ParentEntryID, ParentStoreID)
                                blnParentFound = True
                            Catch ex As Exception
                                strBreak = strBreak & "T"
                                blnParentFound = False
                                ParentEntryID = ""
                                ParentStoreID = ""
                                ParentMail = Nothing
                                PublicValues.LogError(ex.Message, "x0145.CurrentItem.EntryID")
                            End Try

                            If Not blnParentFound Then
                                Exit For
                            End If
                            strBreak = strBreak & "u"
                            PublicValues.LogMessage("Parent found in IInspectors", CLogger.LogCommandType.StandardLog_Command)
                            strReturn = ParentMail.Parent.FolderPath

                            ' Same Outbox/Drafts rule as for explorers, but here the loop ends and
                            ' the recheck below reports "not made" instead of returning at once.
                            If strReturn = FolderManipulation.GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderOutbox, ParentStoreID, False).FolderPath Or _
                               strReturn = FolderManipulation.GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderDrafts, ParentStoreID, False).FolderPath Then
                                'SENT items MUST come here (or further in)
                                strBreak = strBreak & "v"
                                PublicValues.LogMessage("Parent mail folder is outbox or drafts so parent mail dismissed", CLogger.LogCommandType.StandardLog_Command)
                                blnParentFound = False
                                ParentEntryID = ""
                                ParentStoreID = ""
                                ParentMail = Nothing
                                Exit For
                            End If
                            strBreak = strBreak & "w"
                            ParentType = InspectorWrapper.ParentTypes.ParentTypeInspector
                            ParentHandle = InspectorHandle

                            Exit For
                        End If
                    Next
                End If
            End If
            ' Recomputed from ParentMail alone, so every earlier path that left it Nothing ends
            ' here.
            blnParentFound = (ParentMail IsNot Nothing)
            If Not blnParentFound Then
                PublicValues.LogMessage("x0444 not made", CLogger.LogCommandType.StandardLog_Command)
                Exit Sub
            End If

            PublicValues.Logger.Value("(potential!) x0444.MySubject", ParentMail.Subject)

            ' Conversation data for both mails, defaulting to empty strings when an item is
            ' absent, so the comparisons and log lines below always have values.
            Dim ReplyCI As String = "", ParentCI As String = "", ReplyCT As String = "", ParentCT As String = "", ReplyEID As String = "", ParentEID As String = ""
            If Inspector_Curr_MyItem IsNot Nothing Then
                strBreak = strBreak & "x"
                ReplyCI = Inspector_Curr_MyItem.Conversation_Index
                ReplyCT = Inspector_Curr_MyItem.Conversation_Topic
                ReplyEID = Inspector_Curr_MyItem.R_EntryID
            End If
            If ParentMail IsNot Nothing Then
                strBreak = strBreak & "y"
                ParentCI = ParentMail.ConversationIndex
                ParentCT = ParentMail.ConversationTopic
                ParentEID = ParentMail.EntryID
            End If
            PublicValues.LogValue("Reply Mail.ConversationIndex", ReplyCI)
            PublicValues.LogValue("ParentMail.ConversationIndex", ParentCI)

            PublicValues.LogValue("Reply Mail.ConversationTopic", ReplyCT)
            PublicValues.LogValue("ParentMail.ConversationTopic", ParentCT)

            PublicValues.LogValue("Reply Mail.EntryID", ReplyEID)
            PublicValues.LogValue("ParentMail.EntryID", ParentEID)

            Dim CICompare As Boolean
            Dim CTCompare As Boolean
            ' Both results are only logged; the decisions below use their own case-insensitive
            ' tests.
            CICompare = CompareConversationIndices(ReplyCI, ParentCI)
            CTCompare = CompareConversationTopics(ReplyCT, ParentCT)
            PublicValues.LogValue("CompareConversationIndices", CICompare.ToString)
            PublicValues.LogValue("CompareConversationTopics (parent found)", CTCompare.ToString)
            ' A parent with a non-empty topic must match the reply's topic exactly, ignoring case.
            ' For example, "Budget" against "budget" passes, while "Budget" against "Budget Q3"
            ' fails and clears the parent.
            If ParentCT <> "" AndAlso StrComp(ReplyCT, ParentCT, CompareMethod.Text) <> 0 Then
                PublicValues.LogMessage("ConversationTopics (subjects) not equal", CLogger.LogCommandType.StandardLog_Command)
                blnParentFound = False
                ParentEntryID = ""
                ParentStoreID = ""
                ParentMail = Nothing
                Exit Sub
            End If
            ' When the reply's index is longer, its leading part must equal the parent's index.
            ' For example, with parent "ABCD", the reply "ABCD12" is cut to "ABCD" and passes,
            ' while "ABCE12" fails. A reply index of equal or shorter length is not checked.
            If ReplyCI <> "" And ParentCI <> "" Then
                If ReplyCI.Length > ParentCI.Length Then
                    ReplyCI = ReplyCI.Substring(0, ParentCI.Length)
                    If StrComp(ReplyCI, ParentCI, CompareMethod.Text) <> 0 Then
                        PublicValues.LogMessage("ConversationIndexes not equal", CLogger.LogCommandType.StandardLog_Command)
                        blnParentFound = False
                        ParentEntryID = ""
                        ParentStoreID = ""
                        ParentMail = Nothing
                        Exit Sub
                    End If
                End If
            End If

            ' From version 15 on, a parent with the reply's own EntryID is discarded. Unlike the
            ' checks above this does not exit, so ParentHandle and ParentType keep the values
            ' already found, and the Finally reports no parent.
            If PublicValues.GetOLVersionShort() >= 15 AndAlso ParentEntryID <> "" AndAlso ParentEntryID = Inspector_Curr_MyItem.R_EntryID Then
                ' could still happen in Inline Responses
                strBreak = strBreak & "z"
                ParentMail = Nothing
                ParentEntryID = ""
                ParentStoreID = ""
                PublicValues.LogMessage("Same EntryID as in inspector.Item, so parent is set to nothing", CLogger.LogCommandType.StandardLog_Command)
            End If

            strBreak = strBreak & "-"
        Catch ex As Exception
            ' Any unexpected error is logged, and the outputs keep whatever values had been set
            ' when it occurred.
            PublicValues.LogError(ex.Message, "")
        Finally
            ' The final log line depends only on ParentEntryID, so it reads "Is Nothing" whenever
            ' the ID was cleared, whatever ParentHandle holds.
            If ParentEntryID = "" Then
                PublicValues.LogMessage(">Parent Is Nothing<", CLogger.LogCommandType.StandardLog_Command)
            Else
                PublicValues.LogMessage(">Parent IsNOT Nothing<", CLogger.LogCommandType.StandardLog_Command)
            End If
            PublicValues.LogMethod("GetM2FParent (" & strBreak & ")", False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the foreground window handle when it belongs to Outlook, meaning it is in the
    ''' OLHandles list or its caption equals the active inspector's caption. Returns -99 when it is
    ''' not an Outlook window and 0 on any error; the handle tests in GetM2FParent never match
    ''' either value.
    ''' </summary>
    Friend Function PreviousActiveOLWindow() As Integer
        Dim PreviousWindow As Integer
        Dim PreviousWindowCaption As String
        Dim MyResult As Integer
        Dim Explorer_Caption As String = ""
        Dim Inspector_Caption As String = ""
        Try
            PublicValues.LogMethod("PreviousActiveOLWindow", True)
            ' Test whether "PreviousActiveOLWindow" is indeed an Outlook window
            PreviousWindow = CType(ObvoTor.APIs.GetForegroundWindow(), Integer)
            ' The code treats a result of 0 or more as "handle is known" and a negative result as
            ' not found.
            MyResult = PublicValues.OLHandles().InHandles(PreviousWindow)
            PreviousWindowCaption = WindowAPICalls.GetWindowCaption(PreviousWindow)
            PublicValues.LogValue("PreviousWindow", PreviousWindow.ToString & " [" & PreviousWindowCaption & "]")
            If MyResult >= 0 Then
                ' We found the handle in our OLHandles list
                PublicValues.LogMessage("It IS an Outlook window", CLogger.LogCommandType.StandardLog_Command)
                Return PreviousWindow
            Else
                Try
                    ' Caption reads are wrapped so that a missing explorer or inspector leaves the
                    ' caption empty rather than failing the whole call.
                    Explorer_Caption = PublicValues.AddIn.Application.ActiveExplorer.Caption
                Catch ex As Exception
                End Try
                Try
                    If Not PublicValues.AddIn.Application.ActiveInspector Is Nothing Then
                        Inspector_Caption = PublicValues.AddIn.Application.ActiveInspector.Caption
                    End If
                Catch ex As Exception
                End Try
                ' The empty-caption guard stops an untitled foreground window from matching when
                ' no inspector is active.
                If Inspector_Caption <> "" AndAlso PreviousWindowCaption = Inspector_Caption Then
                    ' It can still be a Reply/Forward window (with changed subject), not yet in OLHandles
                    PublicValues.LogMessage("It an Outlook window, but not yet in OLhandles (will come later)", CLogger.LogCommandType.StandardLog_Command)
                    Return PreviousWindow
                End If
                PublicValues.LogMessage("It's NOT an Outlook window", CLogger.LogCommandType.StandardLog_Command)
                Return -99
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            Return 0
        Finally
            PublicValues.LogMethod("PreviousActiveOLWindow", False)
        End Try
    End Function
    ''' <summary>
    ''' Classifies a mail from its state alone. A sent item is OpenMail; otherwise a non-empty
    ''' recipient line means Reply, then a non-empty subject means Forward, and anything else is
    ''' NewMail. For example, an unsent item with no recipients and subject "x" gives Forward (4).
    ''' Errors fall back to NewMail, and this overload uses the subject passed in rather than the
    ''' item's own.
    ''' </summary>
    Public Function GetInspectorType(ByRef Curr_M2F_Item As M2F_Mail, ItemSubject As String) As InspectorType
        Try
            Dim returnType As InspectorType = InspectorType.NewMailInspector
            Dim MailSubject As String = ItemSubject

            If Curr_M2F_Item.Sent Then
                returnType = InspectorType.OpenMailInspector  ' should work in either case
            Else
                If Curr_M2F_Item.MyTo(False) <> "" Then
                    returnType = InspectorType.ReplyMailInspector
                ElseIf MailSubject <> "" Then
                    returnType = InspectorType.ForwardMailInspector
                Else
                    returnType = InspectorType.NewMailInspector
                End If
            End If
            PublicValues.Logger.Value("GetInspectorType => GetInspectorType", InspType2String(returnType))
            Return returnType
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetInspectorType")
            Return InspectorType.NewMailInspector
        End Try
    End Function
    ''' <summary>
    ''' Same rules as the other overload, but the subject comes from MySubject(False) on the item
    ''' itself.
    ''' </summary>
    Public Function GetInspectorType(ByRef Curr_M2F_Item As M2F_Mail) As InspectorType
        Try
            Dim returnType As InspectorType = InspectorType.NewMailInspector
            Dim MailSubject As String = Curr_M2F_Item.MySubject(False)

            If Curr_M2F_Item.Sent Then
                returnType = InspectorType.OpenMailInspector  ' should work in either case
            Else
                If Curr_M2F_Item.MyTo(False) <> "" Then
                    returnType = InspectorType.ReplyMailInspector
                ElseIf MailSubject <> "" Then
                    returnType = InspectorType.ForwardMailInspector
                Else
                    returnType = InspectorType.NewMailInspector
                End If
            End If
            PublicValues.Logger.Value("GetInspectorType => GetInspectorType", InspType2String(returnType))
            Return returnType
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetInspectorType")
            Return InspectorType.NewMailInspector
        End Try
    End Function
    ''' <summary>
    ''' True when the type is Reply (2) or Forward (4): masking with 6 leaves 2 or 4 for those and 0
    ''' for New (0) and Open (1).
    ''' </summary>
    Private Function HasReplyForwardInspector(ByRef Curr_M2F_Item As M2F_Mail, sSubject As String) As Boolean
        Return ((GetInspectorType(Curr_M2F_Item, sSubject) And InspectorType.ReplyForwardInspector) <> 0)
    End Function
    ''' <summary>
    ''' Uses the subject as Outlook reports it; this is the overload GetM2FParent calls.
    ''' </summary>
    Private Function HasReplyForwardInspector(ByRef Curr_M2F_Item As M2F_Mail) As Boolean
        Return ((GetInspectorType(Curr_M2F_Item, Curr_M2F_Item.OutlookSubject) And InspectorType.ReplyForwardInspector) <> 0)
    End Function
    ''' <summary>
    ''' Names used for logging. ReplyForwardInspector (6) is never produced by GetInspectorType but
    ''' still has a name.
    ''' </summary>
    Private Function InspType2String(InspType As InspectorType) As String
        Try
            Select Case InspType
                Case InspectorType.NewMailInspector
                    Return "NewMailInspector"
                Case InspectorType.OpenMailInspector
                    Return "OpenMailInspector"
                Case InspectorType.ReplyMailInspector
                    Return "ReplyMailInspector"
                Case InspectorType.ForwardMailInspector
                    Return "ForwardMailInspector"
                Case InspectorType.ReplyForwardInspector
                    Return "ReplyForwardInspector"
                Case Else
                    Return "<Unknown>"
            End Select
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "InspType2String")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' True when the shorter index is a prefix of the longer one, in either direction. For example,
    ''' "ABC" and "ABCDE" compare their first 3 characters and match. Nothing or empty input gives
    ''' False, since the 0 returned converts to False.
    ''' </summary>
    Friend Function CompareConversationIndices(ByVal CI1 As String, ByVal CI2 As String) As Boolean
        Try

            If (CI1 Is Nothing) Or (CI2 Is Nothing) Then
                Return False
            End If
            If CI1 = "" Or CI2 = "" Then
                Return 0
            End If

            Dim iTestLength As Integer = CI1.Length
            If iTestLength > CI2.Length Then
                iTestLength = CI2.Length
            End If
            Return (CI1.Substring(0, iTestLength) = CI2.Substring(0, iTestLength))
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CompareConversationIndices")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Topic prefix test between an inspector's item and another object. It returns False unless
    ''' the wrapper has CV_Item, the object is a MailItem whose topic can be read, and both topics
    ''' are non-empty; then the first min(length) characters must match.
    ''' </summary>
    Friend Function CompareConversationTopics(ByVal MyInsp As InspectorWrapper, ByVal oMail As Object) As Boolean
        ' CI strings can be different length for the same reply chain
        Dim strRoute As String = "a"
        Try
            Dim CT1 As String = ""
            Dim CT2 As String = ""

            If ((MyInsp Is Nothing) Or (oMail Is Nothing)) Then
                Return False
            End If
            strRoute = strRoute & "b"
            If MyInsp.CV_Item Is Nothing Then
                Return False
            End If
            strRoute = strRoute & "c"
            CT1 = MyInsp.CV_Item.Conversation_Topic
            strRoute = strRoute & "d"
            Dim oMail2 As Outlook.MailItem = TryCast(oMail, Outlook.MailItem)
            strRoute = strRoute & "e"
            If oMail2 Is Nothing Then
                Return False
            End If
            strRoute = strRoute & "0"
            ' Reading the topic can throw on the mail object; that case returns False and leaves
            ' "E" in the logged route.
            Try
                CT2 = oMail2.ConversationTopic
            Catch ex As Exception
                strRoute = strRoute & "E"
                Return False
            End Try
            '
            strRoute = strRoute & "f"
            If CT1 Is Nothing Or CT2 Is Nothing Then
                Return False
            End If
            strRoute = strRoute & "g"
            If CT1 = "" Or CT2 = "" Then
                Return False
            End If
            strRoute = strRoute & "h"
            Dim iTestLength As Integer = CT1.Length
            If iTestLength > CT2.Length Then
                iTestLength = CT2.Length
            End If
            strRoute = strRoute & "i"
            If iTestLength = 0 Then
                Return False
            End If
            strRoute = strRoute & "j"
            Dim strTemp1 As String = CT1.Substring(0, iTestLength)
            Dim strTemp2 As String = CT2.Substring(0, iTestLength)
            Return (strTemp1 = strTemp2)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CompareConversationTopics")
            Return False
        Finally
            ' Runs on every Return, so the logged route shows where the test stopped; for example,
            ' "abcde" means it ended at the MailItem cast.
            PublicValues.LogMessage("CompareConversationTopics flow = " & strRoute, CLogger.LogCommandType.StandardLog_Command)
        End Try
    End Function
    ''' <summary>
    ''' String form used by GetM2FParent. Two empty topics count as equal, one empty topic as
    ''' unequal, and otherwise the shorter topic must be a prefix of the longer; for example,
    ''' "Budget" and "Budget review" compare 6 characters and return True. VB treats Nothing as
    ''' equal to "", so Nothing inputs follow the empty rules and never reach Length.
    ''' </summary>
    Friend Function CompareConversationTopics(ByVal CT1 As String, ByVal CT2 As String) As Boolean
        ' CI strings can be different length for the same reply chain
        Dim strRoute As String = "a"
        Try
            PublicValues.LogMethod("CompareConversationTopics (3)", True)
            If CT1 = "" And CT2 = "" Then
                Return True
            End If
            strRoute = strRoute & "b"
            PublicValues.LogValue("CT1", CT1)
            strRoute = strRoute & "c"
            PublicValues.LogValue("CT2", CT2)
            strRoute = strRoute & "d"
            If CT1 = "" Or CT2 = "" Then
                Return False
            End If
            strRoute = strRoute & "f"
            ' Equal-length strings that match return at once. Equal-length strings that differ
            ' fall through to the prefix test, which compares the full strings and returns False.
            If CT1.Length = CT2.Length Then
                If CT1 = CT2 Then
                    Return True
                End If
            End If
            strRoute = strRoute & "g"
            Dim iTestLength As Integer = CT1.Length
            strRoute = strRoute & "h"
            If iTestLength > CT2.Length Then
                iTestLength = CT2.Length
            End If
            strRoute = strRoute & "i"
            If iTestLength = 0 Then
                Return False
            End If
            strRoute = strRoute & "j"
            Return (CT1.Substring(0, iTestLength) = CT2.Substring(0, iTestLength))
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            Return False
        Finally
            PublicValues.LogMethod("CompareConversationTopics (" & strRoute & ")", False)
        End Try
    End Function

End Module
