''' <summary>
''' Saves a mail item's save information as one serialized string under its archive ID and later
''' restores it onto a mail object. writeMailData and readMailData both derive the key through
''' ExtractIdentifier, so a stored entry is only found when MakeArchiveID returns the same value on
''' both calls. Reading copies the stored fields onto the caller's object and then usually deletes
''' the entry. InReg checks whether an entry exists by comparing the lookup result with the default
''' reply.
''' </summary>
Module ExternalDataModule

    ''' <summary>
    ''' Errors are reported through LogError and not rethrown, so callers cannot tell whether the data
    ''' was stored.
    ''' </summary>
    Public Sub writeMailData(ByRef EMail As M2F_Mail)
        Dim Identifier As String
        Try
            Identifier = ExtractIdentifier(EMail)
            ' An empty identifier means ExtractIdentifier failed and already logged it, so nothing
            ' is written.
            If Identifier = "" Then Exit Sub
            ExternalWrite(Identifier, EMail)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "writeMailData")
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try of its own because both helpers catch and log their own errors; on any failure
    ''' EMail is simply left unchanged.
    ''' </summary>
    Public Sub readMailData(ByRef EMail As M2F_Mail, Optional ByRef shouldRemove As Boolean = False)
        Dim Identifier As String
        Identifier = ExtractIdentifier(EMail)
        If Identifier = "" Then Exit Sub
        ExternalReadM2FMail(EMail, Identifier, shouldRemove)
    End Sub


    Private Function ExtractIdentifier(ByRef EMail As M2F_Mail) As String
        Try
            ' The archive ID, turned into text, becomes the value name used for writing, reading,
            ' deleting and InReg.
            Return EMail.MakeArchiveID(False).ToString()
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ExtractIdentifier")
            Return ""
        End Try
    End Function

    Private Function unquote(ByRef s As String) As String
        Return StringManipulations.Remove(s, "'")
    End Function

    Private Sub ExternalWrite(ByRef Identifier As String, ByRef EMail As M2F_Mail)
        Try
            INIRegistryLib.SetM2FRegValue((INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO), Identifier, Conversions.SaveInformation2Str(EMail), Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ExternalWrite")
        End Try
    End Sub

    Private Sub ExternalReadM2FMail(ByRef EMail As M2F_Mail, ByRef Identifier As String, ByRef shouldRemove As Boolean)
        Dim NewMail As M2F_Mail
        Dim m As String
        Try
            m = INIRegistryLib.GetM2FRegINIValue((INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO), (Identifier), PublicValues.StrRegDefReply())
            ' A result equal to StrRegDefReply means no entry, so EMail is left untouched and
            ' nothing is deleted.
            If m <> PublicValues.StrRegDefReply() Then
                NewMail = Conversions.Str2SaveInformationM2FMail(m)

                ' If deserialization yields Nothing, EMail keeps its values and the stored entry
                ' is kept.
                If NewMail Is Nothing Then
                    Exit Sub
                End If

                With EMail
                    .FilePath = NewMail.FilePath
                    .FileName = NewMail.FileName
                    .AttMailPath = NewMail.AttMailPath
                    .AttParentPath = NewMail.AttParentPath
                    .NewName = NewMail.NewName
                    .ChangeName = NewMail.ChangeName
                    .RemoveFromOL = NewMail.RemoveFromOL
                    ' A stored date that IsDate rejects is skipped, so EMail keeps its current
                    ' MyDateTime.
                    If IsDate(NewMail.MyDateTime) Then
                        .MyDateTime = NewMail.MyDateTime
                    End If
                    .ItemSending = NewMail.ItemSending
                    .NewMail = NewMail.NewMail
                    .SaveAsMsgMail = NewMail.SaveAsMsgMail
                    .SaveMailAtts = NewMail.SaveMailAtts
                    .MyAttachments = NewMail.MyAttachments
                    .FileTitle = NewMail.FileTitle
                    .MySender = NewMail.MySender
                    .MyRecipients = NewMail.MyRecipients
                    .FileRef = NewMail.FileRef
                    .SetMailStatus = NewMail.MailStatus
                    .SavedFolderID = NewMail.SavedFolderID
                    .StoreIDViaFolder = NewMail.StoreIDViaFolder
                    .StoreIDOriginal = NewMail.StoreIDOriginal
                    .ProjectDir = NewMail.ProjectDir
                    .PrintMail = NewMail.PrintMail
                    .RemoveAtts = NewMail.RemoveAtts
                    .InternalID = NewMail.InternalID
                End With
                NewMail = Nothing
            Else
                Exit Sub
            End If

            ' Equivalent to shouldRemove Or Not ItemSending, using the ItemSending just restored:
            ' a sending item is kept unless removal is requested, and every other item is deleted.
            If Not (Not shouldRemove And (EMail.ItemSending)) Then
                INIRegistryLib.DeleteM2FRegValue((INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO), Identifier)
            End If

        Catch ex As Exception
            ' Logs through Logger.ErrorR with the HResult, unlike the LogError calls in the other
            ' methods.
            PublicValues.Logger.ErrorR("ExternalRead: " & ex.Message, CStr(ex.HResult))
        End Try
    End Sub

    Public Function InReg(ByRef Identifier As Integer) As Boolean
        ' Negative identifiers return False without a lookup.
        If Identifier < 0 Then
            Return False
        End If
        ' A nonzero binary StrComp means the value read differs from the default reply, so an
        ' entry exists under that identifier.
        Return StrComp(INIRegistryLib.GetM2FRegINIValue((INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO), CStr(Identifier), PublicValues.StrRegDefReply()), PublicValues.StrRegDefReply(), CompareMethod.Binary) <> 0
    End Function

End Module
