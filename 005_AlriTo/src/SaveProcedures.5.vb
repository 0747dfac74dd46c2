' Helpers for saving Outlook mail to disk: building target file names from a mail's name parts,
' splitting attachment names, pairing attachment records with Redemption attachments, saving
' attachments, renaming saved files to .zip, and moving the processed item afterwards. MoveMail is
' the main flow. It closes any open inspector, resolves a store ID through a chain of fallbacks,
' and picks the destination folder. It then checks the blacklist, stamps user properties and the
' subject, saves once, and moves the item only when its folder differs from the destination. Most
' functions catch their own exceptions, log them, and return an empty string, Nothing or False
' instead of throwing.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Redemption
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Module SaveProcedures
    ''' <summary>
    ''' Splits the stored Filename into name and extension, using the last dot of OriginalName to
    ''' decide where the extension starts. Returns Nothing if any step throws.
    ''' </summary>
    Private Function GetAttFileNameParts(ByRef AttData As M2F_Attachment) As FNParts
        Try
            Dim Result As New FNParts

            ' A start of -1 searches from the end of the string. A result of 0 means the original
            ' name has no dot, so the whole Filename becomes the name.
            Dim nPos As Short = InStrRev(AttData.OriginalName, ".", -1)
            If nPos = 0 Then
                Result.Name = AttData.Filename
                Result.Ext = ""
            ElseIf Mid(AttData.Filename, nPos) Like Mid(AttData.OriginalName, nPos) Then
                Result.Name = Left(AttData.Filename, nPos - 1)
                Result.Ext = Mid(AttData.Filename, nPos)
            Else
                ' Filename's own extension no longer lines up with the original's, so the
                ' original's extension is kept. For example, OriginalName "report.pdf" and
                ' Filename "rep_x.txt" give Ext ".pdf", and the dot at 6 in Filename gives Name
                ' "rep_x".
                Result.Ext = Mid(AttData.OriginalName, nPos)
                nPos = InStrRev(AttData.Filename, ".")
                If nPos = 0 Then
                    Result.Name = AttData.Filename
                Else
                    Result.Name = Left(AttData.Filename, nPos - 1)
                End If
            End If

            Return Result
        Catch ex As Exception
            LogError(ex.Message, "GetAttFileNameParts")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Assembles the target file name from the mail's FileName parts. The separator comes from user
    ''' settings, with separate keys for outgoing and incoming mail. Ext overrides the stored
    ''' extension when it is not empty. Returns "" on any exception.
    ''' </summary>
    Public Function GetFileName(ByRef M2FItem As M2F_Mail, Optional ByRef Ext As String = "") As String
        Try
            Dim Result As String = ""
            Dim SF As String

            With M2FItem
                If M2FItem.MailStatus = M2F_Mail.M2F_MailStatus.Outgoing Then
                    SF = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, REG().PrefixOutBeforeSubjectIDString, REG().PrefixOutBeforeSubjectValueDefault)
                Else
                    SF = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, REG().PrefixInBeforeSubjectIDString, REG().PrefixInBeforeSubjectValueDefault)
                End If
                ' Quotes are removed only when both ends carry the same kind of quote. This lets
                ' the setting hold a separator with leading or trailing spaces.
                If (Left(SF, 1) = "'" And Right(SF, 1) = "'") Or (Left(SF, 1) = ChrW(34) And Right(SF, 1) = ChrW(34)) Then
                    'Added 120926 remove the surrounding " characters which are counted in .Length
                    SF = SF.Substring(1, SF.Length - 2)
                End If

                If REG().DateFirst Then
                    ' Like with an empty pattern matches only the empty string. An empty separator
                    ' therefore falls back to a single space between the date and the subject.
                    If SF Like "" Then
                        Result = .FileName.DateTimePart & " " & .FileName.MsgSubjectPart & .FileName.SndRecPart & .FileName.AttSupPart
                    Else
                        Result = .FileName.DateTimePart & SF & .FileName.MsgSubjectPart & .FileName.SndRecPart & .FileName.AttSupPart
                    End If
                Else
                    ' With the date placed last, it is wrapped in SignOpen/SignClose. LTrim drops
                    ' leading spaces from an empty subject part. For example, subject "Hello",
                    ' empty sender part and sign pair "(" ")" around date X give "Hello(X)".
                    If .FileName.DateTimePart = "" Then
                        Result = LTrim(.FileName.MsgSubjectPart & .FileName.SndRecPart & .FileName.AttSupPart)
                    Else
                        Result = LTrim(.FileName.MsgSubjectPart & .FileName.SndRecPart & .Settings.SignOpen & .FileName.DateTimePart & .Settings.SignClose & .FileName.AttSupPart)
                    End If
                End If

                If Ext = "" Then
                    Result &= .FileName.Extension
                Else
                    Result &= Ext
                End If

                ' The prefix goes in front of the date or subject, after the extension has been
                ' added. It uses the same separator rule as above: a space when SF is empty,
                ' otherwise SF itself.
                If Not .FileName.Prefix = "" Then
                    If SF = "" Then Result = .FileName.Prefix & " " & Result Else Result = .FileName.Prefix & SF & Result
                End If
            End With
            Return Result
        Catch ex As Exception
            LogError(ex.Message, "GetFileName [1]")
            GetFileName = ""
        End Try
    End Function

    ''' <summary>
    ''' Joins a directory and a file name. Returns "" when either is Nothing or only whitespace. The
    ''' directory goes through GoodPath with a backslash argument before the file name is appended
    ''' unchanged.
    ''' </summary>
    Public Function GetFileName(ByVal DirName As String, ByVal FileName As String) As String
        'Directory + FileName
        Try
            If DirName Is Nothing OrElse FileName Is Nothing Then Return ""
            If DirName.ToString.Trim = "" OrElse FileName.ToString.Trim = "" Then Return ""

            GetFileName = GoodPath(DirName, True, "\") & FileName
        Catch ex As Exception
            LogError(ex.Message, "GetFileName [2]")
            GetFileName = ""
        End Try
    End Function

    ''' <summary>
    ''' Binds each attachment record that has no AttObject yet to a Redemption attachment with the
    ''' same file name. Returns True when there are no records or the pass finishes. Returns False
    ''' when the RDO mail or its Attachments is Nothing, or on an exception. The dbgstr letters
    ''' record how far the pass got and are appended to the error log entry.
    ''' </summary>
    Private Function CheckAttachments(ByRef m2f As M2F_Mail) As Boolean
        'Check attachments
        'If the amount and content are the same there's no need to do this
        'Attachments can also be inside report (bounce)
        Dim dbgstr As String = ""
        Try
            If m2f Is Nothing Then Return False
            dbgstr &= "a"
            If m2f.MyAttachments.Count = 0 Then Return True
            dbgstr &= "b"
            ' FoundList holds the indexes already claimed, so each Redemption attachment is bound
            ' to at most one record. For example, two records named "a.txt" against two RDO
            ' attachments "a.txt" take indexes 0 and 1 in order.
            Dim FoundList As New List(Of Integer)
            Dim MaybeList As New List(Of String)

            If m2f.oRDOMail Is Nothing Then
                dbgstr &= "c1"
                LogMessage("[Err???]: RDOMail Object is Nothing", CLogger.LogCommandType.StandardLog_Command)
                Return False
            End If
            If m2f.oRDOMail.Attachments Is Nothing Then
                dbgstr &= "c2"
                LogMessage("[Err???]: RDOMail.Attachments is Nothing", CLogger.LogCommandType.StandardLog_Command)
                Return False
            End If

            ' The Redemption collection is 1-based, while MaybeList is 0-based. That is why the
            ' match at index RDO_Nr is fetched as Attachments(RDO_Nr + 1).
            For Counter As Integer = 1 To m2f.oRDOMail.Attachments.Count
                dbgstr &= "d"
                MaybeList.Add(m2f.oRDOMail.Attachments.Item(Counter).FileName)
            Next

            LogValue("m2f.MyAttachments.Count", m2f.MyAttachments.Count.ToString)
            If m2f.MyAttachments.Count > 0 Then
                dbgstr &= "e"
                LogValue("m2f.MyAttachments(0) Is Nothing", (m2f.MyAttachments(0) Is Nothing).ToString)
            End If
            For Nr As Integer = 0 To m2f.MyAttachments.Count - 1
                dbgstr &= "f"
                ' Nothing entries are skipped. Records that already have an AttObject are left as
                ' they are.
                If m2f.MyAttachments(Nr) Is Nothing Then
                    dbgstr &= "1"
                ElseIf (m2f.MyAttachments(Nr).AttObject Is Nothing) Then
                    dbgstr &= "g"
                    For RDO_Nr As Integer = 0 To MaybeList.Count - 1
                        dbgstr &= "h"
                        If MaybeList.Item(RDO_Nr) = m2f.MyAttachments(Nr).OriginalName Then
                            dbgstr &= "i"
                            If Not FoundList.Contains(RDO_Nr) Then
                                dbgstr &= "j"
                                m2f.MyAttachments(Nr).AttObject = m2f.oRDOMail.Attachments(RDO_Nr + 1)
                                FoundList.Add(RDO_Nr)
                                ' Stops at the first unclaimed match, so a record never consumes
                                ' more than one attachment.
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
            dbgstr &= "k"
            Return True
        Catch ex As Exception
            LogError(ex.Message, "CheckAttachments (" & dbgstr & ")")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When both names have a dot as the fourth character from the end (a three-letter extension),
    ''' only the parts before the extension are compared. For example, "Doc.PDF" and "doc.zip" are
    ''' equal. Otherwise the full names are compared. Both comparisons ignore case.
    ''' </summary>
    Private Function FullNamesEqual(ByRef Name1 As String, ByRef Name2 As String) As Boolean
        If Mid(Name1, Len(Name1) - 3, 1) Like "." And Mid(Name2, Len(Name2) - 3, 1) Like "." Then
            Dim EverythingLeft1 = LCase(Left(Name1, Len(Name1) - 4))
            Dim EverythingLeft2 = LCase(Left(Name2, Len(Name2) - 4))
            Return EverythingLeft1 = EverythingLeft2
        Else
            Return LCase(Name1) = LCase(Name2)
        End If
    End Function

    ''' <summary>
    ''' Renames the file on disk to a .zip extension and returns the new path. Returns "" without
    ''' touching the file when the name already ends in .zip, compared case-insensitively.
    ''' </summary>
    Private Function RenameExtensionToZip(ByVal FullNameOld As String) As String
        If StrComp(Right(FullNameOld, Len(".zip")), ".zip", vbTextCompare) <> 0 Then
            Dim FullNameNew As String
            Dim nPos1 As Integer = InStrRev(FullNameOld, "\")
            Dim nPos2 = InStrRev(FullNameOld, ".")

            ' A dot that appears before the last backslash belongs to a folder, not the file. For
            ' example, "C:\a.b\file" becomes "C:\a.b\file.zip", while "C:\x\file.txt" becomes
            ' "C:\x\file.zip".
            If nPos2 = 0 Or nPos2 < nPos1 Then  '1505071 gave error File not found bacause there was a . in the path while file ext was missing
                FullNameNew = FullNameOld & ".zip"
            Else
                FullNameNew = Left(FullNameOld, nPos2) & "zip"
            End If
            ' An existing file with the target name is deleted first. Otherwise Rename would fail
            ' because the target already exists.
            If File.Exists(FullNameNew) Then   'added because renamed to Zip deleted files in another thread
                Kill(FullNameNew)
            End If
            Rename(FullNameOld, FullNameNew)
            Return FullNameNew
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Saves an Outlook attachment and reports success by checking that the file now exists.
    ''' DoEvents lets pending window messages run before the check. Logs and returns False on an
    ''' exception.
    ''' </summary>
    Private Function TrySaveAtt(ByVal Att As Outlook.Attachment, ByVal FullName As String) As Boolean
        Try
            Att.SaveAsFile(FullName)
            System.Windows.Forms.Application.DoEvents()
            Return System.IO.File.Exists(FullName)
        Catch ex As Exception
            LogError(ex.Message, "TrySaveAtt (FullName= " & FullName & ")")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the Outlook overload, but for a Redemption attachment.
    ''' </summary>
    Private Function TrySaveAtt(ByVal Att As Redemption.RDOAttachment, ByVal FullName As String) As Boolean
        Try
            Att.SaveAsFile(FullName)
            System.Windows.Forms.Application.DoEvents()
            Return System.IO.File.Exists(FullName)
        Catch ex As Exception
            LogError(ex.Message, "TrySaveAtt (FullName= " & FullName & ")")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans every item in the folder and returns True at the first MailItem whose OLMail_getID
    ''' equals IDValue. Items of other types are ignored.
    ''' </summary>
    Private Function InFolder(ByRef FolderObj As Outlook.MAPIFolder, ByRef IDValue As Integer) As Boolean
        For Each OlIem As Object In FolderObj.Items
            If TypeOf OlIem Is Outlook.MailItem AndAlso OLMail_getID(OlIem) = IDValue Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Finishes processing a saved item. It stamps archive user properties, syncs the subject,
    ''' saves, and moves the item to Deleted Items, Sent Mail or its original parent folder. Returns
    ''' False on a blacklisted item, a missing destination or a failed move. NewMailObject receives
    ''' the moved (or unmoved) item.
    ''' </summary>
    Public Function MoveMail(
                             ByRef M2FItem As M2F_Mail,
                             Optional FullName As String = "",
                             Optional ByVal UserProp As String = "",
                             Optional ByRef NewMailObject As Object = Nothing
                             ) As Boolean

        Dim DestFldr As Outlook.MAPIFolder = Nothing
        Dim dbgstr As String = "a"

        Try
            LogMethod("MoveMail", True)

            Dim StoreId = ""
            Dim newVar As Object = Nothing

            If M2FItem Is Nothing Then
                LogError("MoveMail->M2FItem Is Nothing", "")
                Return False
            End If

            Dim OK_Objectid As String = ""
            ' The entry ID is captured before the inspector is closed so the item can still be
            ' looked up by ID afterwards.
            If M2FItem.OLMail Is Nothing Then OK_Objectid = M2FItem.R_EntryID Else OK_Objectid = M2FItem.OLMail.EntryID

            Dim Insp As Outlook.Inspector = GetInspector(M2FItem)
            If Insp Is Nothing Then
                dbgstr &= "b"
                LogMessage("No inspector found", CLogger.LogCommandType.StandardLog_Command)
            Else
                dbgstr = dbgstr + "c"
                LogMessage("Now call inspector.Close..", CLogger.LogCommandType.StandardLog_Command)
                ' Closing the inspector first saves its pending edits, or discards them for .msg
                ' files. A failure here is only logged and processing continues.
                If Not TryCloseInspector(Insp, M2FItem) Then
                    dbgstr &= "e"
                    LogMessage("Closing Inspector FAILED!", CLogger.LogCommandType.StandardLog_Command)
                End If
            End If
            Insp = Nothing

            If M2FItem Is Nothing Then
                dbgstr &= "h"
                M2FItem = New M2F_Mail
                M2FItem.Make(GetMAPI.GetItemFromID(OK_Objectid), False, False, "")
            End If

            LogValue("M2FItem.IsMsgFile", M2FItem.IsMsgFile.ToString)

            dbgstr &= "i"
            ' Items opened from .msg files are not moved and count as success.
            If M2FItem.IsMsgFile Then Return True
            StoreId = M2FItem.StoreIDOriginal
            LogHashCode(StoreId, "M2FItem.StoreIDOriginal", False)

            ' The store ID is taken from the first non-empty source: the original store ID, then
            ' the IMAP store ID, then the folder, then RDO, then R_StoreID. Exceptions in the last
            ' two lookups are swallowed, leaving StoreId empty.
            If StoreId = "" Then
                dbgstr &= "j"
                StoreId = M2FItem.IMAPStoreID
            End If

            If StoreId = "" Then
                dbgstr &= "k"
                StoreId = M2FItem.StoreIDViaFolder
            End If

            If StoreId = "" Then
                Try
                    LogMessage("StoreViaFolder is empty, now assigning Store_ID var to StoreViaRDO", CLogger.LogCommandType.StandardLog_Command)
                    dbgstr &= "l"
                    StoreId = M2FItem.StoreIDViaRDO
                    LogHashCode(M2FItem.R_StoreID, "M2FItem.R_StoreID", False)
                    If StoreId = "" Then
                        dbgstr &= "m"
                        LogMessage("ParentMAPIFolder.StoreID is empty, now assigning Store_ID var to M2FItem.ParentMAPIFolder.StoreID", CLogger.LogCommandType.StandardLog_Command)
                        StoreId = M2FItem.R_StoreID
                        LogHashCode(StoreId, "StoreID", False)
                    End If
                Catch x As Exception
                    dbgstr &= "N"
                End Try
            End If

            With M2FItem
                ' Deleting from Outlook is cancelled when the exported file cannot be found. This
                ' way the mail is never removed without a copy on disk.
                If .RemoveFromOL And FullName <> "" Then
                    Try
                        dbgstr &= "o"
                        If Not System.IO.File.Exists(FullName) Then
                            dbgstr &= "p"
                            .RemoveFromOL = False
                            LogMessage("Changed remove value: FILE NOT FOUND SO DON'T REMOVE FROM OUTLOOK!", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    Catch ex As Exception
                        dbgstr &= "Q"
                        LogError(ex.Message, "FileExists of this file: '" & FullName & "'")
                    End Try
                End If

                LogHashCode(StoreId, "Store_ID", False)
                LogValue(".RemoveFromOL", BasicFunctions.BooleanToString(.RemoveFromOL))
                ' RemoveFromOL targets Deleted Items in the item's store. NewMail targets Sent
                ' Mail. Otherwise the destination is the original item's own parent, so the item
                ' normally stays where it is.
                If .RemoveFromOL Then
                    dbgstr &= "r"
                    DestFldr = GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems, StoreId, True)
                Else
                    dbgstr &= "s"
                    If .NewMail Then
                        dbgstr &= "t"
                        DestFldr = GetMAPIDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail, StoreId, True)
                    Else
                        dbgstr &= "u"
                        If Not M2FItem.OriginalOLItem Is Nothing Then
                            'Normal
                            DestFldr = M2FItem.OriginalOLItem.Parent
                        End If
                    End If
                End If
                M2FItem.Destination = DestFldr

                ' A sending item gets no destination, but the properties below are still written
                ' and saved. The method then returns False at the destination check.
                If .ItemSending Then
                    dbgstr &= "v"
                    DestFldr = Nothing
                    LogError("ItemSending=True inside MoveMail", "MoveMail")
                End If

                Try
                    If DestFldr Is Nothing Then
                        LogValue("DestFldr", "Nothing")
                    Else
                        LogValue("DestFldr.FolderPath", DestFldr.FolderPath)
                    End If
                Catch ex As Exception
                    dbgstr &= "W"
                End Try

                ' The blacklist check comes before any user property is written, so a blacklisted
                ' item is left unchanged.
                If BlackListed(M2FItem) Then
                    LogMessage("==> Item is BlackListed and will not continue saving", CLogger.LogCommandType.StandardLog_Command)
                    Return False
                End If

                dbgstr &= "x"
                .AddUserProperty(UserProp_AlleVik_Info, Outlook.OlUserPropertyType.olText, ">]")
                .AddUserProperty(UserProp_ArchDD, Outlook.OlUserPropertyType.olDateTime, Now())

                Try
                    ' The archive number is assigned only when the property is missing, zero or
                    ' unreadable. An item processed again keeps its existing number.
                    If .UserProperties.Find(UserProp_ArchNr) Is Nothing Then
                        .AddUserProperty(UserProp_ArchNr, Outlook.OlUserPropertyType.olNumber, nextID)
                    ElseIf .UserProperties.Item(UserProp_ArchNr).Value() = 0 Then
                        '221130 no idea when or why this could be needed, but is crashes VSTO v19 version
                        .AddUserProperty(UserProp_ArchNr, Outlook.OlUserPropertyType.olNumber, nextID)
                    End If
                Catch ex As Exception
                    dbgstr &= "Y"
                    .AddUserProperty(UserProp_ArchNr, Outlook.OlUserPropertyType.olNumber, nextID)
                End Try

                ' UserProp defaults to ">]", the same marker written to the info property.
                If UserProp = "" Then
                    .AddUserProperty(UserProp_ArchOK, Outlook.OlUserPropertyType.olText, ">]")
                Else
                    .AddUserProperty(UserProp_ArchOK, Outlook.OlUserPropertyType.olText, UserProp)
                End If

                'Saves OL item with new Userproperties. Do not use isSaved property, always save & after changes
                ' - Updated 130810. Save only once, at the end, to speed up the application
                Dim newSubject = ""
                ' The subject is written back only when it differs from MySubject(False). Reports
                ' and meetings use their own objects; every other type goes through OLMail.
                Select Case M2FItem.M2F_ObjectType
                    Case M2F_Mail.ObjectType.OutlookReport
                        newSubject = .OLReport.Subject
                        If newSubject <> .MySubject(False) Then
                            .OLReport.Subject = .MySubject(False)
                            LogMessage("Report Subject Changed into '" & .OLReport.Subject & "'", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    Case M2F_Mail.ObjectType.OutlookMeeting
                        newSubject = .OLMeeting.Subject
                        If newSubject <> .MySubject(False) Then
                            .OLMeeting.Subject = .MySubject(False)
                            LogMessage("Meeting Subject Changed into '" & .OLMeeting.Subject & "'", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    Case Else
                        newSubject = .OutlookSubject
                        If newSubject <> .MySubject(False) Then
                            dbgstr &= "z"
                            .OLMail.Subject = .MySubject(False)
                            LogMessage("MailItem Subject Changed into '" & .OLMail.Subject & "'", CLogger.LogCommandType.StandardLog_Command)
                        End If
                End Select

                ' All property and subject changes are saved together here, once.
                If Not .Saved Then
                    dbgstr &= "0"
                    .Save(False, False)
                End If

                ' The original Outlook item is saved separately. A failure is logged but does not
                ' stop the move.
                Try
                    If Not .OriginalOLItem.Saved Then
                        dbgstr &= "1"
                        .OriginalOLItem.Save()
                    End If
                Catch ex As Exception
                    LogError(ex.Message, "Save OriginalOLItem")
                End Try

                ' Reached for a missing destination or a sending item. The changes made above stay
                ' saved.
                If DestFldr Is Nothing Then
                    LogError("Destination folder is empty", CStr(-9911))
                    Return False
                End If

                dbgstr &= "2"
                Dim WasMoved As Boolean = True
                Try
                    Try
                        Dim PATH As String = .OriginalOLItem.Parent.FolderPath
                        LogValue("Item location before possible move", PATH)
                        ' Folder paths are compared so the item is moved only when it is not
                        ' already in the destination. Otherwise the original item itself becomes
                        ' the result and WasMoved is False.
                        If PATH <> DestFldr.FolderPath Then
                            dbgstr &= "3"
                            newVar = .OriginalOLItem.Move(DestFldr)
                            System.Windows.Forms.Application.DoEvents()
                        Else
                            dbgstr &= "4"
                            newVar = .OriginalOLItem
                            WasMoved = False
                        End If
                    Catch ex As Exception
                        LogError(ex.Message, "Move Item to destination")
                        Return False
                    End Try
                Catch e As Exception
                    dbgstr &= "N"
                    LogError(e.Message, "Move mail to " & DestFldr.FolderPath)
                End Try

                If WasMoved Then
                    LogMessage("Mail moved to " & DestFldr.FolderPath, CLogger.LogCommandType.StandardLog_Command)
                Else
                    LogMessage("Mail remained in " & DestFldr.FolderPath, CLogger.LogCommandType.StandardLog_Command)
                End If

                ' The result is handed to the caller only after the move succeeded. An earlier
                ' failure leaves NewMailObject unchanged.
                NewMailObject = newVar  'assign late in case there is another error
            End With
            dbgstr &= "!"
            Return True
        Catch ex As Exception
            LogError(ex.Message, "")
            Return False
        Finally
            ' The exit log entry carries the dbgstr trail, which shows the branches taken even
            ' when the method returned early.
            DestFldr = Nothing
            LogMethod("MoveMail (" & dbgstr & ")", False)
        End Try
    End Function

    ''' <summary>
    ''' Closes the item shown in the inspector. Changes are discarded for .msg files and saved
    ''' otherwise. Returns False on an exception.
    ''' </summary>
    Private Function TryCloseInspector(ByVal Insp As Outlook.Inspector, EMail As M2F_Mail) As Boolean
        Try
            Dim close_state As Outlook.OlInspectorClose
            If EMail.IsMsgFile Then close_state = Outlook.OlInspectorClose.olDiscard Else close_state = Outlook.OlInspectorClose.olSave
            Insp.CurrentItem.Close(close_state)
            Return True
        Catch ex As Exception
            LogError(ex.Message, "TryCloseInspector")
            Return False
        End Try
    End Function

End Module
