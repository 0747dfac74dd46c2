' Saves one mail item and its wanted attachments to disk, then records metadata, creates shortcuts
' and may move and print the mail. Attachments are classified first. Duplicate names are then
' flagged and tagged, and names are trimmed to a path-length budget. Each attachment is then
' written under a name not yet in use. Unless the call is for an attachment, the message file
' itself is written next, and its properties, dates, database reference and saved-list entry are
' updated. Shortcuts to saved files go into the SavedFiles folder, which is pruned to MaxShortcuts
' entries, and the startTask letter trail is logged in Finally.
Imports System.IO

Partial Module SaveProcedures

    ''' <summary>
    ''' Returns ItemSaved, which is whether the message file exists after the save steps. It also
    ''' returns True early when IsAttachment is set or when ManyToFileMode finds an attachment file
    ''' already present. It returns False when the pIxtetro check aborts the save or when any
    ''' exception is caught. OutgoingMail is set only when MoveMail succeeds.
    ''' </summary>
    Public Function M2FSingleSaveDotNET(ByRef Meta As mcInterface.FCMeta, ByRef EMail As M2F_Mail, ByRef OutgoingMail As Object, _
                                  Optional IsAttachment As Boolean = False, _
                                  Optional ByVal ShowErrorMessage As Boolean = True) As Boolean

        ' Each stage appends a letter or digit to this trail, and Finally logs it. A log line such
        ' as "abcd1234e" therefore shows how far a run got, even when an exception cut it short.
        Dim startTask As String = "a"
        Try
            Dim oRDOAttachment As Redemption.RDOAttachment = Nothing
            Dim fullPathAndName As String = ""                           'Inclusief path
            Dim ExtractFullName As String
            Dim fileName As String
            Dim ItemSaved As Boolean = False
            Dim i, n As Integer
            Dim nAtts As Short
            Dim j As Short
            Dim k As Integer
            Dim FnfL As Short
            Dim FNbase As Short
            Dim fileNameExtension As String = ""

            Dim DbRef As String = ""

            Dim dboProps As DSO21Properties.PropertiesToUpdate

            Dim fnp As FNParts
            Dim extN As Integer = 1
            Dim FldrN As String
            Dim fldrNr As Integer = 0
            ' saveDateTime becomes the file date of every saved attachment. The message file gets
            ' .MyDateTime instead.
            Dim saveDateTime As Date = EMailDate(EMail) 'Originele datum en tijd ontvangst
            Dim ConversationIndex, savedIn As String
            Dim FnfMsgL As String = ""
            Dim fdtIsSaved As Boolean
            Dim msg As Boolean = False
            Dim deletedZIP As Boolean = False
            Dim NewFN As String
            Dim IncementChar As Integer = 0
            Dim linkMade As Boolean = False
            Dim msgLinkMade As Boolean = False
            Dim TestDir As String = ""
            Dim binaryM2F As Boolean = False
            Dim FullNameM2F As String = ""
            Dim fnData As M2F_Mail.FileName_Data
            Dim M2FMetaData As New mcInterface.FCMeta
            ' A non-empty TmpSaveDir redirects every write into that folder. The intended folder
            ' is kept separately, in DestinationPath for attachments and in
            ' Meta.FCOutput.DestinationPath for the message.
            Dim UseTmpSaveDir As Boolean = PublicValues.TmpSaveDir <> ""
            Dim backupPath As String = ""
            Dim backupLnkPath As String = ""
            Dim LnkFileName As String = ""

            ' Static, so the value survives between calls. Once the user presses Cancel on the
            ' save-error box, or a quiet ManyToFile run sets it to False, no later call shows that
            ' box again.
            Static blnShow As Boolean = True
            PublicValues.LogMethod("M2FSingleSaveDotNET", True)
            With EMail
                ' A top-level mail is stored through EMailSave before any names are built. In
                ' attachment mode this step is skipped.
                If Not IsAttachment Then
                    startTask &= "b"
                    EmailBewerkingen.EMailSave(EMail, False, True)
                    startTask &= "c"
                End If

                PublicValues.LogValue("EMail.UserProperties.Count 1", .UserProperties.Count.ToString)
                ' With no attachment list, nAtts stays 0 and every attachment loop below runs zero
                ' times.
                If .MyAttachments Is Nothing Then
                    nAtts = 0
                Else
                    nAtts = .MyAttachments.Count
                End If

                PublicValues.LogValue("EMail.MyAttachments.Count", nAtts.ToString)

                .FileName = ConstructFileName(EMail, SaveAsOption.saoMSG, Meta, fldrNr)
                startTask &= "d"

                AddInCode.LogMailSaved(EMail, "1")

                CheckAttachments(EMail)
                ' Classification pass. Only attachments whose inline status is attachment, unknown
                ' or error are considered, and none at all when SkipAttachments is on. Every other
                ' attachment is set to IODont, so the later loops ignore it.
                For i = 0 To nAtts - 1
                    startTask &= "1"
                    If Not .MyAttachments(i) Is Nothing Then
                        startTask &= "2"
                        If (.MyAttachments(i).InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment Or _
                            .MyAttachments(i).InlineStatus = M2F_Attachment.InLineResult.ILUnknown Or _
                            .MyAttachments(i).InlineStatus = M2F_Attachment.InLineResult.ILError) _
                            And Not PublicValues.SkipAttachments Then
                            startTask &= "3"
                            ' CalcSingleAttachment replaces the whole object and may give it a
                            ' different inline status. The original status is remembered so it can
                            ' be put back if the attachment still cannot be saved.
                            Dim orgStatus As M2F_Attachment.InLineResult = .MyAttachments(i).InlineStatus
                            If .MyAttachments(i).Status = M2F_Attachment.AttachmentSaveIO.IOError Then
                                ' One recalculation is tried for an attachment that previously
                                ' failed with IOError. Only attachments that come out as IOWant
                                ' get a constructed file name.
                                .MyAttachments(i) = CalcSingleAttachment(EMail, i, True, False, 0)
                            End If
                            If .MyAttachments(i).Status = M2F_Attachment.AttachmentSaveIO.IOWant Then
                                .MyAttachments(i).Filename = ConstructAttachmentName(EMail, i, saveDateTime, fldrNr)
                            End If
                            ' An attachment still in IOError after recalculation is parked as
                            ' IODont with its original inline status, so the write loop never
                            ' touches it.
                            If .MyAttachments(i).Status = M2F_Attachment.AttachmentSaveIO.IOError Then
                                'opruimen
                                .MyAttachments(i).Status = M2F_Attachment.AttachmentSaveIO.IODont
                                .MyAttachments(i).InlineStatus = orgStatus
                            End If
                        Else
                            startTask &= "4"
                            .MyAttachments(i).Status = M2F_Attachment.AttachmentSaveIO.IODont
                        End If
                    End If
                Next

                AddInCode.LogMailSaved(EMail, "2")

                'Doubles verwijderen
                If Not PublicValues.SkipAttachments Then
                    startTask &= "e"
                    ' Pairwise check over all IOWant attachments using case-insensitive name
                    ' comparison. Both members of a match are flagged, so three attachments named
                    ' "a.pdf" and "A.PDF" and "a.pdf" all get DoubleOccurrence set.
                    For i = 0 To nAtts - 1
                        If Not .MyAttachments(i) Is Nothing Then
                            If .MyAttachments(i).Status = M2F_Attachment.AttachmentSaveIO.IOWant Then
                                For k = 0 To nAtts - 1
                                    If .MyAttachments(k) IsNot Nothing AndAlso .MyAttachments(k).Status = M2F_Attachment.AttachmentSaveIO.IOWant Then
                                        If k <> i Then
                                            If StrComp(.MyAttachments(k).Filename, .MyAttachments(i).Filename, CompareMethod.Text) = 0 Then
                                                .MyAttachments(k).DoubleOccurrence = True
                                                .MyAttachments(i).DoubleOccurrence = True
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If

                AddInCode.LogMailSaved(EMail, "3")

                ' FNbase starts at the configured maximum name length. FnfL becomes the longest
                ' target folder path. The attachment-folder paths count only when the
                ' AttachmentFolders setting is on.
                FNbase = LanReg.REG.MaxSubLength
                FnfL = Len(.FilePath)
                If INIRegistryLib.M2FRegSetting("AttachmentFolders", False) Then
                    startTask &= "f"
                    If Len(.AttMailPath) > FnfL Then FnfL = Len(.AttMailPath)
                    If Len(.AttParentPath) > FnfL Then FnfL = Len(.AttParentPath)
                End If
                'Problems with saves with very long filenames:
                If FnfL + FNbase > 240 Then

                    'Test, datebasis kan dan niet worden gebruikt
                    startTask &= "g"

                    ' Folder length plus name budget is held to 240 characters. For example, a
                    ' 210-character folder with a MaxSubLength of 60 gives 270, so FNbase drops to
                    ' 30. Because 30 is under 45, the short name length is logged.
                    FNbase = 240 - FnfL
                    If FNbase < 45 Then
                        PublicValues.LogMessage("File name length will be " & FNbase.ToString & "!", CLogger.LogCommandType.StandardLog_Command)
                    End If
                End If
                extN = 1

                AddInCode.LogMailSaved(EMail, "4")

                '21-01-2020
                If Not PublicValues.SkipAttachments Then
                    ' Each flagged duplicate that is a real attachment gets a tag made of
                    ' SignOpen, "A", the running counter extN and SignClose. The tag goes before
                    ' the first SignOpen already in the name, otherwise before the last dot,
                    ' otherwise at the end. If SignOpen were "(" and SignClose ")", the first two
                    ' duplicates "x.pdf" would become "x(A1).pdf" and "x(A2).pdf".
                    For i = 0 To nAtts - 1
                        If .MyAttachments(i) IsNot Nothing Then
                            If .MyAttachments(i).InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment And .MyAttachments(i).DoubleOccurrence Then
                                j = InStr(.MyAttachments(i).Filename, .Settings.SignOpen)
                                If j > 0 Then
                                    .MyAttachments(i).Filename = Left(.MyAttachments(i).Filename, j - 1) & .Settings.SignOpen & "A" & extN & .Settings.SignClose & Mid(.MyAttachments(i).Filename, j)
                                Else
                                    j = InStrRev(.MyAttachments(i).Filename, ".")
                                    If j > 0 Then
                                        .MyAttachments(i).Filename = Left(.MyAttachments(i).Filename, j - 1) & .Settings.SignOpen & "A" & extN & .Settings.SignClose & Mid(.MyAttachments(i).Filename, j)
                                    Else
                                        .MyAttachments(i).Filename &= .Settings.SignOpen & "A" & extN & .Settings.SignClose
                                    End If
                                End If
                                ' If the name without its extension now exceeds FNbase, text
                                ' before the tag is cut so that the base length equals FNbase
                                ' exactly. For example, take a 60-character name ending in ".pdf"
                                ' with the tag at position 50 and FNbase 40. Then 40 - 56 + 49 =
                                ' 33 characters are kept, and the 11 characters from the tag on
                                ' follow. That gives 44 in total, or 40 without the extension.
                                If Len(.MyAttachments(i).Filename) - Len(GetExtension(.MyAttachments(i).Filename)) > FNbase Then
                                    j = InStr(.MyAttachments(i).Filename, .Settings.SignOpen & "A")
                                    If j > 0 Then
                                        .MyAttachments(i).Filename = Left(.MyAttachments(i).Filename, Math.Max(0, FNbase - Len(.MyAttachments(i).Filename) + Len(GetExtension(.MyAttachments(i).Filename)) + j - 1)) & Mid(.MyAttachments(i).Filename, j)
                                    End If
                                End If
                                ' extN counts across all flagged attachments, not per duplicate
                                ' group. Tags therefore run A1, A2, A3 in attachment order.
                                extN += 1
                            End If
                        End If
                    Next
                End If

                AddInCode.LogMailSaved(EMail, "5")

                ' Attachments go to AttParentPath when set, else AttMailPath, else the mail's own
                ' FilePath. The result is joined directly to the file name below.
                If .AttParentPath <> "" Then
                    startTask &= "h"
                    FldrN = .AttParentPath
                ElseIf .AttMailPath <> "" Then
                    startTask &= "i"
                    FldrN = .AttMailPath
                Else
                    startTask &= "j"
                    FldrN = .FilePath
                End If
                FldrN = M2FLib.GoodPath(FldrN, True, "\")
                ' In pIxtetro mode, an attachment whose name matches M2FAttHtml (ignoring case)
                ' aborts the whole save with a message. This happens before any attachment or the
                ' message is written, and the function returns False.
                If PublicValues.pIxtetro Then
                    For i = nAtts - 1 To 0 Step -1
                        If StrComp(.MyAttachments(i).Filename, M2FAttHtml, CompareMethod.Text) = 0 Then
                            MsgBox(LanReg.LAN().ResString(52, ILang.ResStringType.RSCommon, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                            M2FSingleSaveDotNET = False
                            Exit Function
                        End If
                    Next
                End If
                For n = 0 To nAtts - 1
                    startTask &= "A"
                    If Not .MyAttachments(n) Is Nothing Then
                        startTask &= "B"
                        ' An attachment enters the write branch when it is wanted, or when
                        ' CheckZip or ProcessAllAttachments is on, but only if it is a real
                        ' attachment and SkipAttachments is off. The actual write below still
                        ' requires IOWant.
                        If (.MyAttachments(n).Status = M2F_Attachment.AttachmentSaveIO.IOWant Or LanReg.REG.CheckZip Or PublicValues.ProcessAllAttachments) And .MyAttachments(n).InlineStatus = M2F_Attachment.InLineResult.ILIsAttachment And Not PublicValues.SkipAttachments Then
                            startTask &= "C"

                            oRDOAttachment = .MyAttachments(n).AttObject
                            startTask &= "D"

                            If oRDOAttachment Is Nothing Then
                                startTask &= "E"
                                PublicValues.LogMessage("[Err???] Item " & n + 1 & ": Att Is Nothing !!", CLogger.LogCommandType.StandardLog_Command)
                            Else
                                startTask &= "F"
                                ' An empty constructed name falls back to the attachment's own
                                ' file name. The name is then cleaned and filtered to allowed
                                ' characters together with the folder. Only the file part is
                                ' written back, so later naming uses the cleaned form.
                                If .MyAttachments(n).Filename = "" Then
                                    .MyAttachments(n).Filename = oRDOAttachment.FileName
                                End If
                                fileName = .MyAttachments(n).Filename
                                fullPathAndName = FldrN & fileName
                                fullPathAndName = FCBewaar.CleanFileName(fullPathAndName)
                                fullPathAndName = PublicValues.ApplyAllowedChars(fullPathAndName)
                                .MyAttachments(n).Filename = fullPathAndName.Substring(fullPathAndName.LastIndexOf("\") + 1)
                                startTask &= "G"
                                ' fnp splits the cleaned name into base and extension. The
                                ' collision loop and the final Filename both build on these parts.
                                fnp = GetAttFileNameParts(.MyAttachments(n))
                                PublicValues.LogValue("Attachment FullName", fullPathAndName)

                                PublicValues.StScr.UpdateStatus(LanReg.LAN().ResString(87, ILang.ResStringType.RSCaptions, Split(fileName & "%&^" & vbCrLf, "%&^")) & " " & FldrN)

                                ' In ManyToFileMode the full path is recorded first. If that file
                                ' already exists, the function returns True immediately, skipping
                                ' the remaining attachments, the message save and the shortcut
                                ' steps.
                                If PublicValues.ManyToFileMode Then
                                    .MyAttachments(n).FullName = fullPathAndName
                                    If System.IO.File.Exists(fullPathAndName) Then
                                        M2FSingleSaveDotNET = True
                                        Exit Function
                                    End If
                                End If
                                If .MyAttachments(n).Status = M2F_Attachment.AttachmentSaveIO.IOWant Then
                                    startTask &= "J"
                                    IncementChar = 0
                                    ' Collision handling inserts "_#n" before the extension,
                                    ' counting up from 1 until the path is unused. If "a.pdf" and
                                    ' "a_#1.pdf" both exist, the file becomes "a_#2.pdf". The
                                    ' check runs against the final folder, not the temporary one.
                                    Do While System.IO.File.Exists(fullPathAndName)
                                        startTask &= "K"
                                        IncementChar += 1
                                        fullPathAndName = FldrN & fnp.Name & "_#" & IncementChar & fnp.Ext
                                    Loop
                                    ' With a temporary directory, the intended folder (without its
                                    ' trailing separator) is stored in DestinationPath. Only the
                                    ' file name is moved under TmpSaveDir for the actual write.
                                    If UseTmpSaveDir Then
                                        Dim slash As String = M2FLib.GetSlashChar(fullPathAndName)
                                        .MyAttachments(n).DestinationPath = fullPathAndName.Substring(0, fullPathAndName.LastIndexOf(slash))
                                        fullPathAndName = PublicValues.TmpSaveDir & Path.GetFileName(fullPathAndName)
                                    End If
                                    PublicValues.LogMessage("Attachment fullname Changed to: " & fullPathAndName, CLogger.LogCommandType.StandardLog_Command)
                                    ' The result of TrySaveAtt decides between the success path
                                    ' and marking the attachment IOError.
                                    ItemSaved = TrySaveAtt(oRDOAttachment, fullPathAndName)
                                    If ItemSaved Then
                                        startTask &= "L"
                                        ' When RenameToZip is set, the saved file is renamed by
                                        ' RenameExtensionToZip. The returned name is used only
                                        ' when it is non-empty. RenameToZip itself is used later
                                        ' to swap the attachment inside the mail.
                                        If .MyAttachments(n).RenameToZip <> "" Then
                                            startTask &= "M"
                                            NewFN = RenameExtensionToZip(fullPathAndName)
                                            If NewFN <> "" Then
                                                fullPathAndName = NewFN
                                            End If
                                        End If

                                        ' The file date is set to the mail's receive date. A
                                        ' failure here is only logged, and the attachment is still
                                        ' marked IOSaved.
                                        If .MyAttachments(n).Status = M2F_Attachment.AttachmentSaveIO.IOWant Then
                                            startTask &= "N"
                                            'Change attachments save date
                                            If Not PublicValues.EF.FileSetDateTime(fullPathAndName, saveDateTime) Then
                                                PublicValues.LogError("EF.FileSetDateTime is False!", "")
                                            Else
                                                fdtIsSaved = True
                                            End If
                                            .MyAttachments(n).Status = M2F_Attachment.AttachmentSaveIO.IOSaved
                                        End If

                                        ' The stored Filename reflects the "_#n" name actually
                                        ' used, so later references match the file on disk.
                                        If IncementChar > 0 Then
                                            startTask &= "O"
                                            .MyAttachments(n).Filename = fnp.Name & "_#" & IncementChar & fnp.Ext
                                        End If
                                        If .MyAttachments(n).Status = M2F_Attachment.AttachmentSaveIO.IOSaved Then
                                            startTask &= "P"
                                            .MyAttachments(n).FullName = fullPathAndName
                                        End If

                                        ' A saved .msg attachment is passed to Legacy.UpdateFile
                                        ' with a fresh FCMeta. Afterwards the attachment's
                                        ' FullName is replaced by FullNameM2F.
                                        If fullPathAndName.ToLower.EndsWith(".msg") Then
                                            startTask &= "Q"
                                            M2FMetaData = New mcInterface.FCMeta
                                            binaryM2F = Legacy.UpdateFile(M2FMetaData, fullPathAndName, False, True, FullNameM2F)
                                            .MyAttachments(n).FullName = FullNameM2F
                                            PublicValues.LogValue("UpdateFile of msg attachment", binaryM2F.ToString)
                                        End If

                                        ' A shortcut for each saved attachment is made in the
                                        ' SavedFiles folder, except in SkipAttachments or
                                        ' ManyToFileMode. Errors are only logged and do not stop
                                        ' the loop.
                                        If Not PublicValues.SkipAttachments And Not PublicValues.ManyToFileMode Then
                                            Try
                                                backupLnkPath = fullPathAndName
                                                backupPath = fullPathAndName
                                                If ItemSaved And System.IO.File.Exists(fullPathAndName) And backupPath <> "" Then
                                                    LnkFileName = M2FMetaCollect.GetSavedFilesDir()
                                                    ' Without a SavedFiles folder, no shortcut can be
                                                    ' made for this attachment. Continue For moves
                                                    ' straight on to the next attachment.
                                                    If LnkFileName = "" Then
                                                        PublicValues.LogError("SERIOUS ERROR: Cannot find or create SavedFiles folder", "")
                                                        Continue For
                                                    End If
                                                    ' The saved path is split here. fullPathAndName
                                                    ' becomes the folder and TestDir becomes the bare
                                                    ' file name, which also serves as the shortcut's
                                                    ' name.
                                                    TestDir = M2FLib.GoodPath(backupPath, False, "\")
                                                    If TestDir.Contains("\") Then
                                                        fullPathAndName = TestDir.Substring(0, TestDir.LastIndexOf("\"))
                                                        TestDir = TestDir.Substring(TestDir.LastIndexOf("\") + 1)
                                                    Else
                                                        fullPathAndName = TestDir
                                                    End If

                                                    ' The shortcut points at DestinationPath plus the
                                                    ' file name, which is the final location rather than
                                                    ' the temporary copy. Destinations starting with
                                                    ' "https" get no shortcut.
                                                    If Not .MyAttachments(n).DestinationPath.StartsWith("https") AndAlso Directory.Exists(LnkFileName) AndAlso M2FLib.MakeShortcut(LnkFileName, TestDir, M2FLib.GoodPath(.MyAttachments(n).DestinationPath, True, "\") & TestDir, False) Then
                                                        linkMade = True
                                                    End If
                                                Else
                                                    PublicValues.LogError("Shortcut not made", "")
                                                    PublicValues.LogValue("ItemSaved", ItemSaved.ToString)
                                                    PublicValues.LogValue("FullName", backupLnkPath)
                                                    PublicValues.LogValue("SaveFile", backupPath)
                                                End If
                                            Catch ex As Exception
                                                PublicValues.LogError(ex.Message, "create shortcut of saved file")
                                            End Try
                                        End If

                                    Else
                                        startTask &= "R"
                                        .MyAttachments(n).Status = M2F_Attachment.AttachmentSaveIO.IOError
                                        PublicValues.LogError("Attachment '" & fullPathAndName & "' not saved!", "")
                                    End If ' ItemSaved
                                End If ' IOWant
                                startTask &= "S"
                                ' The reference is dropped after each attachment, so the next
                                ' iteration starts without a stale object.
                                oRDOAttachment = Nothing
                            End If ' oRDOAttachment is Nothing
                        End If 'att.iswanted
                    End If 'Att is not Nothing
                Next n

                AddInCode.LogMailSaved(EMail, "6")

                ' In attachment mode the work ends after the attachment phase. It returns True
                ' whatever the individual attachment results were.
                If IsAttachment Then
                    M2FSingleSaveDotNET = True
                    Exit Function
                End If
                LogRecipients(EMail, " a")

                GetMailIDFormat(EMail)
                startTask &= "k"
                ConversationIndex = .Conversation_Index
                PublicValues.LogValue("ConversationIndex", ConversationIndex)
                PublicValues.LogValue("InternalID", EMail.InternalID)

                ' A database reference is produced only when UseDB is on and ManyToFileMode is
                ' off. It later feeds dboProps and UpdateRefRecord.
                If LanReg.REG.UseDB And Not PublicValues.ManyToFileMode Then
                    startTask &= "l"
                    DbRef = Conversions.TPBIToStr(.Reference(False, ""))
                End If

                AddInCode.LogMailSaved(EMail, "7")

                'Replaced zip attachment
                For i = nAtts - 1 To 0 Step -1
                    If .MyAttachments(i) IsNot Nothing AndAlso .MyAttachments(i).RenameToZip <> "" Then
                        If Not File.Exists(.MyAttachments(i).RenameToZip) Then
                            PublicValues.LogError("Attachment '" & .MyAttachments(i).RenameToZip & "' not found!", "")
                        Else
                            Try
                                .oRDOMail.Attachments.Add(.MyAttachments(i).RenameToZip)
                                .oRDOMail.Attachments.Item(i + 1).Delete()
                            Catch ex As Exception
                                PublicValues.LogError("Replace Attachment '" & .MyAttachments(i).RenameToZip & "' with zip!", "")
                            End Try
                            Kill(.MyAttachments(i).RenameToZip)
                            deletedZIP = True
                        End If
                    End If
                Next

                AddInCode.LogMailSaved(EMail, "8")

                ' After any zip replacement the mail has changed, so it is stored again before the
                ' message file is written.
                If deletedZIP Then
                    startTask &= "m"
                    EmailBewerkingen.EMailSave(EMail, False, False)
                End If

                ' ExtractFullName is the name the message would have with a ".msg" extension. It
                ' is compared with the final name below to remove a leftover file.
                ExtractFullName = .FilePath & GetFileName(EMail, ".msg")
                PublicValues.LogValue(".FileName.DateTimePart", .FileName.DateTimePart)
                PublicValues.LogValue("SaveDate", saveDateTime.ToString)

                ' The actual target name uses the extension chosen by GetFileName for an empty
                ' argument.
                fullPathAndName = .FilePath & GetFileName(EMail, "")
                PublicValues.LogValue("FullName (1)", fullPathAndName)

                Meta.FCOutput.SaveDateTime = .MyDateTime

                ' In ManyToFileMode an existing message file skips the whole save block. ItemSaved
                ' then keeps whatever value the attachment loop left.
                If Not PublicValues.ManyToFileMode OrElse Not System.IO.File.Exists(fullPathAndName) Then
                    startTask &= "n"
                    'Het kan zijn dat datetimepart er niet tussen staat:
                    If Not .Settings.DateInFileName Then
                        startTask &= "o"
                        IncementChar = 0
                        Do While System.IO.File.Exists(fullPathAndName)
                            IncementChar += 1
                            fullPathAndName = Left(.FilePath & GetFileName(EMail, ""), Len(.FilePath & GetFileName(EMail, "")) - Len(.FileName.Extension)) & _
                            "_#" & IncementChar & .FileName.Extension
                        Loop
                        PublicValues.LogValue("FullName (2)", fullPathAndName)
                        If IncementChar > 0 Then
                            fnData = .FileName
                            fnData.AttSupPart = "_#" & IncementChar
                            .FileName = fnData
                        End If
                    End If
                    PublicValues.LogValue("FullName (3)", fullPathAndName)
                    ' The allowed-character filter runs after the uniqueness loop. A name changed
                    ' by the filter is not checked for existence again.
                    Dim fnNew As String = PublicValues.ApplyAllowedChars(fullPathAndName)
                    If StrComp(fullPathAndName, fnNew, CompareMethod.Text) <> 0 Then
                        fullPathAndName = fnNew
                        PublicValues.LogValue("FullName (3/2)", fullPathAndName)
                    End If

                    If fullPathAndName <> "" Then
                        ' Nothing is written unless SafeDeleteFile succeeds for the target path.
                        ' Otherwise only a log line records that the existing file could not be
                        ' removed.
                        If SafeDeleteFile(EMail, fullPathAndName) Then
                            startTask &= "p"
                            PublicValues.StScr.UpdateStatus(
                            LanReg.LAN().ResString(86, ILang.ResStringType.RSCaptions,
                            Split(.FileName.MsgSubjectPart & ".msg%&^" & vbCrLf & "%&^" & .FilePath, "%&^")))
                            'Only for update counters
                            PublicValues.UpdateCountersOnly = True
                            ' UpdateCountersOnly is raised just before this EMailSave call.
                            EmailBewerkingen.EMailSave(EMail, False, False)

                            PublicValues.LogValue("FullName (4)", fullPathAndName)
                            ' When the date is part of the name and the ".msg"-named file differs
                            ' from the new target, the stale file is removed. This applies only to
                            ' local paths and items that are not msg files.
                            If Not fullPathAndName.StartsWith("https") And Not EMail.IsMsgFile _
                                        AndAlso .Settings.DateInFileName AndAlso ExtractFullName <> "" And ExtractFullName <> fullPathAndName AndAlso System.IO.File.Exists(ExtractFullName) Then
                                If Not InteropForms.TryDelete(ExtractFullName) And EMail.IsMsgFile Then
                                    msg = True
                                End If
                            End If

                            ' msg marks an item that is already a msg file on disk. In that case
                            ' SaveAs is skipped and ItemSaved simply mirrors IsMsgFile.
                            If Not msg Then
                                If System.IO.File.Exists(fullPathAndName) And EMail.IsMsgFile Then
                                    msg = True
                                End If
                                If Not msg Then
                                    startTask &= "r"
                                    ' backupPath keeps the final-folder path before any temporary
                                    ' redirection. It is used later for the database record and
                                    ' the message shortcut.
                                    backupPath = fullPathAndName
                                    Dim slash As String = M2FLib.GetSlashChar(fullPathAndName)
                                    ' Meta.FCOutput receives the file name and the final folder.
                                    ' SourcePath is switched to the temporary folder only when
                                    ' that folder is used.
                                    Meta.FCOutput.FileName = fullPathAndName.Substring(fullPathAndName.LastIndexOf(slash) + 1)
                                    Meta.FCOutput.DestinationPath = .FilePath
                                    If UseTmpSaveDir Then
                                        'save to tmp dir
                                        fullPathAndName = PublicValues.TmpSaveDir & fullPathAndName.Substring(fullPathAndName.LastIndexOf(slash) + 1)
                                        Meta.FCOutput.SourcePath = PublicValues.TmpSaveDir
                                    End If
                                    ' If the temporary folder has vanished, it is recreated
                                    ' through GetTmpSavedir before SaveAs. Failure to recreate is
                                    ' logged, and the save is still attempted.
                                    If Not System.IO.Directory.Exists(PublicValues.TmpSaveDir) Then
                                        Try
                                            PublicValues.LogMessage("tmp dir not found, trying to recreate", CLogger.LogCommandType.StandardLog_Command)
                                            PublicValues.TmpSaveDir = M2FMetaCollect.GetTmpSavedir()
                                        Catch ex As Exception
                                            PublicValues.LogError(ex.Message, "Trying to create dir '" & PublicValues.TmpSaveDir & "'")
                                        End Try
                                    End If
                                    EMail.SaveAs(fullPathAndName)
                                    PublicValues.LogValue("FullName(5)", fullPathAndName)
                                End If
                                ' Success is judged by the file existing afterwards, not by any
                                ' result from SaveAs.
                                ItemSaved = System.IO.File.Exists(fullPathAndName)
                            Else
                                ItemSaved = EMail.IsMsgFile
                            End If
                            PublicValues.LogValue("ItemSaved", ItemSaved.ToString)

                            If PublicValues.ManyToFileMode And Not ItemSaved Then
                                ManyToFile.AddToManyToFileLog("File not saved: " & fullPathAndName)
                            End If
                            If ItemSaved Then
                                PublicValues.LogValue("EMail.NewMail", .NewMail)
                                ' M2F info is added to new mails only when AddM2FInfo is on.
                                ' Existing mails that are not msg files always get it.
                                If .NewMail Then
                                    If LanReg.REG.AddM2FInfo Then
                                        UserPropsModule.add_M2FInfo(EMail)
                                    End If
                                ElseIf Not EMail.IsMsgFile Then
                                    UserPropsModule.add_M2FInfo(EMail)
                                End If
                                PublicValues.LogValue("FullName (6)", fullPathAndName)
                                dboProps = DSO21Properties.PropertiesToUpdateFrom(EMail)

                                ' Properties are written only to a file that is not read-only.
                                ' dboProps is still passed to SaveXml below either way.
                                If Not FileSystemManipulation.isReadOnly(fullPathAndName) Then

                                    dboProps.CP_DBRef = DbRef
                                    dboProps.GP_FullName = RenameVariableToMsg(fullPathAndName)
                                    If fullPathAndName.ToLower.EndsWith(".m2f") Then dboProps.GP_M2FName = fullPathAndName
                                    If UseTmpSaveDir Then
                                        dboProps.GP_DestinationName = RenameVariableToMsg(backupPath)
                                    End If
                                    ' UpdateProperties may hand back a suffix in FnfMsgL. If it
                                    ' does, the suffix is added to AttSupPart and the old/new name
                                    ' pair goes into the recovery list. fullPathAndName is then
                                    ' rebuilt from the new name, in the temporary folder when one
                                    ' is used.
                                    DSO21Properties.UpdateProperties(dboProps, FnfMsgL, "")
                                    PublicValues.LogValue("FullName (7)", fullPathAndName)
                                    If FnfMsgL <> "" Then
                                        fnData = .FileName
                                        fnData.AttSupPart &= FnfMsgL
                                        .FileName = fnData
                                        Add2RecoveryList(fullPathAndName, .FilePath & GetFileName(EMail, ""))
                                        CheckRecoveryList()
                                        Dim newFileName As String = GetFileName(EMail, "")
                                        fullPathAndName = .FilePath & newFileName
                                        If UseTmpSaveDir Then
                                            fullPathAndName = PublicValues.TmpSaveDir & newFileName
                                            Meta.FCOutput.FileName = newFileName
                                        End If
                                        PublicValues.LogValue("FullName (8)", fullPathAndName)
                                    End If
                                End If
                                'Change message save date
                                PublicValues.LogValue(".Data.DateTime [Before MySetFileTime]", .MyDateTime.ToString)
                                ' The message file date is set before RenameFileToMsg2. If this
                                ' first attempt fails, it is retried once after the rename.
                                fdtIsSaved = False
                                If Not PublicValues.EF.FileSetDateTime(fullPathAndName, .MyDateTime) Then
                                    PublicValues.LogError("EF.FileSetDateTime is False!", "")
                                    fdtIsSaved = False
                                Else
                                    fdtIsSaved = True
                                End If
                                PublicValues.LogValue("fDTIsSet", fdtIsSaved.ToString)
                                PublicValues.LogValue("FullName (9)", fullPathAndName)
                                Dim renamedToMsg As Boolean = RenameFileToMsg2(fullPathAndName, False)
                                PublicValues.LogValue("RenameFileToMsg2", renamedToMsg.ToString)
                                PublicValues.LogValue("FullName (10)", fullPathAndName)

                                If Not fdtIsSaved AndAlso Not PublicValues.EF.FileSetDateTime(fullPathAndName, .MyDateTime) Then
                                    PublicValues.LogError("EF.FileSetDateTime is False!", "")
                                End If
                                PublicValues.LogValue("FullName (11)", fullPathAndName)
                                ' The XML record is written for the final path. ItemSaved is then
                                ' re-checked, so a file missing at this point turns the result to
                                ' False.
                                PublicValues.SaveXml(fullPathAndName, dboProps, False)
                                ItemSaved = System.IO.File.Exists(fullPathAndName)
                                PublicValues.LogValue("ItemSaved", ItemSaved)

                                If LanReg.REG.UseDB And Not PublicValues.ManyToFileMode Then
                                    ' The database record points at backupPath, the final-folder
                                    ' location, even when the file was written to the temporary
                                    ' folder.
                                    DatabaseController.UpdateRefRecord(DbRef, backupPath, .MyDateTime, .ProjectDir)
                                    PublicValues.LogValue("FullName (12)", fullPathAndName)
                                End If
                                ' The saved-message list is keyed by the destination folder and
                                ' file name from Meta, with the receive date.
                                AddToSavedMsgList(GetFileName(Meta.FCOutput.DestinationPath, Meta.FCOutput.FileName), Meta.FCOutput.SaveDateTime)
                            Else
                                'Geen succesvolle save
                                If ShowErrorMessage And Not msg Then
                                    Dim msgtext As String

                                    'Save error
                                    msgtext = LanReg.LAN().ResString(42, ILang.ResStringType.RSErrors, Nothing)
                                    If PublicValues.LastSaveAsError <> "" Then
                                        msgtext &= vbCrLf & "Error 14823 - Redemption SaveAs error"
                                        msgtext &= vbCrLf & vbCrLf & "Error Message:" & vbCrLf & PublicValues.LastSaveAsError
                                    End If

                                    msgtext &= vbCrLf & vbCrLf & LanReg.LAN().ResString(53, ILang.ResStringType.RSErrors, Nothing)

                                    ' With Logger Nothing, the null-conditional yields Nothing,
                                    ' which the If treats as False. Such a failure is therefore
                                    ' only logged, with code -778.
                                    If PublicValues.Logger?.LoggerOn Then
                                        PublicValues.StScr.Verberg()
                                        PublicValues.LogError("Item not saved. User message: " & msgtext, -777)
                                        If Not PublicValues.SilentMode Then
                                            If PublicValues.ManyToFileMode And PublicValues.ManyToFileQuiet Then
                                                blnShow = False
                                            End If
                                            If blnShow Then
                                                ' Pressing Cancel sets blnShow to False, which
                                                ' suppresses this box for all later calls in the
                                                ' process.
                                                blnShow = Not (MsgBox(msgtext & vbCrLf & vbCrLf & fullPathAndName, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "MailToFile") = MsgBoxResult.Cancel)
                                            End If
                                        End If
                                    Else
                                        PublicValues.LogError("Item not saved. (geen gebruikersmelding): " & msgtext, -778)
                                    End If
                                Else
                                    PublicValues.LogMessage("No action. Don't save msg second time", CLogger.LogCommandType.StandardLog_Command)
                                End If
                            End If
                        Else
                            PublicValues.LogMessage("Could not safely delete existing file", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    Else
                        PublicValues.LogError("Should not happen: FullName is empty!", "SingleSave > If FullName ...")
                    End If
                End If

                LogRecipients(EMail, " b")

                PublicValues.LogValue("EMail.OLItemIsNotNothing 1", BasicFunctions.BooleanToString(.OriginalOLItem Is Nothing))
                Dim mailMoved As Boolean = False
                PublicValues.LogValue("EMail.UserProperties.Count 2", EMail.UserProperties.Count.ToString)
                ' The post-save steps (subject marker, move, print) run only when the message was
                ' saved and FilePath is a valid path.
                If ItemSaved Then
                    If FileSystemManipulation.isPath(.FilePath, False, False, False) Then

                        ' fileNameExtension is the ">]" marker, optionally followed by ten spaces
                        ' and the folder when AddDirToColumn is on. It is handed to MoveMail.
                        If Not .IsMsgFile Then
                            Try
                                If INIRegistryLib.M2FRegSetting("AddDirToColumn", False) Then
                                    startTask &= "t"
                                    fileNameExtension = ">]" & Space(10) & .FilePath

                                Else
                                    startTask &= "u"
                                    fileNameExtension = ">]"
                                End If
                                startTask &= "1"
                            Catch ex As Exception
                                PublicValues.LogError(ex.Message, "[Add user properties to mailitem]")
                            End Try
                        End If
                        PublicValues.LogValue("EMail.UserProperties.Count 3", EMail.UserProperties.Count.ToString)
                        If Not EMail.IsMsgFile Then
                            ' Old markers are stripped from the subject first: " >]", or the
                            ' non-breaking-space form, and a subject that begins with ">]" is
                            ' cleared. For an internal mail, " >]" and FilePath are then appended,
                            ' using the non-breaking-space form when the subject is empty, and the
                            ' mail is saved.
                            If INIRegistryLib.M2FRegSetting("AddInternalDirToSubject", False) Then
                                startTask &= "v"
                                PublicValues.LogValue(".MySubject 1", .MySubject(False))
                                If .MySubject(False) Is Nothing Then
                                    .MySubject(False) = ""
                                End If
                                If .MySubject(False) <> "" Then
                                    If .MySubject(False).Contains(" >]") Then
                                        .MySubject(False) = StringManipulations.RemoveFromNew(.MySubject(False), " >]")
                                    End If
                                    If .MySubject(False).Contains(Chr(160) & ">]") Then
                                        .MySubject(False) = StringManipulations.RemoveFromNew(.MySubject(False), Chr(160) & ">]")
                                    End If
                                    If .MySubject(False).StartsWith(">]") Then
                                        .MySubject(False) = ""
                                    End If
                                End If
                                PublicValues.LogValue(".MySubject 2", .MySubject(False))
                                If EmailBewerkingen.InternalMail(EMail, False) AndAlso .FilePath <> "" Then
                                    If .MySubject(False) = "" Then
                                        .MySubject(False) = .MySubject(False) & Chr(160) & ">]" & .FilePath
                                    Else
                                        .MySubject(False) = .MySubject(False) & " >]" & .FilePath
                                    End If
                                End If
                                PublicValues.LogValue(".MySubject 3", .MySubject(False))
                                .Save(False, False)
                            End If
                        End If

                        ' Skipped while the item is being sent. The existence check uses the
                        ' temporary path when a temporary folder was used.
                        If Not .ItemSending Then
                            PublicValues.LogValue("EMail.OLItemIsNotNothing 2", BasicFunctions.BooleanToString(.OriginalOLItem IsNot Nothing))
                            savedIn = .FilePath & GetFileName(EMail, "")
                            If UseTmpSaveDir Then
                                savedIn = fullPathAndName
                            End If
                            If System.IO.File.Exists(savedIn) Then
                                PublicValues.LogValue("file.exists(" & savedIn & ")", "True")
                                PublicValues.LogValue("EMail.OLItemIsNotNothing 3", BasicFunctions.BooleanToString(.OriginalOLItem IsNot Nothing))
                                AddInCode.LogMailSaved(EMail, "4")
                                Dim OutMail As Object = Nothing
                                ' MoveMail is tried twice. If both attempts fail, a message
                                ' appears unless SaveUnread is on. Only a successful move passes
                                ' OutMail back through OutgoingMail and allows printing.
                                If Not MoveMail(EMail, fullPathAndName, fileNameExtension, OutMail) Then
                                    If Not MoveMail(EMail, fullPathAndName, fileNameExtension, OutMail) Then
                                        If Not INIRegistryLib.M2FRegSetting("SaveUnread", False) Then
                                            MsgBox(LanReg.LAN().ResString(31, ILang.ResStringType.RSErrors, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                                        End If
                                    Else
                                        mailMoved = True
                                    End If
                                Else
                                    mailMoved = True
                                End If
                                If mailMoved Then
                                    OutgoingMail = OutMail
                                    ' Printing runs only outside ManyToFile and SkipAttachments
                                    ' modes, and only for mails marked PrintMail. Its result is
                                    ' only logged.
                                    If Not PublicValues.ManyToFileMode And Not PublicValues.SkipAttachments AndAlso .PrintMail Then
                                        If .PrintOLMail() Then
                                            PublicValues.LogMessage("Printing success", CLogger.LogCommandType.StandardLog_Command)
                                        Else
                                            PublicValues.LogMessage("Printing NOT success", CLogger.LogCommandType.StandardLog_Command)
                                        End If
                                    End If
                                End If
                                AddInCode.LogMailSaved(EMail, "5")
                            Else
                                PublicValues.LogValue("file.exists(" & savedIn & ")", "FALSE!")
                            End If
                        End If

                    End If 'M2FPathRecht
                End If
            End With

            LogRecipients(EMail, " c")
            ' A shortcut for the saved message goes into the SavedFiles folder, named after the
            ' file name taken from backupPath. It requires a saved, existing file and a non-empty
            ' backupPath.
            If Not PublicValues.SkipAttachments And Not PublicValues.ManyToFileMode Then
                Try
                    backupLnkPath = fullPathAndName
                    If ItemSaved And System.IO.File.Exists(fullPathAndName) And backupPath <> "" Then
                        LnkFileName = M2FMetaCollect.GetSavedFilesDir()
                        TestDir = backupPath
                        Dim slash As String = M2FLib.GetSlashChar(backupPath)
                        ' A trailing separator is dropped first, so the split below yields a real
                        ' name rather than an empty string.
                        If TestDir.EndsWith(slash) Then
                            TestDir = TestDir.Substring(0, TestDir.Length - 1)
                        End If
                        If TestDir.Contains(slash) Then
                            fullPathAndName = TestDir.Substring(0, TestDir.LastIndexOf(slash))
                            TestDir = TestDir.Substring(TestDir.LastIndexOf(slash) + 1)
                        Else
                            fullPathAndName = TestDir
                        End If
                        PublicValues.LogValue("FullName (13)", fullPathAndName)
                        ' For msg files the target is the folder of the path as saved, including
                        ' the trailing separator. Otherwise it is the folder part of backupPath.
                        If EMail.IsMsgFile Then
                            fullPathAndName = backupLnkPath.Substring(0, backupLnkPath.LastIndexOf(slash) + 1)
                            If Directory.Exists(LnkFileName) AndAlso M2FLib.MakeShortcut(LnkFileName, TestDir, fullPathAndName, False) Then
                                msgLinkMade = True
                            End If
                        Else
                            If Directory.Exists(LnkFileName) AndAlso M2FLib.MakeShortcut(LnkFileName, TestDir, fullPathAndName, False) Then
                                msgLinkMade = True
                            End If
                        End If
                    Else
                        PublicValues.LogError("Shortcut not made", "")
                        PublicValues.LogValue("ItemSaved", ItemSaved.ToString)
                        PublicValues.LogValue("FullName", backupLnkPath)
                        PublicValues.LogValue("SaveFile", backupPath)
                    End If
                Catch ex As Exception
                    PublicValues.LogError(ex.Message, "create shortcut of saved file")
                End Try
            End If

            ' An unsaved original mail item is stored here unless it is a msg file. A failure is
            ' logged only.
            If Not EMail.OriginalOLItem.Saved And Not EMail.IsMsgFile Then
                Try
                    EMail.OriginalOLItem.Save()
                Catch ex As Exception
                    PublicValues.LogError(ex.Message, "M2FSingleSaveDotNET>Save OriginalOLItem. THERE WILL PROBABLY BE A SAVE QUSTION FROM OUTLOOK ON SHUTDOWN")
                End Try
            End If

            PublicValues.LogValue("AttSaved", linkMade)
            PublicValues.LogValue("MsgSaved", msgLinkMade)

            ' Pruning keys each link by a 14-digit timestamp in yyyyMMddHHmmss format followed by
            ' its path. Sorting therefore puts the oldest first. With 105 links and MaxShortcuts
            ' 100, indices 0 to 4 (the five oldest) are deleted. Substring(14) strips the
            ' timestamp to recover the path.
            If linkMade Or msgLinkMade Then
                Try
                    ' Delete old links if needed
                    Dim linkfolder As New DirectoryInfo(LnkFileName)
                    Dim sortedlist As New List(Of String)
                    LnkFileName = M2FMetaCollect.GetSavedFilesDir()
                    If LnkFileName <> "" Then
                        For Each link As System.IO.FileInfo In linkfolder.GetFiles("*.lnk")
                            sortedlist.Add(link.LastWriteTime.ToString("yyyyMMddHHmmss") & link.FullName)
                        Next
                    End If
                    If sortedlist.Count > MaxShortcuts Then
                        sortedlist.Sort()
                        For i = 0 To sortedlist.Count - 1 - MaxShortcuts
                            fullPathAndName = sortedlist.Item(i).Substring(14)
                            If System.IO.File.Exists(fullPathAndName) Then
                                System.IO.File.Delete(fullPathAndName)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    PublicValues.LogError("clean up lnk files", "")
                End Try
            End If

            ' The final result is whether the message file was confirmed saved, not whether each
            ' attachment was.
            M2FSingleSaveDotNET = ItemSaved

        Catch ex As Exception
            ' Any unhandled error clears RemoveFromOL and stores the mail, so a failed save does
            ' not lead to removal. The function then returns False.
            PublicValues.LogError(ex.Message, "")
            If Not EMail Is Nothing Then
                EMail.RemoveFromOL = False
                EMail.Save(False, False)
            End If
            M2FSingleSaveDotNET = False
        Finally
            ' Runs on every exit path, including the early returns. It logs the end of the method
            ' with the accumulated startTask trail.
            PublicValues.LogMethod("M2FSingleSaveDotNET (" & startTask & ")", False)
        End Try
    End Function
End Module
