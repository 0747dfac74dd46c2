' Finishes a save action on an Outlook mail item, steered by the flags on the FCMeta object. When
' the item or its parent is to be saved, it checks the target path (with a license check for https
' paths), adds the path to the recent list, can mark the parent mail with a user property, strips
' internal properties from the mail, saves it and hands off to Phase2. Otherwise it removes the "
' >]" subject marker unless the action was cancelled. For items being sent, it also clears the
' identifier's registry entry and the user properties, then restores the sent folder. Errors are
' logged and swallowed, and the closing LogMethod runs on every exit.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports System.IO
Imports M2FRoutines.FileSystemManipulation
Imports M2FRoutines.StringManipulations
Imports Microsoft.Office.Interop.Outlook
Imports AlriTo.mcInterface
Imports AlriTo.FCBewaar
Imports AlriTo.PublicValues
Imports AlriTo.BaseMailFunctions

Module M2FMetaBewaar
    ''' <summary>
    ''' Meta is changed in place (Save, Cancel, SaveParent), so the caller sees whether the save was
    ''' refused or cancelled.
    ''' </summary>
    Friend Sub Bewaar(ByRef Meta As FCMeta, ByRef Selectie As Object, ByRef EMail As M2F_Mail, ByRef ParentMail As M2F_Mail)
        Dim ok As Boolean

        Try

            LogMethod("Bewaar", True)

            LogValue("Sharepoint", pSharepoint.ToString)
            LogValue("Meta.Output.Save", Meta.FCOutput.Save.ToString)
            LogValue("Meta.Output.Cancel", Meta.FCOutput.Cancel.ToString)

            ' Either flag leads into the save branch; Or evaluates both operands.
            If Meta.FCOutput.Save Or Meta.FCCommon.SaveParent Then
                'We zijn nog steeds bezig met bewaren, of we gaan het ophalen nog even wegschrijven.
                LogValue("Meta.output.Path", Meta.FCOutput.Path)
                ' Only https targets get the license check; other paths go straight to isPath.
                If Meta.FCOutput.Path.StartsWith("https") Then
                    ' The check passes when the license value is 131072 and pSharepoint is set, or
                    ' when it is 4096. For example, 4096 passes whatever pSharepoint holds.
                    If Not ((MailToFileLicense(False) = 131072 And PublicValues.pSharepoint) Or MailToFileLicense(False) = 4096) Then
                        MsgBox(LanReg.LAN().ResString(206, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                        ' Clearing Save and SaveParent and setting Cancel tells the caller that
                        ' nothing was stored.
                        Meta.FCOutput.Save = False
                        Meta.FCOutput.Cancel = True
                        Meta.FCCommon.SaveParent = False
                        Exit Sub
                    End If
                End If

                ok = isPath(Meta.FCOutput.Path, False, True, True)
                LogValue("isPath", ok.ToString)

                If ok Then
                    AddToMruList(Meta.FCOutput.Path)

                Else
                    LogMessage("{ERROR: path is not valid: " & Meta.FCOutput.Path & "}", CLogger.LogCommandType.StandardLog_Command)
                    ' Only Save is reset here and Cancel keeps its value; the Finally block still
                    ' logs the method exit.
                    Meta.FCOutput.Save = False
                    Exit Sub

                End If

                'Add Property to archived Item:
                With Meta.FCCommon
                    If .SaveMail Then
                        ' These settings are recorded before the mail itself is processed or
                        ' saved.
                        M2FMetaCollect.SetSaveInOLValue(Conversions.BoolToLong(Meta.FCCommon.SaveInOL))
                        M2FMetaCollect.SetSaveAttValue(Meta.FCCommon.SaveAtt)
                    End If
                    If pMerkel Then
                        If .SaveMail Then

                            If EMail IsNot Nothing Then
                                EMail.RemoveAtts = .RemoveAttachments
                                'Check for "MailToFileAttachments.html":
                                For i As Integer = EMail.OLMail.Attachments.Count To 1 Step -1
                                    If (StrComp(EMail.OLMail.Attachments(i).FileName, "MailToFileAttachments.html", CompareMethod.Text) = 0) Then
                                        MsgBox(LanReg.LAN().ResString(52, ILang.ResStringType.RSCommon, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                                        ' Leaving here skips the cleanup, EMailSave and Phase2
                                        ' altogether.
                                        Exit Sub
                                    End If
                                Next
                            End If
                        End If

                        If Not .SaveParent Then

                            If ParentMail IsNot Nothing Then

                                If M2FRegSetting("SaveUnread", False) Then
                                    LogMessage("Adding UserProperty '!'", CLogger.LogCommandType.StandardLog_Command)
                                    Dim found As Boolean

                                    If ParentMail.UserProperties Is Nothing Then
                                        ParentMail.UserProperties.Add(UserProp_ArchOK, OlUserPropertyType.olText)
                                    End If

                                    ' Searching by name first keeps a second property of the same
                                    ' name from being added.
                                    For k As Integer = 1 To ParentMail.UserProperties.Count
                                        If ParentMail.UserProperties(k).Name = UserProp_ArchOK() Then
                                            found = True
                                            Exit For
                                        End If
                                    Next
                                    If found = False Then
                                        ParentMail.UserProperties.Add(UserProp_ArchOK, OlUserPropertyType.olText)
                                    End If

                                    ' A value of ">]" is left untouched; any other value,
                                    ' including that of a freshly added property, becomes "!" and
                                    ' the parent is saved.
                                    If ParentMail.UserProperties(UserProp_ArchOK()).Value <> ">]" Then
                                        ParentMail.UserProperties(UserProp_ArchOK()).Value = "!"
                                        ParentMail.Save(False, False)

                                    End If
                                End If
                            End If
                        End If
                    End If


                End With
                'Bewaar alle aanwezige buffer data:
                If EMail Is Nothing Then
                    ok = False
                Else
                    ' References, user properties and Outlook properties are removed before
                    ' EMailSave, so the saved mail no longer carries them.
                    DeleteReference(EMail)


                    DeleteAllUserProps(EMail)

                    If EMail.OLMail IsNot Nothing Then
                        DeleteAllOutlookMailProps(EMail.OLMail)

                    End If

                    ok = EMailSave(EMail, True, False)
                End If
                ' Phase2 runs even when EMail is Nothing or EMailSave returned False, because ok
                ' is not checked.
                Phase2(Meta, Selectie, EMail, ParentMail, True, True, False)

            Else
                LogValue("Meta.ItemSending", Meta.ItemSending.ToString)
                If Not Meta.FCOutput.Cancel Then
                    ' The marker is matched after a normal space and after a non-breaking space
                    ' (Chr(160)).
                    If EMail IsNot Nothing AndAlso (EMail.MySubject(False).Contains(" >]") Or EMail.MySubject(False).Contains(Chr(160) & ">]")) Then
                        LogMessage("Removing DirInfo from mail subject: " & EMail.MySubject(False), CLogger.LogCommandType.StandardLog_Command)
                        ' Both forms are removed in turn, so a subject holding either form ends up
                        ' without the marker.
                        EMail.MySubject(False) = RemoveFromNew(EMail.MySubject(False), " >]")
                        EMail.MySubject(False) = RemoveFromNew(EMail.MySubject(False), Chr(160) & ">]")
                        EMail.Save(False, False)
                    End If
                End If
                If Meta.ItemSending Then
                    LogMessage("Itemsending...", CLogger.LogCommandType.StandardLog_Command)

                    'If identifier requirement for this item no longer applies, delete its relevant registry key
                    If existsID(EMail) Then
                        Dim strEMailIdentifier As String = CStr(getID(EMail))
                        LogValue("Identifier", strEMailIdentifier)
                        ' The entry is deleted only when the stored value does not match the
                        ' StrRegDefReply pattern, that is, when the identifier has a value of its
                        ' own.
                        If Not (REG().GetUserSetting(REG().StrRegAppName, REG().StrRegInfoSection, strEMailIdentifier, StrRegDefReply) Like StrRegDefReply) Then
                            INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_EMAIL_INFO, strEMailIdentifier)
                        End If
                    End If

                    DeleteAllUserProps(EMail)
                    EMail.Save(False, False)
                    ' The registry entry and the user properties are cleared and the mail is saved
                    ' before the sent folder is restored.
                    AddInCode.RestoreSentFolder(EMail, Nothing)

                End If

            End If

        Catch ex As Exception

            ' Only the message is logged and the exception is swallowed, so the caller sees a
            ' normal return with Meta as it stood at the failure.
            LogError(ex.Message, "")

        Finally

            ' Finally also runs on each early Exit Sub, so entry and exit logging always pair up.
            LogMethod("Bewaar", False)

        End Try
    End Sub

End Module
