' Moves a mail file that was first written to a temporary folder to its final location, along with
' its saved attachments and an optional .m2fxml sidecar. That location is either a local or
' network folder or, when the destination starts with "https", a SharePoint library reached
' through SharepointManager. One procedure runs the steps in a fixed order: the mail file, then
' local attachment moves, then the sidecar, then registration of the temp file when local IO
' failed, and finally an optional block that replaces real attachments on the live mail item with
' one HTML file listing their saved paths. State is shared through the ByRef Meta, EMail and
' MailItem arguments and the PublicValues settings. Each step appends letters to a breadcrumb
' string that is logged when the procedure exits.
Imports System.IO
Imports AlriTo.CLogger
Imports AlriTo.Ctools

Partial Module SaveProcedures

#Region "File Save Postponed + MoveToDestination"

    ''' <summary>
    ''' Meta supplies the source folder, destination, file name and save timestamp, and EMail
    ''' supplies the attachment list. MailItem is the live mail object; the final block replaces it
    ''' with EMail.OriginalOLItem when it is Nothing, and because it is ByRef the caller sees that
    ''' replacement. Every exception is caught and logged by the outer handler, so the procedure
    ''' always returns normally.
    ''' </summary>
    Private Sub MoveFromTempToDestination(ByRef Meta As mcInterface.FCMeta, ByRef EMail As M2F_Mail, ByRef MailItem As Object)
        ' Breadcrumb of the path taken: each step appends a letter, uppercase letters mark catch
        ' or failure branches, and the whole string is logged in the final LogMethod call. For
        ' example, a local save whose destination does not exist yet and whose move succeeds logs
        ' "aklx" plus later letters, while a failed FileInfo move adds "M" followed by the
        ' fallback letters "n" and "p".
        Dim err As String = "a"
        Dim attachdestinations As List(Of M2F_Attachment) 'Needs destination folder
        Dim fi As FileInfo
        ' Despite its name, this flag is True when the current step succeeded and False when it
        ' failed; it is reset before each step of the local branch and reused for the attachment
        ' moves.
        Dim NotSuccess As Boolean 'General success variable
        ' Set only by the two outer catch blocks; when True it blocks the .m2fxml move and makes
        ' the procedure hand the paths to AddTempMsgToReg.
        Dim MailSaveFailed As Boolean 'IO failed during this routine
        Dim usesharepoint As Boolean
        Try
            'NOTE: This routine only runs if all IO from tempfile to file has NOT yet taken place!!!
            PublicValues.LogMethod("MoveFromTempToDestination", True)
            '>>Files to be moved should be registered using Register_Temp_Mail, and it should be checked if they exist before calling this line!!!   (Done in MoveTo_Destination())
            If PublicValues.pTmpSaveDir = "" Then
                ' An empty temp folder setting ends the procedure before any IO; the outer Finally
                ' still runs and logs the breadcrumb, here "ab".
                err = err & "b"
                PublicValues.LogMessage("pTmpSaveDir = <empty>!!", LogCommandType.StandardLog_Command)
                Exit Sub
            End If
            ' The attachment list is read once here and drives both the SharePoint upload loop and
            ' the later local move loop.
            attachdestinations = EMail.MyAttachments
            NotSuccess = False
            MailSaveFailed = False
            usesharepoint = False
            Dim SourcePath As String = ""
            Dim DestinationPath As String = ""
            '#### Part 1 of patch
            If Not (Meta.FCOutput.SourcePath = "" Or Meta.FCOutput.FileName = "") Then
                ' The mail step runs only when both the source folder and the file name are set,
                ' and "Or" evaluates both tests; when it is skipped, SourcePath and
                ' DestinationPath stay empty for the later steps. The SharePoint choice is a
                ' case-sensitive check for the leading text "https".
                usesharepoint = Meta.FCOutput.DestinationPath.StartsWith("https")

                ' GetFileName combines each folder with the same file name, so the mail keeps its
                ' name at the destination; both results are logged and reused by the sidecar and
                ' registration steps.
                SourcePath = GetFileName(Meta.FCOutput.SourcePath, Meta.FCOutput.FileName)
                DestinationPath = GetFileName(Meta.FCOutput.DestinationPath, Meta.FCOutput.FileName)
                PublicValues.LogValue("SourceFile", SourcePath)
                PublicValues.LogValue("DestinationFile", DestinationPath)

                ' Any exception not handled by an inner Try lands in the Catch of this block,
                ' which appends "V" and sets MailSaveFailed.
                Try
                    ''Start doing IO actions
                    If usesharepoint Then
                        ' Upload the file to Sharepoint
                        Dim UploadSucces As Boolean = True
                        ' DisassembleSPLink fills these three strings from the https destination.
                        ' The protocol selects the client context, and the server URL plus
                        ' server-relative URL tell UploadFileToSP where the file goes.
                        Dim protocol As String = ""
                        Dim serverUrl As String = ""
                        Dim serverRelativeUrl As String = ""
                        ' During Initialize, the EML and MSG files are verified. Only FCOutput.DestinationPath and FCOutput.FileName can https-links
                        SharepointManager.DisassembleSPLink(Meta.FCOutput.DestinationPath, protocol, serverUrl, serverRelativeUrl)

                        Dim objClientContext As Microsoft.SharePoint.Client.ClientContext = SharepointManager.GetClientContext(protocol)

                        ' On a failed upload the local temp file is left in place and the
                        ' attachment uploads are skipped. MailSaveFailed is not set, so
                        ' AddTempMsgToReg is not called for this failure.
                        If Not SharepointManager.UploadFileToSP(objClientContext, SourcePath, serverUrl, serverRelativeUrl) Then
                            If PublicValues.pm2fShowLog Then ManyToFile.AddToManyToFileLog("Mail could not be uploaded to Sharepoint: " & Meta.FCOutput.FileName)
                            PublicValues.LogMessage("Upload failed", LogCommandType.StandardLog_Command)
                            ' The prompt appears only while pSPUploadUserMsg is True; choosing
                            ' Cancel clears the flag, so further failed uploads are only logged
                            ' for as long as it stays False.
                            If PublicValues.pSPUploadUserMsg = True Then
                                PublicValues.LogMessage("User message", LogCommandType.StandardLog_Command)
                                If MsgBox(LanReg.LAN().ResString(242, ILang.ResStringType.RSCaptions, Nothing), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "MailToFile") = MsgBoxResult.Cancel Then
                                    PublicValues.pSPUploadUserMsg = False
                                End If
                            End If
                            UploadSucces = False
                        End If

                        ' After a successful upload the local copy is deleted, with read-only
                        ' cleared first because FileInfo.Delete fails on read-only files. A delete
                        ' failure is only logged, since the mail already reached SharePoint.
                        If UploadSucces Then 'Msg file successfully uploaded
                            SourcePath = Meta.FCOutput.SourcePath & Meta.FCOutput.FileName
                            If File.Exists(SourcePath) Then
                                Try
                                    fi = New FileInfo(SourcePath)
                                    If fi.IsReadOnly Then fi.IsReadOnly = False
                                    fi.Delete()
                                Catch ex As Exception
                                    PublicValues.LogError(ex.Message, "MoveFromTempToDestination after successful SP upload, trying to delete sourcefile: " & SourcePath)
                                Finally
                                    fi = Nothing
                                End Try
                            Else
                                PublicValues.LogError("Sourcefile Not found: " & SourcePath, "MoveFromTempToDestination after successful SP upload")
                            End If
                        End If

                        ' Only attachments whose Status is IOSaved are uploaded, into the same
                        ' SharePoint folder as the mail, each with a fresh client context from
                        ' GetClientContext. A successful upload deletes the local file; a failed
                        ' one leaves it, is counted, and the count is logged once after the loop.
                        ' SourcePath is overwritten with each uploaded attachment's path.
                        If UploadSucces Then 'Attachments
                            Dim FailedAttachments As Integer = 0

                            For Each Att As M2F_Attachment In attachdestinations
                                If Att.Status = M2F_Attachment.AttachmentSaveIO.IOSaved Then
                                    objClientContext = SharepointManager.GetClientContext(protocol)
                                    If SharepointManager.UploadFileToSP(objClientContext, Att.FullName, serverUrl, serverRelativeUrl) Then
                                        SourcePath = Att.FullName
                                        If File.Exists(SourcePath) Then
                                            Try
                                                fi = New FileInfo(SourcePath)
                                                If fi.IsReadOnly Then fi.IsReadOnly = False
                                                fi.Delete()
                                            Catch ex As Exception
                                                PublicValues.LogError(ex.Message, "Trying to delete attachment: " & Att.Filename)
                                            Finally
                                                fi = Nothing
                                            End Try
                                        End If
                                    Else
                                        FailedAttachments += 1
                                    End If
                                End If
                            Next
                            If FailedAttachments > 0 Then
                                PublicValues.LogError("Failed to upload " & FailedAttachments.ToString() & " attachments", "")
                            End If
                        End If
                    Else
                        ' Local branch, starting with success assumed. An existing destination
                        ' file is removed first because FileInfo.MoveTo fails when the target
                        ' already exists.
                        NotSuccess = True
#Region "Clear Destination File"
                        If File.Exists(DestinationPath) Then
                            Dim MyFileInfo As FileInfo
                            err = err & "c"
                            'Try to only alter the destination file if it really exists :)
                            MyFileInfo = New FileInfo(DestinationPath)
                            ' If the plain delete throws, NotSuccess turns False and the fallback
                            ' below runs instead.
                            Try
                                err = err & "d"
                                MyFileInfo.IsReadOnly = False
                                MyFileInfo.Delete()
                                MyFileInfo.Refresh()
                            Catch ex As Exception
                                err = err & "E"
                                NotSuccess = False
                            End Try
                            MyFileInfo = Nothing
                        End If
                        ' Fallback: read-only is cleared through ClearReadOnlyNew, then through
                        ' ClearReadOnlyFSO if the first reports failure, and the file is removed
                        ' with File.Delete. An exception from that delete is not caught here and
                        ' ends the mail step in the outer Catch with "V".
                        If NotSuccess = False Then
                            err = err & "f"
                            NotSuccess = True

                            NotSuccess = FileSystemManipulation.ClearReadOnlyNew(DestinationPath)      'Use API call for file attributes
                            If NotSuccess = False Then
                                err = err & "g"
                                NotSuccess = FileSystemManipulation.ClearReadOnlyFSO(DestinationPath)     'Use VB FileSystemObject for file attributes
                            End If

                            If NotSuccess Then
                                err = err & "h"
                                'All attributes like 'ReadOnly' are removed from file, so we view it as ours to delete :)
                                File.Delete(DestinationPath)
                            Else
                                err = err & "I"
                                PublicValues.LogError("Destination File NOT cleared readonly (" & err & ")", "")
                                NotSuccess = False
                            End If

                            ' A destination that still cannot be cleared is only logged; the move
                            ' below is still attempted and, with the target present, drops into
                            ' its fallback path.
                            If NotSuccess = False Then
                                err = err & "j"
                                PublicValues.LogError("Existing destination file that must be replaced cannot be deleted for some reason! (" & DestinationPath & ")", "")
                                PublicValues.LogMessage("  (New msg file still exists on local tmp folder)", LogCommandType.StandardLog_Command)
                            End If
                        End If
#End Region
                        'File is //presumably// removed -OR- already was not present, we can now move the tempfile to the new location :D

                        err = err & "k"
                        ' MoveTo retargets fi to the new path, so the timestamps and read-only
                        ' flag set next apply to the destination file. It gets
                        ' Meta.FCOutput.SaveDateTime as both creation and last-write time and is
                        ' then made read-only.
                        fi = New FileInfo(SourcePath)
                        NotSuccess = True
                        Try
                            err = err & "l"
                            If fi.IsReadOnly Then fi.IsReadOnly = False
                            fi.MoveTo(DestinationPath)
                            fi.CreationTime = Meta.FCOutput.SaveDateTime
                            fi.LastWriteTime = Meta.FCOutput.SaveDateTime

                            fi.IsReadOnly = True
                            fi.Refresh()
                        Catch ex As Exception
                            ' Any failure in the move or in setting the attributes sends control
                            ' to the fallback below.
                            err = err & "M"
                            PublicValues.LogError(ex.Message, "Moving file to destination using FileInfo")
                            NotSuccess = False
                        End Try
                        fi = Nothing
                        ' Fallback: the source's read-only flag is cleared (a failure is only
                        ' logged), its creation time is captured, and File.Move is tried. If that
                        ' throws, File.Copy with overwrite is used instead, and an exception from
                        ' Copy goes to the outer Catch.
                        If NotSuccess = False Then
                            err = err & "n"
                            NotSuccess = FileSystemManipulation.ClearReadOnlyNew(SourcePath)
                            If NotSuccess = False Then
                                err = err & "o"
                                PublicValues.LogMessage("Clearing Readonly failed! Continuing..", LogCommandType.StandardLog_Command)
                            End If

                            'Use this older?? copy+delete routine to preserve creationdate:
                            Dim SourceCreationDate As DateTime = File.GetCreationTime(SourcePath)
                            Try
                                err = err & "p"
                                '  Next mov to copy in error catch when new copy= fileexists >> copy(IOoverwrite=true)
                                File.Move(SourcePath, DestinationPath)
                            Catch ex As Exception
                                err = err & "Q"
                                PublicValues.LogError(ex.Message, "[MoveToDestination] File copied instead of moved, so DateCreated value is incorrect")
                                File.Copy(SourcePath, DestinationPath, True)
                            End Try

                            ' After a copy both files exist, so the source is deleted only in that
                            ' case; after a successful File.Move the source is already gone.
                            If File.Exists(SourcePath) And File.Exists(DestinationPath) Then
                                err = err & "r"
                                File.Delete(SourcePath)
                            End If
                            ' Puts the creation time captured before the move onto the
                            ' destination; SaveDateTime is not applied on this fallback path.
                            Try
                                err = err & "s"
                                'Set original creationdate
                                System.IO.File.SetCreationTime(DestinationPath, SourceCreationDate)
                            Catch ex As Exception
                                err = err & "T"
                                PublicValues.LogError(ex.Message, "[SetCreationTime] DateCreated value is incorrect")
                            End Try

                            ' Only a False return is acted on, and only by logging.
                            If FileSystemManipulation.SetReadOnlyNew(DestinationPath, False) = False Then
                                err = err & "u"
                                PublicValues.LogMessage("Destination file not made readonly", LogCommandType.StandardLog_Command)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' MailSaveFailed set here later blocks the sidecar move and triggers
                    ' AddTempMsgToReg.
                    err = err & "V"
                    PublicValues.LogError(ex.Message, "Move msg from source to destination (" & err & ")")
                    MailSaveFailed = True
                Finally
                    PublicValues.LogMessage("After move msg from temp to destination", LogCommandType.StandardLog_Command)
                End Try
            End If
            'bSourceFile and bMoveTo shall be used for *.m2fxml files if set in preferences

            Try
                ' Moves IOSaved attachments whose own DestinationPath is not an https link, after
                ' either branch above. Each target is the DestinationPath passed through
                ' M2FLib.GoodPath plus the attachment Filename. An exception outside the per-file
                ' Try, such as in the delete step, ends the loop for the remaining attachments and
                ' sets MailSaveFailed.
                err = err & "x"
                For Each att As M2F_Attachment In attachdestinations
                    If att.Status = M2F_Attachment.AttachmentSaveIO.IOSaved Then
                        If Not att.Status = M2F_Attachment.AttachmentSaveIO.IODont Then
                            If Not att.DestinationPath.StartsWith("https") Then
                                Dim AttSourcePath As String = att.FullName
                                Dim AttDestinationPath As String = M2FLib.GoodPath(att.DestinationPath, True, "\") & att.Filename
                                ' Same pattern as the mail: after MoveTo the instance points at
                                ' the destination, which gets the mail's SaveDateTime and is made
                                ' read-only.
                                fi = New FileInfo(AttSourcePath)
                                Try
                                    If fi.IsReadOnly Then fi.IsReadOnly = False
                                    fi.MoveTo(AttDestinationPath)
                                    fi.CreationTime = Meta.FCOutput.SaveDateTime
                                    fi.LastWriteTime = Meta.FCOutput.SaveDateTime
                                    fi.IsReadOnly = True
                                    fi.Refresh()
                                    NotSuccess = True
                                Catch ex As Exception
                                    PublicValues.LogError(ex.Message, "Moving attachmentdestination using FileInfo")
                                    NotSuccess = False
                                Finally
                                    fi = Nothing
                                End Try

                                'Check success, and if true, remove original file/directory
                                If NotSuccess Then
                                    ' After a successful move the original path normally no longer
                                    ' exists; the File.Exists check removes anything still present
                                    ' there.
                                    AttSourcePath = att.FullName
                                    If File.Exists(AttSourcePath) Then
                                        Dim fiDelete As New FileInfo(AttSourcePath)
                                        If fiDelete.IsReadOnly Then fiDelete.IsReadOnly = False
                                        fiDelete.Delete()
                                        fiDelete = Nothing
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                err = err & "V"
                PublicValues.LogError(ex.Message, "Move msg from source to destination (" & err & ")")
                MailSaveFailed = True
            Finally
                PublicValues.LogMessage("After move msg from temp to destination", LogCommandType.StandardLog_Command)
            End Try

            ' Sidecar step, skipped for SharePoint destinations and after any failed local IO.
            ' Each .m2fxml path is formed by cutting the path after its last dot and appending
            ' "m2fxml", so "C:\Tmp\Mail.msg" becomes "C:\Tmp\Mail.m2fxml". An existing destination
            ' sidecar is deleted first because File.Move does not overwrite, and failures of
            ' either step are only logged.
            If PublicValues.pUseM2FXMLFile And usesharepoint = False Then
                err = err & "i"
                If MailSaveFailed = False Then
                    If File.Exists(SourcePath.Substring(0, SourcePath.LastIndexOf(".") + 1) & "m2fxml") Then
                        err = err & "j"
                        If File.Exists(DestinationPath.Substring(0, DestinationPath.LastIndexOf(".") + 1) & "m2fxml") Then
                            Try
                                PublicValues.LogMessage("First try to remove existing destination file", LogCommandType.StandardLog_Command)
                                File.Delete(DestinationPath.Substring(0, DestinationPath.LastIndexOf(".") + 1) & "m2fxml")
                            Catch ex As Exception
                                PublicValues.LogError(ex.Message, "remove m2fxml destination file")
                            End Try
                        End If
                        Try
                            PublicValues.LogMessage("Before move m2fxml from temp to destination", LogCommandType.StandardLog_Command)
                            File.Move(SourcePath.Substring(0, SourcePath.LastIndexOf(".") + 1) & "m2fxml", DestinationPath.Substring(0, DestinationPath.LastIndexOf(".") + 1) & "m2fxml")
                            err = err & "k"
                        Catch ex As Exception
                            PublicValues.LogError(ex.Message, "move m2fxml file to destination (run Lagacy!)")
                        Finally
                            PublicValues.LogMessage("After move m2fxml from temp to destination", LogCommandType.StandardLog_Command)
                        End Try
                    End If
                End If
            End If

            'Specific for NON-File-on-close
            If MailSaveFailed Then
                ' Reached only after a local IO failure. SourcePath and DestinationPath are passed
                ' as they stand, which means empty when the mail step was skipped.
                PublicValues.LogMessage("Before add temp to reg", LogCommandType.StandardLog_Command)
                err = err & "m"
                AddTempMsgToReg(SourcePath, DestinationPath)
                PublicValues.LogMessage("After add temp to reg", LogCommandType.StandardLog_Command)
            End If


#Region "PATCH Addition"
            ' Runs when pIxtetro is set and EMail.IsMsgFile is False, whatever happened to the
            ' moves above. Its own Try keeps its failures contained, and "<Mrk>" separates its
            ' breadcrumb letters from the earlier ones.
            If PublicValues.pIxtetro And Not EMail.IsMsgFile Then
                Try
                    PublicValues.LogMethod("Ixtetro", True)
                    err += "<Mrk>"

                    Dim MyCurrentMAD As M2F_Mail = EMail
                    Dim sTempFilteredAttachmentFullname As String
                    Dim MyBoolean As Boolean
                    Dim sHtmlFileNameWithPath = ""
                    Dim AttFullnames As New List(Of String)

                    MyBoolean = True

                    Dim MyAttachmentsCount As Int16

                    ' A Nothing attachment list counts as zero attachments, so both index loops
                    ' below run no iterations.
                    If MyCurrentMAD.MyAttachments Is Nothing Then
                        MyAttachmentsCount = 0
                    Else
                        MyAttachmentsCount = MyCurrentMAD.MyAttachments.Count
                    End If

                    Dim i As Integer

                    If Meta.FCCommon.SaveAtt Then
                        err += "x"
                        ' Collects destination paths of real attachments (InlineStatus
                        ' ILIsAttachment, so inline items are left out), but only when SaveAtt is
                        ' set and both pm2fNoFiles and pm2fShowLog are off. The backward walk puts
                        ' the list in reverse attachment order.
                        For i = MyAttachmentsCount - 1 To 0 Step -1
                            err += "1"
                            If Not MyCurrentMAD.MyAttachments(i) Is Nothing Then
                                err += "2"
                                If MyCurrentMAD.MyAttachments(i).InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment And Not PublicValues.pm2fNoFiles And Not PublicValues.pm2fShowLog Then
                                    err += "3"
                                    'Get attachment filename for inclusion in log notification:
                                    sTempFilteredAttachmentFullname = MyCurrentMAD.MyAttachments(i).Filename
                                    If sTempFilteredAttachmentFullname = "" Then
                                        PublicValues.LogError("Cannot find attachment filename! (" & i.ToString & ")", "Add attachment names to list")
                                    Else
                                        ' Keeps only the part after the last backslash, so a
                                        ' Filename of "C:\Tmp\Report.pdf" yields "Report.pdf",
                                        ' which is then appended to the GoodPath form of that
                                        ' attachment's DestinationPath.
                                        sTempFilteredAttachmentFullname = sTempFilteredAttachmentFullname.Substring(sTempFilteredAttachmentFullname.LastIndexOf("\") + 1)

                                        sTempFilteredAttachmentFullname = M2FLib.GoodPath(MyCurrentMAD.MyAttachments(i).DestinationPath, True, "\") & sTempFilteredAttachmentFullname
                                        AttFullnames.Add(sTempFilteredAttachmentFullname)
                                    End If
                                End If
                            End If
                            'Atts did not need to be written to disk to have content to manipulate!
                        Next
                    Else
                        err += "y"
                    End If

                    PublicValues.LogValue("MailStatus", MyCurrentMAD.MailStatusLiteral)
                    PublicValues.LogValue("AttFullnames.Count", AttFullnames.Count.ToString)

                    ' With no FilePath yet, the folder part of the mail's destination is used, up
                    ' to and including the last backslash: "D:\Archive\Mail.msg" gives
                    ' "D:\Archive\".
                    PublicValues.LogValue("FilePath 1", MyCurrentMAD.FilePath)
                    'Construct temporary HTML file to be used as a/the attachment
                    If MyCurrentMAD.FilePath = "" Then

                        'This is the path that will be added to the item
                        MyCurrentMAD.FilePath = DestinationPath.Substring(0, DestinationPath.LastIndexOf("\") + 1)

                        PublicValues.LogValue("FilePath 2", MyCurrentMAD.FilePath)
                    End If

                    ' The collected paths and FilePath go to CreateHtmlFileForAttachments, whose
                    ' returned path is the HTML file attached, recorded and deleted below.
                    sHtmlFileNameWithPath = CreateHtmlFileForAttachments(AttFullnames, MyCurrentMAD.FilePath)

                    'MailItem By Reference because of AttachmentExtra
                    If MailItem Is Nothing Then MailItem = EMail.OriginalOLItem
                    ' MailItem is late bound, so member calls on it resolve at run time. It must
                    ' not be Nothing here, because "And" evaluates MailItem.attachments.count even
                    ' when RemoveAttachments is False.
                    If Meta.FCCommon.RemoveAttachments And MailItem.attachments.count > 0 Then

                        'Don't remove regualr Attachments, or the attachment will be saved as MailToFileAttachment.html
                        err += "4"

                        PublicValues.LogValue("HTMLFile", sHtmlFileNameWithPath)

                        ' Walking from the last index down keeps RemoveAt(i) from shifting entries
                        ' not yet visited: with three attachments, removing index 2 leaves indexes
                        ' 0 and 1 unchanged. Each real attachment is deleted from the mail item by
                        ' its OriginalName.
                        For i = MyAttachmentsCount - 1 To 0 Step -1
                            PublicValues.LogMessage("Remove Attachment '" & MyCurrentMAD.MyAttachments(i).OriginalName & "'?", LogCommandType.StandardLog_Command)
                            If MyCurrentMAD.MyAttachments(i).InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment Then
                                PublicValues.LogMessage("Yes", LogCommandType.StandardLog_Command)
                                MyBoolean = True
                                Try
                                    MailItem.Attachments.Item(MyCurrentMAD.MyAttachments(i).OriginalName).Delete()
                                Catch ex As System.Exception
                                    MyBoolean = False
                                End Try

                                ' On failure, the 1-based item number (i + 1) and name details are
                                ' logged and one retry is made. When MailItem is not Nothing, both
                                ' outcomes jump past the second attempt, so that attempt runs only
                                ' for a Nothing MailItem.
                                If MyBoolean = False Then
                                    PublicValues.LogMessage("Removing this attachment failed:", LogCommandType.StandardLog_Command)
                                    PublicValues.LogValue("Attachment number ", (i + 1).ToString & "/" & MyAttachmentsCount.ToString)
                                    PublicValues.LogValue("EMail.Attachments.Item(i+1).DisplayName", EMail.Attachments.Item(i + 1).DisplayName)
                                    PublicValues.LogValue("EMail.Attachments.Item(i+1).filename", EMail.Attachments.Item(i + 1).FileName)

                                    If Not MailItem Is Nothing Then
                                        'Unable to remove attachment, trying to renew MailItem
                                        PublicValues.LogMessage("Before renewed attempt at removing (1)", LogCommandType.StandardLog_Command)
                                        Try
                                            MailItem.attachments(MyCurrentMAD.MyAttachments(i).OriginalName).Delete()
                                            MyBoolean = True
                                            PublicValues.LogMessage("Removing succeeded !", LogCommandType.StandardLog_Command)
                                            GoTo AfterRemoveAttachment
                                        Catch ex As System.Exception
                                            PublicValues.LogMessage("Removing failed !", LogCommandType.StandardLog_Command)
                                            GoTo AfterRemoveAttachment
                                        End Try
                                    End If

                                    PublicValues.LogMessage("Before renewed attempt at removing (2)", LogCommandType.StandardLog_Command)
                                    Try
                                        MailItem.attachments(MyCurrentMAD.MyAttachments(i).OriginalName).Delete()
                                        PublicValues.LogMessage("Removing succeeded !", LogCommandType.StandardLog_Command)
                                        MyBoolean = True
                                    Catch ex As System.Exception
                                        PublicValues.LogMessage("Removing failed !", LogCommandType.StandardLog_Command)
                                    End Try
' The entry is dropped from MyAttachments only when its deletion on the mail item succeeded,
' keeping the list in step with the item.
AfterRemoveAttachment:
                                    'Handler save action had access to ORIGINAL mailitem, which shouldn't have been suddenly detroyed!!! Deletion should happen there as it now does, when attachment processing is finished:
                                    If MyBoolean Then MyCurrentMAD.MyAttachments.RemoveAt(i)
                                End If
                            Else
                                PublicValues.LogMessage("No", LogCommandType.StandardLog_Command)
                            End If
                        Next i

                        ' The item is saved once after the removal loop when there were
                        ' attachments; save errors are ignored, and DoEvents lets pending window
                        ' messages run.
                        If MyAttachmentsCount > 0 Then
                            Try
                                MailItem.save()
                                System.Windows.Forms.Application.DoEvents()
                            Catch ex As System.Exception
                                'Nothing to do!
                            End Try
                        End If
                    Else
                        PublicValues.LogMessage("Attachments not removed from file", LogCommandType.StandardLog_Command)
                    End If

                    ' If adding fails, one retry on MailItem follows. The second attempt, on
                    ' MyCurrentMAD.Attachments, is reached only when MailItem is Nothing, because
                    ' both outcomes of the retry jump to AfterAdHTML.
                    MyBoolean = True
                    Try
                        err += "5"
                        MailItem.Attachments.Add(sHtmlFileNameWithPath)
                    Catch ex As System.Exception
                        MyBoolean = False
                    End Try

                    If MyBoolean = False Then
                        PublicValues.LogMessage("Adding this attachment failed: '" & sHtmlFileNameWithPath & "'", LogCommandType.StandardLog_Command)
                        Dim ef As String = ""

                        If Not MailItem Is Nothing Then
                            'Unable to add attachment, trying to renew MailItem
                            PublicValues.LogMessage("Before renewed attempt at adding (1)", LogCommandType.StandardLog_Command)
                            Try
                                MailItem.Attachments.Add(sHtmlFileNameWithPath)
                                MyBoolean = True
                                PublicValues.LogMessage("Adding succeeded ! (1)", LogCommandType.StandardLog_Command)
                                GoTo AfterAdHTML
                            Catch ex As System.Exception
                                ef = ex.Message
                                PublicValues.LogMessage("Adding failed ! (1)", LogCommandType.StandardLog_Command)
                                GoTo AfterAdHTML
                            End Try
                        End If

                        PublicValues.LogMessage("Before renewed attempt at adding (2)", LogCommandType.StandardLog_Command)
                        Try
                            MyCurrentMAD.Attachments.Add(sHtmlFileNameWithPath)
                            PublicValues.LogMessage("Adding succeeded ! (2)", LogCommandType.StandardLog_Command)
                            MyBoolean = True
                        Catch ex As System.Exception
                            ef = ex.Message
                            PublicValues.LogMessage("Adding failed ! (2)", LogCommandType.StandardLog_Command)
                        End Try
AfterAdHTML:
                        ' A successful add also records the HTML file in MyAttachments, using its
                        ' path for both constructor arguments.
                        If MyBoolean Then
                            'Handler save action had access to ORIGINAL mailitem, which shouldn't have been suddenly added to!!! Therefore, we must add to the MAD explicitly (now):
                            MyCurrentMAD.MyAttachments.Add(New M2F_Attachment(sHtmlFileNameWithPath, sHtmlFileNameWithPath))
                        Else
                            ' Error text 59 gets its arguments from Split on "%&^", which yields
                            ' three items: "MailToFileAttachments.html", a line break, and the
                            ' trimmed exception message.
                            PublicValues.LogError("Adding attachment '" & sHtmlFileNameWithPath & "' failed: " & ef, "Add special HTML attachment [User message]")
                            MsgBox(LanReg.LAN().ResString(59, ILang.ResStringType.RSErrors, Split("MailToFileAttachments.html%&^" & ControlChars.NewLine & "%&^" & ControlChars.NewLine & ef.Trim, "%&^")), MsgBoxStyle.Critical, "MailToFile")
                        End If
                    End If
                    ' The item is saved right after the HTML attachment is added; a failure is
                    ' only logged.
                    If MyBoolean Then
                        PublicValues.LogMessage("HTML attachment added", LogCommandType.StandardLog_Command)
                        err += "6"
                        Try
                            If Not MailItem Is Nothing Then
                                System.Windows.Forms.Application.DoEvents()
                                MailItem.Save()
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        Catch ex As System.Exception
                            PublicValues.LogError(ex.Message, "Trying to save email after adding HTML File as attachment")
                        End Try
                    End If

                    ' The HTML file on disk is deleted whether or not attaching worked; a failure
                    ' is only logged.
                    Try
                        err += "7"
                        File.Delete(sHtmlFileNameWithPath)
                    Catch ex As System.Exception
                        PublicValues.LogError(ex.Message, "Deleting '" & sHtmlFileNameWithPath & "'")
                    End Try
                    MyCurrentMAD = Nothing
                Catch ex As System.Exception
                    PublicValues.LogError(ex.Message, "")
                Finally
                    PublicValues.LogMethod("Ixtetro (" & err & ")", False)
                End Try
            End If
#End Region
        Catch ex As System.Exception
            ' Catches whatever the inner handlers let through, so the caller never sees an
            ' exception; the Finally logs the complete breadcrumb.
            PublicValues.LogError(ex.Message, "")
        Finally
            PublicValues.LogMethod("MoveFromTempToDestination (" & err & ")", False)
        End Try
    End Sub
#End Region

End Module
