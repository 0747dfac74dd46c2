' Saves an Outlook-style mail either by preparing a new outgoing item or by saving an already
' stored item. For a mail still being sent, it carries edited options onto the mail, registers
' folders, redirects the sent copy to a temp folder unless pDirectSend is set, corrects the store
' to match the sender's account, and writes the mail data for a later pass. For a stored mail, it
' copies the options back into the metadata, runs the single save and then moves the result from
' temp to its destination. MerkerHash is a breadcrumb of the steps reached and is logged on exit.
Option Explicit On

Imports AlriTo.mcInterface
Partial Module SaveProcedures
    Private Const RecSeparator1 As String = "<|>"
    Private Const RecSeparator2 As String = "*?*"
    Friend Const M2FAttHtml As String = "MailToFileAttachments.html"
    Private Const MaxShortcuts As Integer = 150
    Private m_bErrorMsg As Boolean
    ''' <summary>
    ''' Saves the selected mail and attachments to desired location.
    ''' </summary>
    ''' <param name="Meta">Metadata-structure containing Info</param>
    ''' <param name="Mail">The mail to save</param>
    ''' <param name="ShowMessages">Passed on to the single save</param>
    ''' <returns>True if the mail was processed</returns>
    Public Function M2FSave(ByRef Meta As FCMeta, ByRef Mail As M2F_Mail, Optional ShowMessages As Boolean = True) As Boolean
        Dim Result As Boolean = False
        ' Each step appends a marker. A sending mail that registers its folders ends with
        ' "a12-345bc", and a stored mail that gets through the save ends with "a789", so the exit
        ' log shows how far the call got.
        Dim MerkerHash As String = "a"
        Try
            LogMethod("M2FSave", True)
            If Mail Is Nothing Then
                Return False
            End If
            LogValue("Item.ItemSending", Mail.ItemSending.ToString)
            AddInCode.LogMailSaved(Mail, "1")

            LogRecipients(Mail, " 1")

            ' ItemSending chooses the branch, and the options are copied in opposite directions in
            ' the two branches.
            If Mail.ItemSending Then
                'This is a NEW mail (sending or saving as draft)
                ' - copy the modified data from meta to the mail (metadata deleted in last pass)
                If pMerkel Then
                    ' Only when pMerkel is set, the four option fields overwrite whatever the mail
                    ' held.
                    Mail.RemoveAtts = Meta.FCCommon.RemoveAttachments
                    Mail.SaveMailAtts = Meta.FCCommon.SaveAtt
                    Mail.ChangeName = Meta.FCCommon.NameMailChange
                    Mail.NewName = Meta.FCCommon.NameMailNew
                End If
                MerkerHash = MerkerHash & "1"
                MerkerHash = MerkerHash & "2"
                ' The "-" marker records that Register_M2FTemp returned True, so the sent-items
                ' folder of the mail's store and the saved items were registered.
                If Register_M2FTemp(False) Then
                    MerkerHash = MerkerHash & "-"
                    Register_SentItems_Folder(Mail.R_StoreID)
                    RegisterM2F_SavedItems()
                End If

                MerkerHash = MerkerHash & "3"
                ' The original sent folder is kept before any redirect, so it is still known after
                ' SaveSentMessageFolder is changed.
                Mail.ItemDefaultSaveSentMessageFolder = Mail.SaveSentMessageFolder
                MerkerHash = MerkerHash & "4"
                If Not pDirectSend Then
                    ' Unless pDirectSend is set, the sent copy lands in the add-in's temp folder.
                    Mail.SaveSentMessageFolder = PublicValues.AddIn.GetOLMailTempFolder()
                End If
                MerkerHash = MerkerHash & "5"
                LogValue("Item.ItemDefaultSaveSentMessageFolder", Mail.ItemDefaultSaveSentMessageFolder.FolderPath)
                LogValue("Item.SaveSentMessageFolder", Mail.SaveSentMessageFolder.FolderPath)

                'Find the store belonging to the sender
                Dim MerkerHash2 As String = "a"
                Try
                    ' The sender is compared with each account's Name and SMTPAddress, and the
                    ' first account that matches decides the store.
                    Dim mSender As String = Mail.MySender(False)
                    If mSender <> "" Then
                        MerkerHash2 = MerkerHash2 & "b"
                        For i As Integer = 0 To M2FMain.AllAccounts.Count - 1
                            MerkerHash2 = MerkerHash2 & "c"
                            If mSender = M2FMain.AllAccounts(i).Name Or
                               mSender = M2FMain.AllAccounts(i).SMTPAddress Then
                                MerkerHash2 = MerkerHash2 & "d"
                                ' If the matching account already uses this store, the loop stops
                                ' without changing anything.
                                If Mail.StoreIDOriginal = M2FMain.AllAccounts(i).StoreID Then Exit For
                                MerkerHash2 = MerkerHash2 & "e"
                                ' Only hash codes of the store IDs are written to the log.
                                LogMessage("==> Changing StoreID from " & Mail.StoreIDOriginal.GetHashCode & " to " & M2FMain.AllAccounts(i).StoreID.GetHashCode, CLogger.LogCommandType.StandardLog_Command)
                                Mail.StoreIDOriginal = M2FMain.AllAccounts(i).StoreID
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' A failure here is only logged, so StoreIDOriginal keeps its earlier value
                    ' and the save goes on.
                    LogError(ex.Message, "Trying to find store belonging to sender (" & MerkerHash2 & ")")
                End Try
                LogHashCode(Mail.StoreIDOriginal, "Item.StoreIDOriginal", False)
                ' This takes the store ID after any correction by the sender search.
                Mail.StoreIDViaFolder = Mail.StoreIDOriginal

                'Save the metadata to a temporary location
                MerkerHash = MerkerHash & "b"
                writeMailData(Mail)
                MerkerHash = MerkerHash & "c"
                ' Result becomes True once writeMailData returns without throwing.
                Result = True

                LogRecipients(Mail, " 2")
                AddInCode.LogMailSaved(Mail, "2")
            Else
                'Mail was saved in the mail-store, the normal way
                ' - copy the modified data from the mail to meta
                If pMerkel And (Mail.MailStatus = M2F_Mail.M2F_MailStatus.Outgoing) Then
                    ' Only for outgoing mails with pMerkel set are the mail's options written back
                    ' into the metadata.
                    Meta.FCCommon.RemoveAttachments = Mail.RemoveAtts
                    Meta.FCCommon.SaveAtt = Mail.SaveMailAtts
                    Meta.FCCommon.NameMailChange = Mail.ChangeName
                    Meta.FCCommon.NameMailNew = Mail.NewName
                End If
                MerkerHash = MerkerHash & "7"
                ' pManualSave stays True only during the single save, and the Finally resets it
                ' even if the save throws.
                pManualSave = True
                Try
                LogMailInfo(Mail)
                MerkerHash = MerkerHash & "8"
                Dim SaveInfo As Object = Nothing
                ' SaveInfo starts as Nothing and is passed on to MoveFromTempToDestination.
                Result = M2FSingleSaveDotNET(Meta, Mail, SaveInfo, False, ShowMessages)
                MerkerHash = MerkerHash & "9"
                If Result Then
                    ' The move from temp runs only when the single save reports success.
                    MoveFromTempToDestination(Meta, Mail, SaveInfo)
                End If

                LogRecipients(Mail, " 3")
                Finally
                pManualSave = False
                End Try
            End If
            Return Result
        Catch ex As Exception
            LogError(ex.Message, "")
            ' On an exception, Result is returned as it stood, so a failure after Result was set
            ' still returns True.
            Return Result
        Finally
            ' The breadcrumb is logged in every case, including early returns and exceptions.
            LogMethod("M2FSave (" & MerkerHash & ")", False)
        End Try
    End Function
End Module
