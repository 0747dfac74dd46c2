' Helper routines for saving mails to files. They take the extension from a path, check that a
' custom date/time format uses every date/time character, rename Windows reserved device names,
' and pick or free a target file name when a save file already exists. They also shorten sender
' and receiver lists for use in names, test an attachment for a zip marker and record old/new file
' name pairs. Several of them read settings from REG (MaxReceivers, CheckZip, RecoveryList), and
' the recovery list is rewritten there in place.
Imports AlriTo.BestandsHandelingen
Imports AlriTo.BasicFunctions
Imports AlriTo.FileConversions

Imports Redemption
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports AlriTo.PublicValues
Imports AlriTo.ILang
Imports AlriTo.DSO21Properties
Imports AlriTo.StringManipulations
Imports AlriTo.Outlook
Imports Microsoft.VisualBasic.FileIO.DeleteDirectoryOption
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.SharePoint
Imports AlriTo.MsgPropertyIds
Imports AlriTo.LanReg

Partial Module SaveProcedures

    Private Function GetExtension(ByRef FullName As String) As String
        Dim FName As String
        Dim DotPos As Short
        ' The path is cut after the last backslash first, so a dot in a folder name is never taken
        ' as the extension: "C:\a.b\mail" gives "".
        If InStrRev(FullName, "\") > 0 Then
            FName = RemoveFromWhereRev(FullName, "\", False)
        Else
            FName = FullName
        End If
        FName = Trim(FilterFileASCII(FName))
        DotPos = InStrRev(FName, ".")
        If DotPos > 0 Then
            ' Mid from the dot position keeps the dot itself, so "report.msg" gives ".msg"; a name
            ' ending in a dot gives ".".
            GetExtension = Trim(Mid(FName, DotPos))
        Else
            GetExtension = ""
        End If
    End Function

    ''' <summary>
    ''' Returns True only when each character of Options.OnlyDateTimeChars() occurs somewhere in
    ''' CustomFormat; order and repetition do not matter, and an empty character list gives True. A
    ''' Nothing CustomFormat with a non-empty list throws, which is logged and gives False.
    ''' </summary>
    Private Function AllDateTimeElementsUsed(ByVal CustomFormat As String) As Boolean
        Try
            Dim sList As String = Options.OnlyDateTimeChars()
            For i = 0 To sList.Length - 1
                If Not CustomFormat.Contains(sList.Substring(i, 1)) Then
                    AllDateTimeElementsUsed = False
                    Exit Function
                End If
            Next
            AllDateTimeElementsUsed = True
        Catch ex As Exception
            LogError(ex.Message, "AllDateTimeElementsUsed")
            AllDateTimeElementsUsed = False
        End Try
    End Function

    Private Function FixReservedWords(ByRef SubjectString As String, Optional ByRef ReservedWordsLength As Short = 0) As String
        Dim Bsubjstr, oldSubject As String
        Bsubjstr = SubjectString
        ' With the default length 0 only the "clock$." prefix is handled. Like treats "$" and "."
        ' literally here, so "CLOCK$.txt" becomes "CLOCK$_txt": the dot after the name is what is
        ' replaced.
        If ReservedWordsLength = 0 Then
            If Len(Bsubjstr) >= 7 Then
                If Left(LCase(Bsubjstr), 7) Like "clock$." Then
                    ' CLOCK$, change '$' to '_'
                    oldSubject = Bsubjstr
                    Bsubjstr = Left(Bsubjstr, 6) & "_"
                    If Len(oldSubject) > 7 Then
                        Bsubjstr = Bsubjstr & Mid(oldSubject, 8)
                    End If
                End If
            End If
        Else
            ' The prefix must be followed by a dot, and the comparison is case-insensitive. With
            ' length 3, "NUL.msg" becomes "NUL_msg", and "nul." becomes "nul_". Names such as
            ' "nulx.msg" are left unchanged.
            If Len(Bsubjstr) >= ReservedWordsLength + 1 Then
                If Mid(Bsubjstr, ReservedWordsLength + 1, 1) Like "." Then
                    Select Case LCase(Left(Bsubjstr, ReservedWordsLength))
                        Case "con", "prn", "aux", "nul"
                            oldSubject = Bsubjstr
                            Bsubjstr = Left(Bsubjstr, ReservedWordsLength) & "_"
                            If Len(oldSubject) >= ReservedWordsLength + 2 Then
                                Bsubjstr = Bsubjstr & Mid(oldSubject, ReservedWordsLength + 2)
                            End If
                    End Select
                End If
                ' This branch is reached only after the length check above, so the string has at
                ' least 5 characters and Mid at position 4 is never empty for Asc. With length 4
                ' the con/prn/aux/nul names can never match a 4-character prefix, so only this
                ' branch changes anything. For example, "COM1.txt" becomes "COM1_txt", while
                ' "COMX.txt" is left unchanged.
                If ReservedWordsLength = 4 Then
                    Select Case LCase(Left(Bsubjstr, 3))
                        Case "com", "lpt"
                            If Asc(Mid(Bsubjstr, 4, 1)) >= 48 And Asc(Mid(Bsubjstr, 4, 1)) <= 57 Then
                                If Len(Bsubjstr) >= 5 Then
                                    If Mid(Bsubjstr, 5, 1) Like "." Then
                                        oldSubject = Bsubjstr
                                        Bsubjstr = Left(Bsubjstr, 4) & "_"
                                        If Len(oldSubject) >= 6 Then
                                            Bsubjstr = Bsubjstr & Mid(oldSubject, 6)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                End If
            End If
        End If
        FixReservedWords = Bsubjstr
    End Function

    ''' <summary>
    ''' Returns True on every path except an exception, and may rewrite FullName ByRef. A missing
    ''' file leaves FullName unchanged. An earlier save of the same mail is either kept as the
    ''' target (msg files) or deleted so its name is reused. Otherwise FullName gets a "_" plus
    ''' letter suffix chosen from "a" to "z".
    ''' </summary>
    Private Function SafeDeleteFile(ByRef EMail As M2F_Mail, ByRef FullName As String) As Boolean
        Try
            Dim MailID, InternalID, FilePath, CurrBaseName, CurrType, NewFullName, CurrSelect As String
            Dim CurrSelected As List(Of String)
            Dim FullNameCharNumber%
            NewFullName = FullName

            LogMethod("SafeDeleteFile", True)
            If Not File.Exists(FullName) Then
                ' If Not file.exists(FullName), so file does NOT exist, so save
                LogValue("If Not file.exists(FullName), so file does NOT exist, so save", "True")
                SafeDeleteFile = True
                Exit Function
            End If

            CurrSelected = New List(Of String)
            CurrSelect = ""

            ' AscW("a") is 97, so the letter loop below runs over 97..122, that is "a" to "z".
            FullNameCharNumber = AscW("a")
            ' FilePath is the first part of the Fullname
            FilePath = NewFullName.Substring(0, NewFullName.LastIndexOf("\") + 1)
            ' CurrBaseName is what has been set as 'prefix' by the user
            CurrBaseName = NewFullName.Substring(FilePath.Length)
            ' CurrType will be the extension of filename (like .msg or .txt or .doc etc)
            CurrType = EMail.FileName.Extension
            ' The extension length comes from EMail.FileName.Extension, not from FullName, so
            ' FullName is expected to end with that extension. For example, "C:\M\Report.msg" with
            ' ".msg" gives FilePath "C:\M\" and CurrBaseName "Report".
            CurrBaseName = CurrBaseName.Substring(0, CurrBaseName.Length - CurrType.Length)
            ' First look for earlier save files with different date/time
            NewFullName = Dir(FilePath & CurrBaseName & "*" & CurrType, FileAttribute.Normal)
            Do While NewFullName <> ""
                LogValue("FName", NewFullName)
                MailID = DSO21Properties.GetCustomPropertyFromFile(FilePath & NewFullName, "MailID")
                InternalID = DSO21Properties.GetCustomPropertyFromFile(FilePath & NewFullName, "InternalID")
                LogValue("MailID (from msg file)", MailID)
                LogValue("InternalID (from msg file)", InternalID)
                ' One mail can have several attachments with equal basename (thus only different by the sign-part)

                ' CurrSelect is the sign as used when a previous file with the existing name is found
                ' The sign follows the file name, just before the . of the file extension
                If NewFullName.IndexOf(EMail.Settings.SignClose & ".") <= 0 Then
                    CurrSelect = NewFullName.Substring(NewFullName.LastIndexOf(EMail.Settings.SignClose))
                    CurrSelect = CurrSelect.Substring(EMail.Settings.SignClose.Length)
                    CurrSelect = CurrSelect.Substring(0, CurrSelect.LastIndexOf(CurrType))
                    ' So CurrSelect contains the sign as used previously
                    CurrSelected.Add(CurrSelect)
                End If

                ' For a msg file, any existing file with the same MailID ends the search. FullName
                ' keeps the name passed in and nothing is deleted.
                If EMail.IsMsgFile = True And MailID = EMail.MailID Then
                    SafeDeleteFile = True
                    Exit Function
                End If
                ' A file counts as an earlier save of this mail when MailID matches and InternalID
                ' equals either the mail's InternalID or its Conversation_Index. FullName is
                ' pointed at that file so the caller writes to the same name.
                If MailID = EMail.MailID And (InternalID = EMail.InternalID Or InternalID = EMail.Conversation_Index) Then
                    FullName = FilePath & NewFullName
                    Try
                        Dim FInf As FileInfo = New FileInfo(FullName)
                        ' FileInfo.Delete fails on a read-only file, so the attribute is cleared
                        ' first.
                        If FInf.IsReadOnly Then
                            FInf.IsReadOnly = False
                        End If
                        FInf.Delete()
                        FInf = Nothing
                        SafeDeleteFile = True
                        Exit Function
                    Catch ex As Exception
                        ' A failed delete is only logged; the scan continues with the next
                        ' matching file.
                        LogError(ex.Message, "Trying to delete: " & FullName)
                    End Try
                End If
                ' Dir without arguments continues the enumeration started above and returns ""
                ' when no more files match, which ends the loop.
                NewFullName = Dir()
            Loop
            ' When no sign was collected, the "_a" suffix is used directly: "Report" becomes
            ' "C:\M\Report_a.msg".
            If CurrSelected.Count = 0 Then
                ' No previous save files for this mail: no file with this base name + this sign: 
                ' so no need to rename existing file 
                FullName = FilePath & CurrBaseName & "_" & Chr(FullNameCharNumber) & CurrType
                SafeDeleteFile = True
                Exit Function
            End If
            For i = FullNameCharNumber To FullNameCharNumber + 25
                If Not CurrSelected.Contains("_" & Chr(i)) Then
                    FullName = FilePath & CurrBaseName & "_" & Chr(i) & CurrType
                    SafeDeleteFile = True
                    Exit Function
                End If
            Next
            ' All 26 letters are taken; FullName keeps its current value and True is still
            ' returned.
            LogError("Mail2File may possibly overwrite existing file. Last found char = " & CurrSelected(CurrSelected.Count - 1), "")
            SafeDeleteFile = True
            Exit Function
        Catch ex As Exception
            LogError(ex.Message, "")
            SafeDeleteFile = False
        Finally
            LogMethod("SafeDeleteFile", False)
        End Try
    End Function

    ''' <summary>
    ''' When Outgoing is False only Sender is shortened. Otherwise the receivers are joined with ";"
    ''' and shortened in escalating stages until the joined text fits MaxLen. If receivers were
    ''' dropped, "etc" is added at the end. Any exception returns the first receiver or Sender
    ''' unshortened.
    ''' </summary>
    Private Function ShrinkIt(Sender As String, Receivers As List(Of String), ByRef Outgoing As Boolean,
                              Optional ByRef MaxLen As Short = 10) As String
        Dim tmpErrorStr As String = "a"
        LogMethod("ShrinkIt", True)
        Try
            Dim SpacePos, ReceiversLength As Short, i As Integer, ShrinkState As EmailBewerkingen.Shrink
            Dim MoreReceivers As Boolean
            Dim TmpStr As String()

            ' Each pass cuts Sender before "(" or "/" or truncates it to MaxLen. "Jan Peeters
            ' (Sales)" with MaxLen 10 becomes "Jan Peeters" and then "Jan Peeter".
            If Not Outgoing Then
                '=================================================================================================================
                '= Sender
                '=================================================================================================================
                Do While Len(Sender) > MaxLen
                    SpacePos = InStr(Sender, "(")
                    If SpacePos > 0 Then
                        Sender = Sender.Substring(0, SpacePos - 1).Trim
                    Else
                        SpacePos = InStr(Sender, "/")
                        If SpacePos > 0 Then
                            Sender = Sender.Substring(0, SpacePos - 1).Trim
                        Else
                            Sender = Trim(Left(Sender, MaxLen)).Trim
                        End If
                    End If
                Loop
                ShrinkIt = Sender
                Exit Function
            End If
            '=================================================================================================================
            '= Receivers
            '=================================================================================================================
            tmpErrorStr = tmpErrorStr & "b"

            ' With no receivers, the sender is only truncated to MaxLen.
            If Receivers Is Nothing OrElse Receivers.Count = 0 Then
                ' Geen Receivers
                If Len(Sender) > MaxLen Then
                    Sender = Left(Sender, MaxLen)
                End If
                ShrinkIt = Sender
                Exit Function
            End If
            tmpErrorStr = tmpErrorStr & "c"

            ReceiversLength = Receivers.Count

            tmpErrorStr = tmpErrorStr & "d"
            Dim MaxReceiversInReg As Integer
            ' A registry value of 0 or non-numeric text falls back to
            ' REG.MaxReceiversValueDefault.
            If Val(REG.MaxReceivers) = 0 Then
                MaxReceiversInReg = REG.MaxReceiversValueDefault
            Else
                MaxReceiversInReg = REG.MaxReceivers
            End If

            tmpErrorStr = tmpErrorStr & "e"
            MoreReceivers = False
            If ReceiversLength > MaxReceiversInReg Then
                MoreReceivers = True
            End If

            ' The count is capped at the registry maximum, then turned into an upper bound,
            ' because ReDim takes the last index. Three receivers give TmpStr(0 To 2).
            ReceiversLength = CShort(min(ReceiversLength, MaxReceiversInReg))
            If ReceiversLength > 0 Then
                ReceiversLength = ReceiversLength - 1
            End If
            ReDim TmpStr(ReceiversLength)

            tmpErrorStr = tmpErrorStr & "f"

            LogValue("Edit_ReceiversLength", ReceiversLength.ToString)
            LogValue("LBound(Edit_Receivers)", LBound(TmpStr, 1).ToString)
            LogValue("UBound(Edit_Receivers)", UBound(TmpStr, 1).ToString)
            For i = LBound(TmpStr, 1) To UBound(TmpStr, 1)
                If i - LBound(TmpStr, 1) <= UBound(TmpStr, 1) Then
                    TmpStr(i) = Receivers(i - LBound(TmpStr, 1))
                End If
            Next
            tmpErrorStr = tmpErrorStr & "g"

            Dim ReceiversTotalLength As Short
            ' The joined length is capped at 32767 because it is kept in a Short. From here on it
            ' is updated incrementally instead of rejoining.
            ReceiversTotalLength = min(Len(Join(TmpStr, ";")), 32767)
            ShrinkState = EmailBewerkingen.Shrink.NoShrink
            ' ReceiversLength is turned back from an upper bound into an element count for the
            ' loop below.
            ReceiversLength = UBound(TmpStr, 1) - LBound(TmpStr, 1) + 1
            tmpErrorStr = tmpErrorStr & "h"

            Do While ReceiversTotalLength > MaxLen
                If ShrinkState = EmailBewerkingen.Shrink.NoShrink Then
                    ShrinkState = EmailBewerkingen.Shrink.ShrinkAt
                ElseIf ShrinkState = EmailBewerkingen.Shrink.ShrinkAt Then
                    ShrinkState = EmailBewerkingen.Shrink.ShrinkSpace
                ElseIf ShrinkState = EmailBewerkingen.Shrink.ShrinkSpace Then
                    ShrinkState = EmailBewerkingen.Shrink.ShrinkAdresses
                ElseIf ShrinkState = EmailBewerkingen.Shrink.ShrinkAdresses Then
                    If ReceiversLength = 1 Then
                        ' Shrink sender/receiver
                        ShrinkState = EmailBewerkingen.Shrink.ShrinkToTen
                    End If
                ElseIf ShrinkState = EmailBewerkingen.Shrink.ShrinkToTen Then
                    ' Alle adressen zijn ingekort => einde do-loop
                    Exit Do
                End If
                For i = 0 To ReceiversLength - 1
                    Select Case ShrinkState
                        Case EmailBewerkingen.Shrink.ShrinkAt
                            ' Verwijderen van @ en alles daarachter
                            SpacePos = InStr(TmpStr(i), "@")
                            If SpacePos > 0 Then
                                ReceiversTotalLength = ReceiversTotalLength - Len(TmpStr(i))
                                TmpStr(i) = Left(TmpStr(i), SpacePos - 1)
                                ReceiversTotalLength = ReceiversTotalLength + Len(TmpStr(i))
                                ' Verwijderen van ' (van velden die reeds werden ingekort)
                                If TmpStr(i).Length <> Replace(TmpStr(i), "'", "").Length + 1 Then
                                    Continue For
                                End If
                                TmpStr(i) = Replace(TmpStr(i), "'", "")
                                ReceiversTotalLength = ReceiversTotalLength - 1
                            End If
                        Case EmailBewerkingen.Shrink.ShrinkSpace
                            ' Verwijderen van alles evenals spatie en daarachter
                            SpacePos = InStr(TmpStr(i), " ")
                            If SpacePos > 0 Then
                                ReceiversTotalLength = ReceiversTotalLength - Len(TmpStr(i))
                                TmpStr(i) = Left(TmpStr(i), SpacePos - 1)
                                ReceiversTotalLength = ReceiversTotalLength + Len(TmpStr(i))
                            End If
                        Case EmailBewerkingen.Shrink.ShrinkAdresses
                            ' Verwijderen van laatste adres (indien geen adres <> 0)
                            If i = ReceiversLength - 1 And ReceiversLength <> 1 Then
                                ' Decrease kan pas op het einde van de For (anders gaat er een adres mis voor laatste i)
                                ReceiversLength = ReceiversLength - 1
                                ' Both the entry and its ";" separator are subtracted, because the
                                ' entry will no longer appear in the joined text.
                                ReceiversTotalLength = ReceiversTotalLength - Len(TmpStr(i)) - Len(";")
                                TmpStr(i) = ""
                            End If
                        Case EmailBewerkingen.Shrink.ShrinkToTen
                            ' alle adressen <= MaxLen characters
                            ReceiversTotalLength = ReceiversTotalLength - Len(TmpStr(i))
                            If Len(TmpStr(i)) > MaxLen Then
                                TmpStr(i) = Left(TmpStr(i), MaxLen)
                            End If
                            ReceiversTotalLength = ReceiversTotalLength + Len(TmpStr(i))
                    End Select
                Next
            Loop

            tmpErrorStr = tmpErrorStr & "i"
            ' Entries emptied by the address stage are always at the end, because that stage
            ' clears the current last entry. Walking down from the top and shrinking the array
            ' removes them, and MoreReceivers is set so that "etc" is appended.
            For i = UBound(TmpStr, 1) To LBound(TmpStr, 1) Step -1
                If TmpStr(i) Like "" Then
                    If UBound(TmpStr, 1) = 1 Then
                        TmpStr(1) = LAN().ResString(12, ILang.ResStringType.RSCommon, Nothing)
                    Else
                        ReDim Preserve TmpStr(UBound(TmpStr, 1) - 1)
                        MoreReceivers = True
                    End If
                End If
            Next

            tmpErrorStr = tmpErrorStr & "j"
            ShrinkIt = Join(TmpStr, ";")
            ' Dropped receivers show as a trailing "etc", for example "jan;etc". Otherwise a
            ' trailing ";" left by the joining is removed.
            If MoreReceivers Then
                If Not ShrinkIt.EndsWith(";") Then
                    ShrinkIt = ShrinkIt & ";"
                End If
                ShrinkIt = ShrinkIt & "etc"
            Else
                If ShrinkIt.EndsWith(";") Then
                    ShrinkIt = ShrinkIt.Substring(0, ShrinkIt.Length - 1)
                End If
            End If
        Catch ex As Exception
            LogError(ex.Message, "(" & tmpErrorStr & ")")
            If Receivers Is Nothing Then
                Return Sender
            End If
            If Receivers.Count > 0 Then
                Return Receivers(0)
            End If
            Return Sender
        Finally
            LogMethod("ShrinkIt", False)
        End Try
    End Function

    ''' <summary>
    ''' Only runs when REG.CheckZip is set; otherwise it returns False, and a mail without an RDO
    ''' object also gives False. Errors, such as an attachment index out of range, are logged and
    ''' give False.
    ''' </summary>
    Public Function IsZipFile(ByVal EMail As M2F_Mail, ByVal AttNumber As Integer) As Boolean
        Dim ZipHeader0 As String = ""   ' Rar heeft volgens Google "Rar?"  
        Dim ZipHeader As String = "PK" & Chr(5) & Chr(6)
        Dim Attach As RDOAttachment, AttStr As String
        Try
            If REG.CheckZip Then
                If EMail.oRDOMail Is Nothing Then
                    Return False
                End If
                ' AttNumber is zero-based; one is added for the 1-based Attachments.Item index.
                Attach = EMail.oRDOMail.Attachments.Item(AttNumber + 1)
                AttStr = Attach.AsText
                If AttStr.Length < ZipHeader0.Length Then
                    Return False
                End If
                If Not (AttStr.StartsWith(ZipHeader0)) Then
                    Return False
                End If
                ' The marker is searched anywhere in the attachment text, not only at its start.
                IsZipFile = AttStr.Contains(ZipHeader)
            Else
                IsZipFile = False
            End If
        Catch ex As Exception
            LogError(ex.Message, "IsZipFile")
            IsZipFile = False
        End Try
    End Function

    ''' <summary>
    ''' REG.RecoveryList holds entries separated by RecSeparator1, each being the old name,
    ''' RecSeparator2 and the new name. Empty arguments are ignored. The list is written back only
    ''' when an entry is added or its new name changes.
    ''' </summary>
    Public Sub Add2RecoveryList(ByRef OldFilename As String, ByRef NewFilename As String)
        If OldFilename Like "" Or NewFilename Like "" Then
            Exit Sub
        End If
        ' Errors after this point are caught at errhand and only logged.
        On Error GoTo errhand:
        Dim oldRecList As String
        If REG.RecoveryList Like "" Then
            REG.RecoveryList = OldFilename & RecSeparator2 & NewFilename
        Else
            Dim RecListItems As Object, I As Short, SplittedArray As Object, InList As Boolean = False, IsModified As Boolean = False
            oldRecList = ""
            RecListItems = Split(REG.RecoveryList, RecSeparator1)
            For I = LBound(RecListItems) To UBound(RecListItems)
                SplittedArray = Split(RecListItems(I), RecSeparator2)
                ' Like uses OldFilename as a pattern, so wildcard characters in it match more than
                ' one stored old name. Only the first matching entry is handled, because of Exit
                ' For.
                If SplittedArray(LBound(SplittedArray)) Like OldFilename Then
                    IsModified = True
                    ' A matching entry that already has the same new name sets IsModified but not
                    ' InList, so the sub exits without rewriting the registry.
                    If Not SplittedArray(UBound(SplittedArray)) Like NewFilename Then
                        RecListItems(I) = OldFilename & RecSeparator2 & NewFilename
                        InList = True
                        Exit For
                    End If
                End If
            Next
            ' An old name not yet in the list is appended as a new entry at the end.
            If Not IsModified Then
                ReDim Preserve RecListItems(UBound(RecListItems) + 1)
                RecListItems(UBound(RecListItems)) = OldFilename & RecSeparator2 & NewFilename
                InList = True
            End If
            If Not InList Then Exit Sub

            For I = LBound(RecListItems) To UBound(RecListItems)
                oldRecList = oldRecList & RecListItems(I) & RecSeparator1
            Next
            ' Every entry was followed by RecSeparator1, so the final separator is removed before
            ' storing.
            oldRecList = Left(oldRecList, Len(oldRecList) - Len(RecSeparator1))
            REG.RecoveryList = oldRecList
        End If
        Exit Sub
errhand:
        LogError(Err.Description, Err.Number)
    End Sub

End Module
