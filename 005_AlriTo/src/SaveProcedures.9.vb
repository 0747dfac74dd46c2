' Keeps a recovery list stored as one string in REG, and checks and restores the files it names.
' It also resets the timestamps of saved .msg files and converts file names between the m2f and
' msg extensions. In that string, RecSeparator1 divides entries and RecSeparator2 divides an
' entry's fields; the first field is the original file and the last is its recovery copy.
' CheckRecoveryList drops incomplete entries, sorts the rest and removes duplicates.
' ProcessRecoveryList moves each recovery copy over its original and keeps only entries whose
' original could not be deleted. AddToSavedMsgList and CheckSavedMsgs share the pSavedMsgs list.
Imports System.IO
Imports M2FRoutines.Utils.FileProcessing
Imports AlriTo.SaveClass
Imports AlriTo.SplitFunctions

Partial Module SaveProcedures
#Region "R"

    ''' <summary>
    ''' Adds a "True" or "False" flag field to each entry, then rebuilds the list from the first two
    ''' fields of the "True" entries only. Any error jumps to the handler before REG.RecoveryList is
    ''' written, so the stored list stays as it was.
    ''' </summary>
    Public Sub ProcessRecoveryList()
        If REG.RecoveryList Like "" Then Exit Sub
        On Error GoTo ProcessRecoveryList_Error
        LogMethod("ProcessRecoveryList", True)
        Dim RecoveryList As Object
        RecoveryList = Split(REG.RecoveryList, RecSeparator1)
        ' Int16 caps the loop at 32767 entries; a larger list overflows and ends in the error
        ' handler.
        Dim i As Int16
        Dim TempRec As Object
        Dim OldFilenameL As String
        Dim RecoveryFilenameL As String
        Dim NewMergedDSOPropS As String
        For i = LBound(RecoveryList) To UBound(RecoveryList)
            TempRec = Split(RecoveryList(i), RecSeparator2)
            ' For an entry "A<sep2>B", A is the original and B the recovery copy; an entry with no
            ' separator yields the same string for both.
            OldFilenameL = TempRec(LBound(TempRec))
            RecoveryFilenameL = TempRec(UBound(TempRec))
            If OldFilenameL Like "" Or RecoveryFilenameL Like "" Then
                ' directory, voeg False toe
                RecoveryList(i) = RecoveryList(i) & RecSeparator2 & "False"
            ElseIf Not File.Exists(RecoveryFilenameL) Then
                ' File bestaat niet, voeg False toe
                LogMessage(RecoveryFilenameL & " bestaat niet meer!", CLogger.LogCommandType.StandardLog_Command)
                RecoveryList(i) = RecoveryList(i) & RecSeparator2 & "False"
            Else
                ' The Ref property is read here, before the move below gives the recovery file
                ' another name.
                NewMergedDSOPropS = DSO21Properties.GetCustomPropertyFromFile(RecoveryFilenameL, "Ref")
                ' recovery bestand is bestaand
                If ForceDeleteFile(OldFilenameL) Then
                    LogMessage("Verwijderen van '" & OldFilenameL & "' gelukt!", CLogger.LogCommandType.StandardLog_Command)
                    ' File.Move throws if OldFilenameL still exists or the source is locked, which
                    ' ends the method through the error handler.
                    File.Move(RecoveryFilenameL, OldFilenameL)
                    LogMessage("Hernoemen in '" & RecoveryFilenameL & "' gelukt!", CLogger.LogCommandType.StandardLog_Command)
                    If Not NewMergedDSOPropS Like "" Then
                        ' The record is updated with the restored path, the fixed date #1/1/1900#
                        ' and an empty string; a failed update is only logged and still drops the
                        ' entry.
                        If DatabaseController.UpdateRefRecord(NewMergedDSOPropS, OldFilenameL, #1/1/1900#, "") Then
                            LogMessage("Database-update gelukt!", CLogger.LogCommandType.StandardLog_Command)
                        Else
                            LogMessage("Database-update mislukt!", CLogger.LogCommandType.StandardLog_Command)
                        End If
                    End If
                    ' A successful restore is flagged "False", so the rebuild below drops it.
                    RecoveryList(i) = RecoveryList(i) & RecSeparator2 & "False"
                Else
                    ' recovery failed
                    RecoveryList(i) = RecoveryList(i) & RecSeparator2 & "True"
                End If
            End If
        Next
        ' remove all files which have the "False" flag (length without that flag)
        Dim NewRecoveryListS As String = ""
        For i = LBound(RecoveryList) To UBound(RecoveryList)
            TempRec = Split(RecoveryList(i), RecSeparator2)
            ' Only the fields at LBound and LBound+1 are written back, so the flag field added
            ' above is removed again.
            If TempRec(UBound(TempRec)) Like "True" Then
                NewRecoveryListS = NewRecoveryListS & TempRec(LBound(TempRec)) & RecSeparator2 &
                        TempRec(LBound(TempRec) + 1) & RecSeparator1
            ElseIf Not TempRec(UBound(TempRec)) Like "False" Then
                NewRecoveryListS = NewRecoveryListS & TempRec(LBound(TempRec)) & RecSeparator2 &
                        TempRec(LBound(TempRec) + 1) & RecSeparator1
            End If
        Next
        If Not NewRecoveryListS Like "" Then
            ' Removes the trailing RecSeparator1 left by the last kept entry; an empty result
            ' stays empty.
            NewRecoveryListS = Left(NewRecoveryListS, Len(NewRecoveryListS) - Len(RecSeparator1))
        End If
        REG.RecoveryList = NewRecoveryListS
        LogValue("REG.RecoveryList", REG.RecoveryList)

        LogMethod("ProcessRecoveryList", False)
        Exit Sub
ProcessRecoveryList_Error:
        LogError(Err.Description, Err.Number)
        LogMethod("ProcessRecoveryList", False)
    End Sub
#End Region
#Region "S"

    ''' <summary>
    ''' Records a destination path and the date its file should carry, not yet checked; errors are
    ''' logged, not rethrown.
    ''' </summary>
    Friend Sub AddToSavedMsgList(DestinationName As String, CorrectDateTime As Date)
        Try
            Dim SmL As New SavedMsg
            SmL.FullDestinationName = DestinationName
            SmL.DateTimeValue = CorrectDateTime
            SmL.HasBeenPositiveChecked = False
            pSavedMsgs.Add(SmL) ' toevoegen aan lijst van msgs (eigenschappen)
        Catch ex As Exception
            LogError(ex.Message, "AddToSavedMsgList")
        End Try
    End Sub

    ''' <summary>
    ''' Resets each listed file's timestamps to its stored date and drops entries that no longer
    ''' need checking. An entry leaves the list on the first unchanged pass after it was marked
    ''' checked; a pass that changes timestamps does not clear the mark. Example: pass 1 changes the
    ''' times, pass 2 finds them equal and sets the mark, pass 3 finds them equal and removes the
    ''' entry.
    ''' </summary>
    Friend Sub CheckSavedMsgs()
        ' maakt de datums en tijden van de .msg-bestanden gelijk
        ' aan de opgeslagen datum
        Dim fi As IO.FileInfo = Nothing
        ' Collects one letter per step, logged in Finally: "abcjk" means one entry, found
        ' unchanged for the first time.
        Dim tmpChkStr As String = "a"
        Dim LogStr As String = "Before: "
        Try
            Dim secondmsgname As String = ""
            Dim HasBeenPositiveChecked As Boolean = False
            Dim DateTimeValue As Date
            Dim hasbeenchanged As Boolean = False

            LogMethod("CheckSavedMsgs", True)
            LogStr &= pSavedMsgs.Count
            ' Walking backwards keeps RemoveAt from shifting entries that have not yet been
            ' visited.
            For i = pSavedMsgs.Count - 1 To 0 Step -1
                tmpChkStr &= "b"
                fi = Nothing
                secondmsgname = pSavedMsgs(i).FullDestinationName
                ' Paths starting with "https" are skipped and never removed here, so they stay in
                ' the list.
                If Not secondmsgname.StartsWith("https") Then
                    HasBeenPositiveChecked = pSavedMsgs(i).HasBeenPositiveChecked
                    DateTimeValue = pSavedMsgs(i).DateTimeValue
                    fi = New IO.FileInfo(secondmsgname)
                    tmpChkStr &= "c"
                    If Not fi.Exists Then
                        tmpChkStr &= "d"
                        ' A file that no longer exists is dropped without further checks.
                        pSavedMsgs.RemoveAt(i)
                    Else
                        hasbeenchanged = False
                        ' Date values are compared exactly, so any difference at all triggers a
                        ' reset.
                        If fi.CreationTime <> DateTimeValue Then
                            tmpChkStr &= "e"
                            hasbeenchanged = True
                            ' The read-only flag is cleared before each timestamp is set.
                            fi.IsReadOnly = False
                            fi.CreationTime = DateTimeValue
                        End If
                        If fi.LastAccessTime <> DateTimeValue Then
                            tmpChkStr &= "f"
                            hasbeenchanged = True
                            fi.IsReadOnly = False
                            fi.LastAccessTime = DateTimeValue
                        End If
                        If fi.LastWriteTime <> DateTimeValue Then
                            tmpChkStr &= "g"
                            hasbeenchanged = True
                            fi.IsReadOnly = False
                            fi.LastWriteTime = DateTimeValue
                        End If
                        If hasbeenchanged Then
                            tmpChkStr &= "h"
                            ' to force redrawing of the folder, otherwise we have a timestamp mismatch
                            fi.IsReadOnly = True
                            fi.Refresh()
                            fi = Nothing
                        End If
                        If Not hasbeenchanged And HasBeenPositiveChecked Then
                            ' remove item from savedmsgs
                            ' this item has been checked before and was unchanged
                            tmpChkStr &= "i"
                            pSavedMsgs.RemoveAt(i)
                        Else
                            If Not hasbeenchanged Then
                                tmpChkStr &= "j"
                                pSavedMsgs(i).HasBeenPositiveChecked = True
                            End If
                            tmpChkStr &= "k"
                        End If
                    End If
                End If
            Next
            LogStr &= ", After: " & pSavedMsgs.Count
        Catch ex As Exception
            tmpChkStr &= "L"
            ' An exception stops the loop; entries not yet visited stay in the list unchanged.
            LogError(ex.Message)
        Finally
            fi = Nothing
            LogMethod("CheckSavedMsgs [" & LogStr & "] (" & tmpChkStr & ")", False)
        End Try
    End Sub
#End Region
#Region "C"
    ''' <summary>
    ''' Keeps entries whose first and last fields are both non-empty, sorts them and removes
    ''' duplicates. Sorting compares whole entry strings, so entries order by their leading original
    ''' filename first.
    ''' </summary>
    Public Sub CheckRecoveryList()
        ' verwijder uit de lijst alle directories en dubbele items
        If REG.RecoveryList Like "" Then Exit Sub
        On Error GoTo CheckRecoveryList_Error
        LogMethod("CheckRecoveryList", True)
        Dim RecoveryList As Object
        RecoveryList = Split(REG.RecoveryList, RecSeparator1)
        Dim i As Int16
        Dim TempRec As Object
        Dim LooseFilenameL As String
        Dim RecoveryFilenameL As String
        Dim CorrectRecoveryList As Object = Nothing
        For i = LBound(RecoveryList) To UBound(RecoveryList)
            TempRec = Split(RecoveryList(i), RecSeparator2)
            LooseFilenameL = TempRec(LBound(TempRec))
            RecoveryFilenameL = TempRec(UBound(TempRec))
            If Not (LooseFilenameL Like "" Or RecoveryFilenameL Like "") Then
                ' if it is a file and a recovery file is present, add it to the new list
                If IsNothing(CorrectRecoveryList) Then
                    ReDim CorrectRecoveryList(0)
                Else
                    ' ReDim Preserve grows the array by one slot at a time while keeping the
                    ' entries already copied.
                    ReDim Preserve CorrectRecoveryList(UBound(CorrectRecoveryList) + 1)
                End If
                CorrectRecoveryList(UBound(CorrectRecoveryList)) = RecoveryList(i)
            End If
        Next
        If IsNothing(CorrectRecoveryList) Then
            ' niets toegevoegd, leegmaken lijst
            REG.RecoveryList = ""
            LogMethod("CheckRecoveryList (leeggemaakt)", False)
            Exit Sub
        End If
        ' eerste niveau sorteren op Oldnames, alfabetisch
        RecoveryList = CorrectRecoveryList
        ' De items per omwisseling bubbelen naar het begin.
        Dim Lowr As Int16
        Dim Lastr As Int16
        Dim Firstr As Int16
        Dim tmp As String
        Lowr = LBound(RecoveryList)
        Lastr = UBound(RecoveryList)
        Firstr = Lowr
        ' Two entries need at most one swap; with a single entry Lastr equals Firstr and the While
        ' loop below never runs.
        If Lastr - Lowr = 1 Then
            ' enkel twee te verwisselen items
            If RecoveryList(Lowr) > RecoveryList(Lastr) Then
                tmp = RecoveryList(Lowr)
                RecoveryList(Lowr) = RecoveryList(Lastr)
                RecoveryList(Lastr) = tmp
            End If
        Else
            ' Each pass bubbles the smallest remaining entry down to Firstr, so the sorted prefix
            ' grows by one per pass.
            While Firstr < Lastr
                ' Bubble up from Last to First.
                For i = Lastr - 1 To Firstr Step -1
                    ' Bubble this item up if necessary.
                    If RecoveryList(i) > RecoveryList(i + 1) Then
                        tmp = RecoveryList(i)
                        RecoveryList(i) = RecoveryList(i + 1)
                        RecoveryList(i + 1) = tmp
                    End If
                Next
                ' Move first up to account for this pass.
                Firstr += 1
            End While
        End If

        Dim NewRecoveryListS As String = ""
        For i = LBound(RecoveryList) To UBound(RecoveryList) - 1
            If StrComp(RecoveryList(i), RecoveryList(i + 1), CompareMethod.Text) <> 0 Then
                NewRecoveryListS = NewRecoveryListS & RecoveryList(i) & RecSeparator1
            End If
        Next
        ' The last entry is always appended because the loop above stops one short of it.
        NewRecoveryListS = NewRecoveryListS & RecoveryList(UBound(RecoveryList)) & RecSeparator1
        NewRecoveryListS = Left(NewRecoveryListS, Len(NewRecoveryListS) - Len(RecSeparator1))
        REG.RecoveryList = NewRecoveryListS
        LogValue("REG.RecoveryList", REG.RecoveryList)

        LogMethod("CheckRecoveryList", False)
        Exit Sub
CheckRecoveryList_Error:
        LogError(Err.Description, Err.Number)
        LogMethod("CheckRecoveryList", False)
    End Sub
#End Region
#Region "F"
    ''' <summary>
    ''' Returns True only when the file is absent after the delete attempt. A file that is still
    ''' present falls through to Failure, and any exception jumps there too, so both return False.
    ''' </summary>
    Public Function ForceDeleteFile(ByRef filename As String) As Boolean
        On Error GoTo Failure
        File.Delete(filename)
        If Not File.Exists(filename) Then Return True
Failure:
        Return False
    End Function
#End Region
#Region "R"
    Public Function RenameFileToMsg(ByRef FullName As String, Optional ByRef CancelLegacy As Boolean = False, Optional ByVal AllowCancel As Boolean = True) As Boolean
        ' rename file from .m2f to .msg for recovery
        Dim RestoredDirNameS As String = FullName
        Try
            ' RestoredDirNameS keeps the folder part, up to and including the last backslash, for
            ' the error message below.
            Dim PosI As Int16 = InStrRev(FullName, "\")
            If PosI > 0 Then
                RestoredDirNameS = Left(FullName, PosI)
            End If
            ' The check is case-sensitive and needs no dot: "C:\x\a.m2f" gives "C:\x\a.msg".
            If Not Right(FullName, Len("m2f")) = "m2f" Then Return False

            Dim NewNameS As String = Left(FullName, Len(FullName) - Len("m2f")) & "msg"
            LogValue("NewName", NewNameS)
            If Not EF.RenameFilenameExtension(FullName, "msg") Then
                ' failed
                Rename(FullName, NewNameS)
                If EF.LastError <> "" Then
                    LogError("RenameVariableToMsg_2: " & EF.LastError, -432)
                End If
            End If
            ' success
            FullName = NewNameS
            Try
                If File.Exists(NewNameS) Then
                    LogMessage("Rename to msg succeeded", CLogger.LogCommandType.StandardLog_Command)
                Else
                    LogError("Rename to msg failed!")
                End If
            Catch ex As Exception
                LogError(ex.Message, "RenameFileToMsg (x)")
            End Try
            Return True
        Catch ex As Exception
            LogError(ex.Message, "RenameFileToMsg_1")
            ' The error dialog is shown only when the ContinueLegacy setting is not true;
            ' otherwise the failure is only logged.
            If Not StringToBoolean(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS,
                        "ContinueLegacy", "False")) Then
                If AllowCancel Then
                    ' CancelLegacy becomes True only when the user picks Cancel; without
                    ' AllowCancel it is left unchanged.
                    CancelLegacy = MsgBox(LAN.
                        ResString(45,
                        ILang.ResStringType.RSErrors,
                        RestoredDirNameS) & vbCrLf & LAN.ResString(37, ILang.ResStringType.RSCommon, Nothing), vbCritical +
                        vbOKCancel, "MailToFile") = MsgBoxResult.Cancel
                Else
                    MsgBox(LAN.
                        ResString(45,
                        ILang.ResStringType.RSErrors,
                        RestoredDirNameS), vbCritical + vbOKCancel, "MailToFile")
                End If
            End If
            Return False
        End Try
    End Function

    Public Function RenameFileToMsg2(ByRef FullName As String,
                                     Optional RenameOnly As Boolean = False) As Boolean
        ' rename file from .m2f to .msg for recovery
        Dim fiMsg As FileInfo = Nothing
        Try
            LogMethod("RenameFileToMsg2", True)
            ' This check is case-sensitive and needs no dot before the extension.
            If Not FullName.EndsWith("m2f") Then
                LogValue("FullName", FullName)
                Return False
            End If
            ' "msg" has the same length as "m2f", so this replaces the last three characters.
            Dim NewName As String = Left(FullName, FullName.Length - "msg".Length) & "msg"
            LogValue("NewName", NewName)
            ' On one line after Then, both statements run only when RenameOnly is set; no file is
            ' touched.
            If RenameOnly Then FullName = NewName : Return True
            If File.Exists(NewName) Then
                LogMessage("File already exists", CLogger.LogCommandType.StandardLog_Command)
                ' FullName is left unchanged here, and the .m2f file stays in place.
                Return True
            End If
            fiMsg = New FileInfo(FullName)
            ' MoveTo throws if NewName appeared in the meantime; the Catch then returns False.
            fiMsg.MoveTo(NewName)
            fiMsg.Refresh()
            If File.Exists(NewName) Then
                FullName = NewName
                Return True
            End If
            LogError("Rename not successful!")
            Return False
        Catch ex As Exception
            LogError(ex.Message, ex.HResult)
            Return False
        Finally
            If fiMsg IsNot Nothing Then fiMsg = Nothing
            LogMethod("RenameFileToMsg2", False)
        End Try
    End Function

    ''' <summary>
    ''' Renames only the variable, never the file: "C:\a.MSG" becomes "C:\a.m2f". Names shorter than
    ''' 8 characters return False and stay unchanged.
    ''' </summary>
    Public Function RenameVariableToM2F(ByRef FullName As String) As Boolean
        ' rename variable copy from .msg to .m2f internally
        Try
            LogMethod("RenameVariableToM2F", True)
            Dim NewName As String
            Dim Result As Boolean = False
            LogValue("FullName1", FullName)
            If Len(FullName) < 8 Then
                Return False
            End If
            ' The pattern has no wildcard characters, so Like acts as a plain comparison of the
            ' lowercased ending.
            If Right(LCase(FullName), Len("msg")) Like LCase("msg") Then
                NewName = Left(FullName, Len(FullName) - Len("msg")) & "m2f"
                LogValue("NewName", NewName)
                FullName = NewName
                Result = True
            End If
            LogValue("FullName2", FullName)
            Return Result
        Catch ex As Exception
            LogError(ex.Message)
            Return False
        Finally
            LogMethod("RenameVariableToM2F", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns a new name and leaves the argument untouched: "C:\a\b.m2f" gives "C:\a\b.msg", while
    ''' "C:\a\b.MSG" comes back as it is.
    ''' </summary>
    Public Function RenameVariableToMsg(ByVal FullName As String) As String
        ' renaming a filename to a .msg filename
        ' no checking of file, so must be OK
        ' rename only
        Try
            LogMethod("RenameVariableToMsg", True)
            LogValue("FullName", FullName)
            If Len(FullName) < 8 Then
                LogError("Name too small")
                Return FullName
            End If
            Dim tmpS As String = ".msg"
            Dim tmpS2 As String
            ' A name without a dot makes LastIndexOf return -1, so Substring throws and the Catch
            ' returns the input unchanged.
            tmpS2 = FullName.Substring(FullName.LastIndexOf("."))
            If StrComp(tmpS, tmpS2, CompareMethod.Text) = 0 Then Return FullName
            Dim NewName As String = FullName.Substring(0, FullName.LastIndexOf(".") + 1) & "msg"
            LogValue("NewName", NewName)
            Return NewName
        Catch ex As Exception
            LogError(ex.Message)
            Return FullName
        Finally
            LogMethod("RenameVariableToMsg", False)
        End Try

    End Function
#End Region
End Module
