' Provides the file, folder and path helpers used when mail is saved to disk: attribute and
' read-only handling, path length limits, drive checks, folder creation and derivation of a
' project folder and subject name from a path. Module fields are shared with the rest of the
' program and cache results: the UNC length table is filled once by DrvUncLen and the first fixed
' drive once by FirstFixedDrive. Folder creation runs as a chain: isPath checks the drives,
' EvaluatePathNET splits a path into its deepest existing folder and the missing remainder, and
' MakeDirectory then creates each missing level. Settings come from LanReg.REG(), and the run-mode
' flags pManyToFileRunning, pLegacyRunning and pContinueManyToFile decide whether problems are
' shown in dialogs or only logged.
Imports System.IO
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

'****************************************************************************************************
'*  Methods and procedures for filesystem operations (GetJetAttr, GetAttr, CheckLength, ...
'*  
'*  This module is part of the generic library and can be used for other projects without changes
'****************************************************************************************************
''' <summary>
''' Some lookups cache their first result in module-level fields: the UNC length table and the first
''' fixed drive. Until those fields are reset, later calls reuse the cached values.
''' </summary>
Friend Module FileSystemManipulation

#Region "QuickStart"
    '#######################################
    '##   QuickStart filesystem methods   ##
    '#######################################

    Public Function UNCLen(Path As String) As Integer
        ' Gives the length a path would have once its drive root is replaced by the length stored
        ' for that drive, so a mapped drive is measured as if written as its network path.
        Dim tLen As Integer

        tLen = Len(Path)

        ' Paths shorter than three characters and paths that already start with "\\" are measured
        ' as they are. For any other path, the three-character root counts as the drive's table
        ' value. Example: "D:\Mail\a.msg" is 13 long, so if the D entry holds 20 the result is 20
        ' + 13 - 3 = 30.
        If tLen < 3 Then
            UNCLen = tLen
        ElseIf StrComp(Left(Path, 2), "\\", vbBinaryCompare) = 0 Then
            UNCLen = tLen
        Else
            UNCLen = DrvUncLen(Left(Path, 3)) + tLen - 3
        End If
    End Function

    ''' <summary>
    ''' Looks up the stored length for a drive root such as "D:\". The table is read from settings
    ''' only on the first call, and later calls reuse it until pUncPathLengthsRead is cleared.
    ''' </summary>
    Public Function DrvUncLen(ByRef DriveLetter As String) As Integer
        Dim UncPaths() As String
        Dim tDrive As Integer
        Dim tLen As Integer

        tLen = Len(DriveLetter)

        ' Any input that is not exactly three characters long skips the table and returns its own
        ' length.
        If tLen <> 3 Then
            DrvUncLen = tLen
            Exit Function
        End If

        ' The UNCPathLengths setting is split at ";" into at most 26 entries, one per letter. The
        ' first two characters of each entry are dropped and the rest is kept. The setting must
        ' supply all 26 entries, each at least two characters long, or the indexing and Right
        ' calls raise.
        If pUncPathLengthsRead = False Then
            UncPaths = Split(LanReg.REG().UNCPathLengths, ";", 26)
            For tDrive = 0 To 25
                pUncPathLengths(tDrive) = Right(UncPaths(tDrive), Len(UncPaths(tDrive)) - 2)
            Next tDrive
            pUncPathLengthsRead = True
        End If
        ' Asc Mod 32 maps a letter to 1..26 whatever its case ("C" is 67 and "c" is 99, and both
        ' give 3), so the entry at index 2 is used for drive C.
        DrvUncLen = pUncPathLengths((Asc(Left(DriveLetter, 1)) Mod 32) - 1)
    End Function

    '#####################################################################################
    '##   Removes Attribute from any set of FileAttributes, whether set or not         ##
    '#####################################################################################
    Friend Function RemoveAttribute(ByVal attributes As FileAttributes, ByVal attributesToRemove As FileAttributes) As FileAttributes
        ' And Not clears only the given bits and leaves the others. Example: ReadOnly|Archive (1 +
        ' 32 = 33) minus ReadOnly gives 32. Removing a bit that is not set changes nothing.
        Return attributes And Not attributesToRemove
    End Function

    '#####################################################################################
    '##   Sets Attribute in any set of FileAttributes, whether set or not         ##
    '#####################################################################################
    Friend Function SetAttribute(ByVal attributes As FileAttributes, ByVal attributesToSet As FileAttributes) As FileAttributes
        ' Or adds the bits. If they are already set, the value stays the same.
        Return attributes Or attributesToSet
    End Function

    ''' <summary>
    ''' Reports whether any drive on the system has the same first letter as the path, compared
    ''' without regard to case. Only the first character is used, so "e:\x" matches drive "E:\",
    ''' while a UNC path starting with "\" matches no drive.
    ''' </summary>
    Public Function DriveExists(ByVal Path As String) As Boolean
        Try
            Dim myDrives As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives
            Dim DriveLetter As String
            DriveLetter = Path


            ' In Visual Basic a Nothing string compares equal to "", so a Nothing path also
            ' returns False here instead of failing at Substring.
            Select Case DriveLetter
                Case ""
                    Return False
                Case Else

                    If DriveLetter.Length > 1 Then
                        DriveLetter = DriveLetter.Substring(0, 1)
                    End If

                    For Each specificDrive As System.IO.DriveInfo In myDrives
                        If DriveLetter.ToLower = specificDrive.Name.Substring(0, 1).ToLower Then
                            Return True
                        End If
                    Next
                    Return False
            End Select

        Catch ex As Exception
            ' Any failure while listing drives is logged and treated as the drive not existing.
            Logger.ErrorR("DriveExists: " & ex.Message, ex.HResult)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the root of the first fixed drive in the order GetDrives lists them, for example
    ''' "C:\", including its trailing separator. The result is cached in pFirstFixedDrive, so the
    ''' drives are listed only once per run.
    ''' </summary>
    Friend Function FirstFixedDrive() As String
        Dim DriveCol As System.IO.DriveInfo()
        Dim TargetDrive As String = "C:\" 'In the unlikely event that this location is a file, it will hopefully raise through to the Error function
        Try
            If pFirstFixedDrive <> "" Then
                FirstFixedDrive = pFirstFixedDrive
            Else
                ' If no fixed drive is listed, TargetDrive keeps its "C:\" default, and that value
                ' is cached as well.
                DriveCol = System.IO.DriveInfo.GetDrives

                For Each dInfo As System.IO.DriveInfo In DriveCol
                    If dInfo.DriveType = IO.DriveType.Fixed Then
                        TargetDrive = dInfo.Name
                        Exit For
                    End If
                Next
                pFirstFixedDrive = TargetDrive
                LogValue("FirstFixedDrive", pFirstFixedDrive)
                FirstFixedDrive = pFirstFixedDrive
            End If
        Catch ex As System.Exception
            LogError(ex.Message, "FirstFixedDrive")
            ' An exception returns whatever TargetDrive holds at that moment without caching it,
            ' so the next call lists the drives again.
            FirstFixedDrive = TargetDrive
        End Try
    End Function

    '#####################################################################################
    '##   Checks if  image is read only
    '#####################################################################################
    Public Function isReadOnly(ByRef fName As String) As Boolean
        Try
            ' Tests the ReadOnly bit of the Visual Basic attribute value. A missing file or any
            ' other error is logged and reported as not read-only, and ClearReadOnlyNew and
            ' SetReadOnlyNew rely on that result.
            isReadOnly = (GetAttr(fName) And FileAttribute.ReadOnly) = FileAttribute.ReadOnly
        Catch ex As System.Exception
            LogError(ex.Message, "isReadOnly (" & fName & ")")
            isReadOnly = False
        End Try
    End Function

    '#####################################################################################
    '##   Clears attribut 'image is read only
    '#####################################################################################
    Public Function ClearReadOnly(ByRef FullName As String) As Boolean
        On Error GoTo ErrorHandler
        ' A missing file leaves the function at its default False without raising an error.
        If Not (System.IO.File.Exists(FullName)) Then Exit Function
        If (GetAttr(FullName) And FileAttribute.ReadOnly) = FileAttribute.ReadOnly Then
            ' Subtracting the ReadOnly value clears just that bit only because the If above has
            ' confirmed it is set. Without that test the subtraction would alter other attribute
            ' bits.
            SetAttr(FullName, GetAttr(FullName) - FileAttribute.ReadOnly)
        End If
        ' The error handler returns False for any failure in reading or writing the attributes.
        ClearReadOnly = True
        Exit Function
ErrorHandler:                          ' Afhandeling van eventuele fouten. 
        ClearReadOnly = False
    End Function


    '#####################################################################################
    '##   Set READ_ONLY inside the save procedure  (not STANDARD!)
    '#####################################################################################
    Public Function SetReadOnlyFSO(ByVal FullName As String) As Boolean
        ' Sets the read-only flag through FileInfo. A missing file returns False, and a file that
        ' is already read-only returns True without being written.
        Dim [oF] As System.IO.FileInfo = Nothing
        Try
            If Not (System.IO.File.Exists(FullName)) Then
                SetReadOnlyFSO = False
                Exit Function
            End If

            [oF] = New System.IO.FileInfo(FullName)


            If Not [oF].IsReadOnly Then
                [oF].IsReadOnly = True
            End If

            SetReadOnlyFSO = True

        Catch ex As System.Exception
            LogError(ex.Message, "SetReadOnlyFSO")
            SetReadOnlyFSO = False

        Finally
            [oF] = Nothing
        End Try
    End Function
    '#####################################################################################
    '##   Removes READ_ONLY inside the save procedure  (not STANDARD!)
    '#####################################################################################
    Public Function ClearReadOnlyFSO(ByVal FullName As String) As Boolean
        ' Mirror of SetReadOnlyFSO. A missing file returns False, and a file that is already
        ' writable returns True without being written.
        Dim [oF] As System.IO.FileInfo = Nothing
        Try
            If Not (System.IO.File.Exists(FullName)) Then
                ClearReadOnlyFSO = False
                Exit Function
            End If

            [oF] = New System.IO.FileInfo(FullName)

            If [oF].IsReadOnly Then
                [oF].IsReadOnly = False
            End If

            ClearReadOnlyFSO = True

        Catch ex As System.Exception
            LogError(ex.Message, "ClearReadOnlyFSO")
            ClearReadOnlyFSO = False

        Finally
            [oF] = Nothing
        End Try
    End Function

    '#####################################################################################
    '##   Clears READONLY inside the save procedure
    '#####################################################################################
    Public Function ClearReadOnlyNew(ByVal FullName As String) As Boolean 'Avoids errors further down
        Try

            ' Because isReadOnly returns False on any error, a missing or unreadable path returns
            ' True here without the file being touched.
            If Not isReadOnly(FullName) Then
                Return True
            End If


            ' The current attributes are read back so that only ReadOnly is cleared, keeping flags
            ' such as Hidden or Archive.
            Dim attributes As FileAttributes = File.GetAttributes(FullName)

            attributes = RemoveAttribute(attributes, FileAttributes.ReadOnly)

            File.SetAttributes(FullName, attributes)

            Return True

        Catch ex As System.Exception
            LogError(ex.Message, "ClearReadOnlyNew")
            Return False
        End Try
    End Function

    Public Function SetReadOnlyNew(ByVal FullName As String, Optional ByVal CheckROFirst As Boolean = True) As Boolean 'Just checks if it's okay
        Dim attributes As FileAttributes

        Try
            ' The attributes are read before the read-only check, so a missing file raises here
            ' and returns False. ClearReadOnlyNew instead returns True for a missing file.
            attributes = File.GetAttributes(FullName)
            ' With CheckROFirst set to False the isReadOnly call is skipped and the attributes are
            ' always written, even when ReadOnly is already set.
            If CheckROFirst Then
                If isReadOnly(FullName) Then      'Already read-only, nothing to do
                    Return True
                End If
            End If

            attributes = SetAttribute(attributes, FileAttributes.ReadOnly)

            File.SetAttributes(FullName, attributes)
            Return True
        Catch ex As System.Exception
            LogError(ex.Message, "SetReadOnlyNew")
            Return False
        End Try
    End Function

    '#####################################################################################
    '##   Returns the file's attibutes
    '#####################################################################################
    Public Function BestandsAttributen(ByRef Bestandsnaam As String) As Integer
        Dim tFileInfo As FileInfo
        Dim tError As String
        ' Returns the FileAttributes bits as an Integer. Both a missing file and a read error give
        ' 0, so callers cannot tell these two cases apart.
        If Not (System.IO.File.Exists(Bestandsnaam)) Then
            BestandsAttributen = 0
            Exit Function
        End If

        Try
            tFileInfo = New FileInfo(Bestandsnaam)
            BestandsAttributen = tFileInfo.Attributes

        Catch ex As System.Exception
            tError = ex.Message
            Logger.ErrorR("BestandsAttributen: " & tError, ex.HResult)
            BestandsAttributen = 0

        Finally
        End Try
    End Function
    '#####################################################################################
    '##   Gets the file's length
    '#####################################################################################
    Public Function BestandsGrootte(ByRef Bestandsnaam As String) As Long
        Dim tFileInfo As FileInfo
        Dim tError As String
        ' Returns 0 for a missing file, for a read error and for a file that really is empty.
        If Not (System.IO.File.Exists(Bestandsnaam)) Then
            BestandsGrootte = 0
            Exit Function
        End If

        Try
            tFileInfo = New FileInfo(Bestandsnaam)
            BestandsGrootte = tFileInfo.Length

        Catch ex As System.Exception
            tError = ex.Message
            Logger.ErrorR("BestandsGrootte: " & tError, ex.HResult)
            BestandsGrootte = 0

        Finally
        End Try
    End Function

    ''' <summary>
    ''' Replaces the file's whole attribute set with Attributen instead of merging. Build the value
    ''' with SetAttribute or RemoveAttribute first to keep the existing flags. A missing file
    ''' returns False.
    ''' </summary>
    Public Function ZetBestandsAttributen(ByRef Bestandsnaam As String, ByVal Attributen As FileAttributes) As Boolean
        Dim tFileInfo As FileInfo
        If Not (System.IO.File.Exists(Bestandsnaam)) Then
            ZetBestandsAttributen = False
            Exit Function
        End If

        Try
            tFileInfo = New FileInfo(Bestandsnaam)
            tFileInfo.Attributes = Attributen
            ZetBestandsAttributen = True

        Catch ex As System.Exception
            LogError(ex.Message, "ZetBestandsAttributen")
            ZetBestandsAttributen = False

        Finally
        End Try
    End Function

    '#####################################################################################
    '#   Checks if a path or a filename is valid or if the path fits within the 
    '#   operating system limits
    '#   Se also:  CheckPathLen
    '#####################################################################################
    Public Function CheckLength(ByRef FullName As String, Optional ByRef msg As Boolean = False) As Boolean
        ' The limit is applied to the full name as given: 240 characters passes, 241 fails. The
        ' Split turns the text into a two-item array, a line break and the name, which is passed
        ' as the arguments for resource string 36. The dialog is shown only when msg is set.
        If Len(FullName) > 240 Then
            If msg Then
                MsgBox(LanReg.LAN().ResString(36, ILang.ResStringType.RSMsgBoxes, Split(vbCrLf & "%&^" & FullName, "%&^")), MsgBoxStyle.Exclamation, "MailToFile")
            End If
            Return False
        Else
            Return True
        End If
    End Function

    '#####################################################################################
    '##   Verifies if the length of a complete file path is within regular boundaries
    '##   Se also:  CheckLength(ByRef FullName As String, Optional ByRef msg As Boolean = False) As Boolean
    '#####################################################################################
    Public Function CheckPathLen(ByRef InputPath As String, Optional ByVal Proposed As Boolean = False, Optional ByRef Abort As Boolean = False) As Boolean
        Dim tMessage As String
        Try
            LogMethod("CheckPathLen", True)
            Dim tResult As Boolean = False
            Dim tPath As String
            tPath = InputPath
            tMessage = ""

            ' With the automatic subfolder option on, the incoming-mail subfolder is appended
            ' before measuring, so the length checked is that of the final save folder. A
            ' 190-character input with a 10-character subfolder is therefore rejected even though
            ' the input alone would pass.
            If LanReg.REG().AutoEndSubdirUse Then
                tPath = M2FLib.GoodPath(tPath, True, "\") & LanReg.REG().SubForPathIn
            End If

            LogValue("x0223", tPath)
            LogValue("Len(x0223)", Len(tPath))
            ' This limit of 195 characters is stricter than the 240 in CheckLength and applies to
            ' the path after the subfolder is added.
            If Len(tPath) > 195 Then ' Path to long
                ' This condition reduces to pManyToFileRunning Or Not ContinueLegacy. With ContinueLegacy set
                ' and pManyToFileRunning clear, an over-long path is rejected without any message.
                If pManyToFileRunning Or (Not pManyToFileRunning And Not LanReg.REG().ContinueLegacy) Then
                    If pManyToFileRunning Then       'Silent save
                        LogMessage("MSGBOX (veel2file): 'Naam te lang'", CLogger.LogCommandType.StandardLog_Command)
                        ' In batch mode the message is prepared first, so the log entry, the batch
                        ' log and the optional dialog all refer to the same path. -131 is the
                        ' error code passed to LogError.
                        tMessage = LanReg.LAN().ResString(36, ILang.ResStringType.RSMsgBoxes, Split(vbCrLf & "%&^" & vbCrLf & LTrim(tPath), "%&^"))
                        LogError("Folder name too long: " & tPath, -131) 'This name is too long to use as a folder name.
                        AddToManyToFileLog("Folder name too long: " & tPath)
                        ' In silent mode the problem is always logged. The dialog is skipped only
                        ' when pContinueManyToFile is set.
                        If Not pContinueManyToFile Then
                            MsgBox(tMessage, MsgBoxStyle.Exclamation, "MailToFile")
                            LogMessage("Gebruikersmelding: " & tMessage, CLogger.LogCommandType.StandardLog_Command)
                        End If
                    Else


                        ' Proposed only selects the wording, resource string 86 or 87. In legacy
                        ' mode both branches ask the same Yes/No question instead, and only while
                        ' x0756 is set.
                        If Proposed Then
                            LogMessage("MSGBOX '" & LanReg.LAN().ResString(86, ILang.ResStringType.RSMsgBoxes, Nothing) & "'", CLogger.LogCommandType.StandardLog_Command)
                            If pLegacyRunning Then
                                If x0756 Then
                                    tMessage = LanReg.LAN().ResString(36, ILang.ResStringType.RSMsgBoxes, Split(vbCrLf & "%&^" & vbCrLf & GetShortenedPath(tPath, 4), "%&^")) & vbCrLf & vbCrLf & LanReg.LAN().ResString(50, ILang.ResStringType.RSConstants, Nothing)
                                    LogValue("x0345", tMessage)
                                    Select Case MsgBox(tMessage, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "MailToFile")
                                        Case MsgBoxResult.No
                                            ' Answering No sets the ByRef Abort, which is the only
                                            ' way the caller learns that the user wants to stop.
                                            ' Answering Yes clears x0756, so later over-long paths
                                            ' in the same run are not asked about again.
                                            Abort = True
                                        Case MsgBoxResult.Yes
                                            x0756 = False
                                    End Select
                                End If
                            Else
                                MsgBox(LanReg.LAN().ResString(86, ILang.ResStringType.RSMsgBoxes, Nothing) & vbCrLf & vbCrLf & tPath, MsgBoxStyle.Exclamation, "MailToFile")
                            End If
                        Else
                            LogMessage("MSGBOX '" & LanReg.LAN().ResString(87, ILang.ResStringType.RSMsgBoxes, Nothing) & "'", CLogger.LogCommandType.StandardLog_Command)
                            If pLegacyRunning Then
                                If x0756 Then
                                    tMessage = LanReg.LAN().ResString(36, ILang.ResStringType.RSMsgBoxes, Split(vbCrLf & "%&^" & vbCrLf & GetShortenedPath(tPath, 4), "%&^")) & vbCrLf & vbCrLf & LanReg.LAN().ResString(50, ILang.ResStringType.RSConstants, Nothing)
                                    LogValue("x0345", tMessage)
                                    Select Case MsgBox(tMessage, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "MailToFile")
                                        Case MsgBoxResult.No
                                            Abort = True
                                        Case MsgBoxResult.Yes
                                            x0756 = False
                                    End Select
                                End If
                            Else
                                MsgBox(LanReg.LAN().ResString(87, ILang.ResStringType.RSMsgBoxes, Nothing) & vbCrLf & vbCrLf & tPath, MsgBoxStyle.Exclamation, "MailToFile")
                            End If
                        End If
                    End If
                End If
                ' An over-long path returns False whatever the user answered in the dialog.
                ' Callers must check Abort separately to decide whether to continue.
                CheckPathLen = False
                tResult = False
            ElseIf Len(tPath) = 0 Then
                CheckPathLen = False
                tResult = False
            Else
                CheckPathLen = True             'Return value
                tResult = True
            End If
            LogValue("CheckPathLen", tResult)
            CheckPathLen = tResult
            Exit Function


        Catch ex As Exception
            ' Any exception is logged and returns False. The Finally block logs the method exit on
            ' every path, including the Exit Function above.
            LogError(ex.Message, "")
            CheckPathLen = False
        Finally
            LogMethod("CheckPathLen", False)
        End Try
    End Function

    '#####################################################################################
    '##   Checks if the path exists or ask if it must be made
    '#####################################################################################
    Public Function isPath(ByRef myPath As String, Optional ByRef askQuestion As Boolean = True, Optional ByRef QuestionAnswer As Boolean = True, Optional ByRef OnlyOneMsg As Boolean = False) As Boolean

        'True if pad bestaat
        'False if pad niet bestaat (ook als user hem niettermaakt)
        'Parameter askQuestion = True   (Do you want it? Question mark on dialoogbox) 


        Dim tStep As String
        Dim EnteredPath As String
        Dim NonExistingDir As String
        Dim ExistingDir As String

        tStep = "a"

        Try
            LogMethod("isPath", True)
            EnteredPath = ""
            NonExistingDir = ""
            ExistingDir = ""


            ' A folder that already exists returns True straight away, with no drive check and no
            ' dialog.
            If FileDirLib.isFolder(myPath) Then Return True
            tStep = tStep & "b"

            ' For a UNC path, the base of its network share is used for the drive check and the
            ' message.
            If myPath.StartsWith("\\") Then
                EnteredPath = LocalNetwork.GetNetworkShareBase(myPath)
            Else
                EnteredPath = myPath
            End If

            LogValue("EnteredPath", EnteredPath)
            LogValue("askQuestion", askQuestion.ToString)

            ' Web paths starting with "https", in any case, are accepted without any file-system
            ' check.
            If EnteredPath.ToLower.StartsWith("https") Then
                Return True
            End If

            Dim DriveList As List(Of String) = LocalNetwork.DriveList(EnteredPath, "", "", "", "")
            ' If a drive or share in the path is not available, the result is False. The message
            ' appears only when askQuestion is set.
            If Not LocalNetwork.CheckDrives(DriveList) Then
                tStep = tStep & "c"
                If askQuestion Then
                    MsgBox(LanReg.LAN().ResString(17, ILang.ResStringType.RSMsgBoxes, EnteredPath), MsgBoxStyle.Information, LanReg.LAN().ResString(18, ILang.ResStringType.RSMsgBoxes, Nothing))
                End If
                Return False
            End If


            If askQuestion Then
                tStep = tStep & "d"

                ' EvaluatePathNET fills ExistingDir with the deepest existing folder and
                ' NonExistingDir with the missing remainder. Only when it succeeds is the user
                ' asked, and resource string 19 receives five arguments: missing part, line break,
                ' existing part, line break, missing part.
                If EvaluatePathNET(myPath, ExistingDir, NonExistingDir) Then
                    tStep = tStep & "e"
                    If MsgBox(LanReg.LAN().ResString(19, ILang.ResStringType.RSMsgBoxes, Split(NonExistingDir & "%&^" & vbCrLf & "%&^" & ExistingDir & "%&^" & vbCrLf & "%&^" & NonExistingDir, "%&^")), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        tStep = tStep & "f"
                        MakeDirectory(myPath, ExistingDir, NonExistingDir)
                    End If
                End If
            Else
                tStep = tStep & "g"
                ' Without the dialog, QuestionAnswer acts as the pre-given answer. ExistingDir and
                ' NonExistingDir are still empty here, so MakeDirectory takes its single
                ' CreateDirectory branch, and OnlyOneMsg has no effect there.
                If QuestionAnswer Then
                    tStep = tStep & "h"
                    MakeDirectory(myPath, ExistingDir, NonExistingDir, True, OnlyOneMsg)
                End If
            End If
            tStep = tStep & "i"
            ' The result is whether the folder exists now, so a declined or failed creation gives
            ' False.
            Return FileDirLib.isFolder(myPath)

        Catch ex As System.Exception
            MsgBox(LanReg.LAN().ResString(14, ILang.ResStringType.RSErrors, Split(vbCrLf & "%&^" & myPath, "%&^")), MsgBoxStyle.Critical)
            LogError(ex.Message, "")
            ' After an error the dialog is shown, but the result still reflects whether the folder
            ' exists at that moment.
            Return FileDirLib.isFolder(myPath)

        Finally
            ' tStep collects one letter per branch taken, for example "abdefi" for a question that
            ' was confirmed, so the exit log shows the route through the method.
            LogMethod("isPath (" & tStep & ") Then", False)

        End Try

    End Function


    Public Function MakeDirectory(ByVal InputOpslagDir As String, Optional ByVal ExistingDir As String = "", Optional ByVal NonExistingDir As String = "", Optional ShowMsg As Boolean = True, Optional OnlyOneMsg As Boolean = False) As Boolean
        Dim tPath As String
        Dim tError As String
        Dim tParts() As String
        Dim tMsgShown As Boolean
        Dim tIndex As Integer
        Dim tStep As String

        tStep = "a"

        ' Character filtering applies only to InputOpslagDir. ExistingDir and NonExistingDir are
        ' used as given, apart from the double quotes removed below.
        Dim OpslagDir As String = PublicValues.ApplyAllowedChars(InputOpslagDir)
        Try

            LogMethod("MakeDirectory", True)

            Dim DriveList As List(Of String) = LocalNetwork.DriveList(OpslagDir, "", "", "", "")
            ' If a drive or share is not available, the result is False with no message.
            If Not LocalNetwork.CheckDrives(DriveList) Then
                Return False
            End If

            tStep = tStep & "b"

            ' When no split path is supplied, CreateDirectory builds every missing level in one
            ' call. Any failure gives False, with a dialog only when ShowMsg is set.
            If ExistingDir = "" And NonExistingDir = "" Then
                Try
                    tStep = tStep & "c"
                    If Not System.IO.Directory.Exists(OpslagDir) Then System.IO.Directory.CreateDirectory(OpslagDir)
                    Return True

                Catch ex As System.Exception
                    tStep = tStep & "d"
                    If ShowMsg Then
                        MsgBox(LanReg.LAN().ResString(14, ILang.ResStringType.RSErrors, Split(vbCrLf & "%&^" & OpslagDir, "%&^")), MsgBoxStyle.Critical, ex.Message)

                    End If
                    LogError(ex.Message, "")
                    MakeDirectory = False
                    Exit Function
                End Try
            End If
            tStep = tStep & "e"

            ' In split mode the path is rebuilt from ExistingDir, and each non-empty segment of
            ' NonExistingDir is created in turn. For ExistingDir "D:\Mail" and NonExistingDir
            ' "Projects\Alpha", the folder Projects is created first and then Alpha inside it.
            ' Empty segments from doubled or trailing separators are skipped.
            tPath = M2FLib.GoodPath(ExistingDir, True, "\")
            tParts = NonExistingDir.Split("\"c)
            tMsgShown = False
            For tIndex = LBound(tParts) To UBound(tParts)
                If Not tParts(tIndex) = "" Then
                    tStep = tStep & "f"
                    tPath = tPath & M2FLib.GoodPath(tParts(tIndex), True, "\").Replace("""", "")
                    Try
                        If Not System.IO.Directory.Exists(tPath) Then System.IO.Directory.CreateDirectory(tPath)
                    Catch ex As System.Exception
                        tStep = tStep & "g"
                        tError = ex.Message
                        ' With ShowMsg set, a dialog appears for the failing level. OnlyOneMsg
                        ' stops at the first failure and returns False. Otherwise the loop
                        ' continues with deeper levels.
                        If ShowMsg Then
                            If tMsgShown = False Then
                                MsgBox(LanReg.LAN().ResString(14, ILang.ResStringType.RSErrors, Split(vbCrLf & "%&^" & OpslagDir, "%&^")), MsgBoxStyle.Critical, tError)
                            End If
                        End If
                        LogError(ex.Message, "")
                        If OnlyOneMsg Then
                            Return False
                        End If
                    End Try
                End If
            Next

            ' Reaching this point returns True, including when some levels failed and OnlyOneMsg
            ' was not set.
            MakeDirectory = True

        Catch ex As System.Exception
            If ShowMsg Then
                tStep = tStep & "h"
                MsgBox(LanReg.LAN().ResString(14, ILang.ResStringType.RSErrors, Split(vbCrLf & "%&^" & OpslagDir, "%&^")), MsgBoxStyle.Critical, ex.Message)
            End If
            LogError(ex.Message, "")
            MakeDirectory = False

        Finally
            LogMethod("MakeDirectory (" & tStep & ")", False)

        End Try
    End Function

#Region "Path manipulation (Extract project directory, Project to Subject name"
    Public Function AddSubDir(ByRef MetaFCOutputPath As String, ByRef InMail As Boolean, ByRef ProjectDir As String) As String
        'This subroutine will add a subdirectory for incoming or for outgoing mail to the project or the the root folder

        Try
            Dim SubFolder As String = ""
            Dim OutputPath As String = ""

            ' In project mode the direction subfolder is added only when the output path equals
            ' ProjectDir, compared without regard to case, ProjectDir is not empty and the
            ' subfolder option is on. InMail chooses the incoming or the outgoing subfolder.
            If LanReg.REG().AutoEndSubProjectdirUse Then
                If StrComp(M2FLib.GoodPath(MetaFCOutputPath, True, "\"), M2FLib.GoodPath(ProjectDir, True, "\"), CompareMethod.Text) = 0 And ProjectDir <> "" Then   'Alleen als Projectdir net zo lang is als OutputPath
                    If LanReg.REG().AutoEndSubdirUse Then
                        If InMail Then
                            SubFolder = LanReg.REG().SubForPathIn
                        Else
                            SubFolder = LanReg.REG().SubForPathOut
                        End If
                    End If
                End If
            Else
                If LanReg.REG().AutoEndSubdirUse Then
                    ' Outside project mode, the subfolder is never added while pLegacyRunning is set.
                    If Not pLegacyRunning Then
                        If InMail Then
                            SubFolder = LanReg.REG().SubForPathIn
                        Else
                            SubFolder = LanReg.REG().SubForPathOut
                        End If
                    End If
                End If
            End If
            'Veldcontrole TRIM
            SubFolder = SubFolder.Trim
            ' A path starting with "https" is treated as a web location. It uses "/" as separator
            ' and no folder is created for it.
            Dim tIsHttpSharePoint As Boolean = MetaFCOutputPath.ToLower.StartsWith("https")

            Dim tPathSeparator As String = IIf(tIsHttpSharePoint, "/", "\")

            ' The subfolder is given no leading separator and exactly one trailing one, so "\In"
            ' becomes "In\". The output path also gets a trailing separator, so the two join
            ' cleanly.
            If SubFolder <> "" Then
                If SubFolder.StartsWith(tPathSeparator) Then
                    SubFolder = SubFolder.Substring(1)
                End If
                If Not SubFolder.EndsWith(tPathSeparator) Then
                    SubFolder = SubFolder & tPathSeparator
                End If
            End If

            If (MetaFCOutputPath.EndsWith(tPathSeparator)) Then
                OutputPath = MetaFCOutputPath
            Else
                OutputPath = MetaFCOutputPath & tPathSeparator
            End If

            If SubFolder <> "" Then
                ' The subfolder is appended only when it does not already occur anywhere in the
                ' output path, compared without regard to case. Calling the method again on its
                ' own result therefore does not add it a second time.
                If InStr(1, OutputPath, SubFolder, vbTextCompare) = 0 Then
                    If Len(OutputPath) > Len(SubFolder) Then
                        If StrComp(tPathSeparator & SubFolder, Right(OutputPath, Len(SubFolder) + 1), vbTextCompare) <> 0 Then
                            OutputPath = OutputPath & SubFolder
                        End If
                    Else
                        OutputPath = OutputPath & SubFolder
                    End If
                End If
            End If

            ' Local and UNC folders are created if missing. A failure here is caught and returns
            ' "", which callers must treat as failure.
            If Not tIsHttpSharePoint AndAlso Not System.IO.Directory.Exists(OutputPath) Then
                System.IO.Directory.CreateDirectory(OutputPath)
            End If
            If Not OutputPath.EndsWith(tPathSeparator) Then
                OutputPath = OutputPath & tPathSeparator
            End If
            AddSubDir = OutputPath

        Catch ex As System.Exception
            LogError(ex.Message, "AddSubDir")
            AddSubDir = ""
        End Try


    End Function

    Public Function ExtractProjectDir(ByVal FullPath As String, Optional ByRef CDBRef As String = "", Optional ByRef CDBName As String = "") As String
        'This function returns the project directory, given the file path and the values in brievenboek.ini.
        'Has been adapted to match the new directory structure
        'Option to read FLEX from [Settings]
        Dim tValue As String
        Dim tPath As String
        Dim tIniFile As String
        Dim tIniPath As String
        Dim tPos As Integer
        Dim tSlashPos As Integer
        Dim tLevel As Integer

        Dim tStep As String = "a"
        Try
            Dim FLEXvoorloopDir As String = ""
            LogMethod("ExtractProjectDir", True)

            LogValue("pFlexCentralDB", pFlexCentralDB.ToString)
            LogValue("pFlexDBConfigFile", pFlexDBConfigFile)

            ' There are three modes. If pFlexCentralDB is set and pFlexDBConfigFile names a file, the ini file is
            ' searched for. If RefRootDir is empty, the FlexDB file is searched for. Otherwise the
            ' path is matched against the RefRootDir list.
            If pFlexCentralDB And pFlexDBConfigFile <> "" Then
                tStep = tStep & "b"
                ' Search starts at the folder given by FullPath. The value found is returned as
                ' the project folder, while CDBRef and CDBName are passed back through the ByRef
                ' parameters.
                tIniPath = M2FLib.GoodPath(FullPath, True, "\")
                ' Climbs one folder per pass until a folder containing the pFlexDBConfigFile file is found.
                ' Running out of separators leaves tIniPath empty, and the function returns an
                ' empty string.
                While tIniPath <> "" AndAlso Not System.IO.File.Exists(tIniPath & pFlexDBConfigFile)
                    tStep = tStep & "c"
                    tPos = InStrRev(M2FLib.GoodPath(tIniPath, False, "\"), "\")
                    If tPos = 0 Then
                        tIniPath = ""
                    Else
                        tIniPath = M2FLib.GoodPath(tIniPath.Substring(0, tPos), True, "\")
                    End If
                End While
                LogValue("Path to brievenboek.ini", tIniPath)
                If tIniPath = "" Then
                    ExtractProjectDir = ""
                    Exit Function
                End If

                tStep = tStep & "d"

                tIniFile = tIniPath & pFlexDBConfigFile
                LogValue("INIFile", tIniFile)

                If System.IO.File.Exists(tIniFile) Then
                    tStep = tStep & "e"
                    ' CDBRef and CDBName are filled from the SETTINGS section. CDBName is
                    ' FlexDBLocation joined with FlexDB, and the function returns FlexDBLocation
                    ' itself instead of a part of FullPath.
                    CDBRef = INIRegistryLib.GetINIFileValue(tIniFile, "SETTINGS", "RefDB", "")
                    CDBName = M2FLib.GoodPath(INIRegistryLib.GetINIFileValue(tIniFile, "SETTINGS", "FlexDBLocation", ""), True, "\") & INIRegistryLib.GetINIFileValue(tIniFile, "SETTINGS", "FlexDB", "")
                    FLEXvoorloopDir = INIRegistryLib.GetINIFileValue(tIniFile, "SETTINGS", "FlexDBLocation", "")
                Else
                    'No brievenboek.ini?
                    tStep = tStep & "f"
                    LogMessage("INIFILE NOT FOUND!", CLogger.LogCommandType.StandardLog_Command)
                End If
                LogValue("Return value (1)", FLEXvoorloopDir)
                ExtractProjectDir = FLEXvoorloopDir
                Exit Function
            Else
                tStep = tStep & "g"
                ' With reference folders switched off, the result is always empty.
                If LanReg.REG().RefDirUse = False Then
                    ExtractProjectDir = ""
                    Exit Function
                End If

                tStep = tStep & "h"
                If LanReg.REG().RefRootDir = "" Then
                    tStep = tStep & "i"
                    tValue = LanReg.REG().FlexDB
                    LogValue("FlexDB", tValue)
                    If tValue = "" Then
                        ExtractProjectDir = ""
                        Exit Function
                    End If

                    tStep = tStep & "j"
                    ' The path is walked upward one folder at a time, looking for the file named
                    ' by the FlexDB setting. For "D:\Proj\Alpha\Mail\" with that file in
                    ' D:\Proj\Alpha, "D:\Proj\Alpha\Mail\" is tested first, then "D:\Proj\Alpha\",
                    ' which matches. Left(tPath, tPos - 1) then returns "D:\Proj\Alpha", without a
                    ' trailing separator.
                    tPath = M2FLib.GoodPath(FullPath, True, "\")
                    tPos = InStrRev(tPath, "\")
                    While tPos > 0
                        tStep = tStep & "k"
                        LogValue("Left(strPath, i) & FlexDB", Left(tPath, tPos) & tValue)

                        If FileFound(Left(tPath, tPos) & tValue, "") Then   'FLEX gevonden!
                            tStep = tStep & "l"
                            ExtractProjectDir = Left(tPath, tPos - 1)
                            LogValue("Return value (2)", ExtractProjectDir)
                            Exit Function
                        End If
                        tPath = Left(tPath, tPos - 1)
                        tPos = InStrRev(tPath, "\")
                    End While
                    tStep = tStep & "m"
                    LogValue("Return value (3)", FLEXvoorloopDir)
                    ' If no folder holds the file, FLEXvoorloopDir is still empty, so the result
                    ' is "".
                    ExtractProjectDir = FLEXvoorloopDir
                    Exit Function
                End If

                tValue = ""

                ' FullPath is passed ByVal, so normalising it here does not change the caller's
                ' string.
                FullPath = M2FLib.GoodPath(FullPath, True, "\")
                LogValue("FullPath", FullPath)
                LogValue("REG.RefRootDir", LanReg.REG().RefRootDir)
                ' Every root in the ";" list is tried, and the loop does not stop at a match. When
                ' several roots match, the last one in the list decides the result.
                For Each RootDir As String In LanReg.REG().RefRootDir.Split(";"c)
                    If RootDir <> "" Then
                        RootDir = M2FLib.GoodPath(RootDir, True, "\")
                        tStep = tStep & "n"
                        LogValue("RootDir", RootDir)
                        If Len(FullPath) > Len(RootDir) Then
                            LogValue("Left(FullPath, Len(RootDir))", Left(FullPath, Len(RootDir)))
                            If StrComp(Left(FullPath, Len(RootDir)), RootDir, vbTextCompare) = 0 Then
                                tStep = tStep & "o"
                                LogMessage("ExtractProjectDir 7", CLogger.LogCommandType.StandardLog_Command)
                                tValue = Mid(FullPath, Len(RootDir) + 1)
                                tSlashPos = 0
                                ' The part after the root is cut at its RefRootSubdirLevel-th
                                ' separator. For root "D:\Projects\" and "D:\Projects\1001
                                ' Alpha\Mail\", level 1 gives "1001 Alpha" and level 2 gives "1001
                                ' Alpha\Mail".
                                For tLevel = 1 To LanReg.REG().RefRootSubdirLevel
                                    tStep = tStep & "p"
                                    tSlashPos = InStr(tSlashPos + 1, tValue, "\")
                                Next
                                tValue = Left(tValue, tSlashPos - 1)
                                LogMessage("ExtractProjectDir 8", CLogger.LogCommandType.StandardLog_Command)
                                ' The leading space matches the form Project2Subject returns when
                                ' DirProject is not set.
                                tValue = " " & Trim(tValue)
                            End If
                        End If
                    End If
                Next
                LogValue("Return value (4)", tValue)
                ExtractProjectDir = tValue
            End If

        Catch ex As System.Exception
            LogError(ex.Message, "")
            ExtractProjectDir = ""

        Finally
            LogMethod("ExtractProjectDir(" & tStep & ")", False)
        End Try
    End Function

    Public Function Project2Subject(ByVal ProjectDir As String, Optional ByVal DirProject As Boolean = False) As String
        'This subroutine will take care of the conversion below and retrun the value for the 'Name'

        Dim tLevel As Integer
        Dim tPos As Short
        Try

            ' A value without any separator is returned unchanged, with no leading space added.
            If InStr(ProjectDir, "\") = 0 Then
                Project2Subject = ProjectDir
                Exit Function
            End If

            ' this will first make the name consistent, before stripping the folder name
            If LanReg.REG().RefRootDir = "" Then
                ' Without a reference root, the last folder name is used. For example,
                ' "D:\Proj\Alpha\" becomes " Alpha".
                If Right(ProjectDir, 1) Like "\" Then
                    ProjectDir = Left(ProjectDir, Len(ProjectDir) - 1)
                End If
                tPos = InStrRev(ProjectDir, "\")
                If tPos > 0 Then ProjectDir = Mid(ProjectDir, tPos + 1)
                ProjectDir = " " & Trim(ProjectDir)

                Project2Subject = ProjectDir
                Exit Function
            End If

            tPos = 0
            ' With a reference root, RefRootSubdirLevel - 1 separators are skipped and the segment
            ' after the last one skipped is taken. If there are too few separators, the result is
            ' "". For level 1 or less the loop does not run, and the segment after the first
            ' separator is used. Example: level 2 and "1001 Alpha\Mail" give "Mail".
            For tLevel = 1 To LanReg.REG().RefRootSubdirLevel - 1
                tPos = InStr(tPos + 1, ProjectDir, "\")
                If tPos = 0 Then
                    Project2Subject = ""
                    Exit Function
                End If
            Next
            If tPos = 0 Then
                tPos = InStr(1, ProjectDir, "\")
            End If
            If tPos = 0 Then
                Project2Subject = ProjectDir
                Exit Function
            End If

            ProjectDir = Mid(ProjectDir, tPos + 1)
            tPos = InStr(1, ProjectDir, "\")
            If tPos > 0 Then ProjectDir = Left(ProjectDir, tPos - 1)
            ' With DirProject set, only the text before the first space is kept, with no leading
            ' space: "1001 Alpha" becomes "1001". Otherwise a single leading space is added.
            If DirProject Then       'Special processing for the files 
                tPos = InStr(ProjectDir, " ")
                If tPos > 0 Then
                    ProjectDir = ProjectDir.Substring(0, tPos - 1).Trim
                End If
            Else
                ProjectDir = " " & ProjectDir.Trim
            End If

            Project2Subject = ProjectDir
        Catch ex As System.Exception
            LogError(ex.Message, "Project2Subject")
            ' On error the method returns ProjectDir as far as it had been shortened at that
            ' point.
            Project2Subject = ProjectDir
        End Try
    End Function

    Friend Function FlexVoorloop() As String
        Try

            ' The Voorloop setting is returned only when pFlexCentralDB is set; otherwise the result is an
            ' empty string.
            If Not pFlexCentralDB Then
                FlexVoorloop = ""
                Exit Function
            End If

            FlexVoorloop = LanReg.REG().Voorloop
        Catch ex As System.Exception
            LogError(ex.Message, "FlexVoorloop")
            FlexVoorloop = ""
        End Try
    End Function
#End Region

    Public Function RenameAFile(ByVal SourceFile As String, ByVal DestinationFile As String) As Boolean
        Try

            Dim NewDestinationFile As String = DestinationFile
            ' The source folder is kept with its trailing separator. A source name without any "\"
            ' gives an empty folder, so both names are resolved against the current directory.
            Dim tPath As String = SourceFile.Substring(0, SourceFile.LastIndexOf("\") + 1)

            ' Any folder in the destination is dropped, so the file is only renamed within its own
            ' folder and never moved elsewhere.
            If NewDestinationFile.Contains("\") Then     'Strip path if included
                NewDestinationFile = NewDestinationFile.Substring(NewDestinationFile.LastIndexOf("\") + 1)
            End If

            ' If a file with the new name already exists, nothing is moved and True is still
            ' returned, so callers cannot tell that the rename was skipped.
            If Not System.IO.File.Exists(tPath & NewDestinationFile) Then       'If no file exists with the new name, move the source file to it
                System.IO.File.Move(SourceFile, tPath & NewDestinationFile)
            End If
            Return True

        Catch ex As System.Exception
            LogError(ex.Message, "RenameAFile")
            Return False

        End Try
    End Function

    Friend Function EvaluatePathNET(ByVal InputPath As String, ByRef ExistingDir As String, ByRef NonExistingDir As String) As Boolean
        Dim tParts() As String
        Dim tPath As String
        Dim tIndex As Integer
        Dim tStep As String


        tStep = "a"

        Try

            LogMethod("EvaluatePathNET", True)
            ' If a drive or share is not available, the result is False and the two ByRef outputs
            ' are left as they were.
            Dim DriveList As List(Of String) = LocalNetwork.DriveList(InputPath, "", "", "", "")
            If Not LocalNetwork.CheckDrives(DriveList) Then Return False

            ExistingDir = InputPath
            tStep = tStep & "b"
            ' A path from the root "/" is split at "/" as well as at "\".
            tParts = ExistingDir.Split(If(ExistingDir.StartsWith("/"), "/\", "\").ToCharArray())
            tStep = tStep & "c"
            ' The first segment plus "\" gives the local root, for example "D:" becomes "D:\".
            tPath = tParts(LBound(tParts)) & "\"
            tStep = tStep & "d"
            ' "\\srv\share\a" splits into "", "", "srv", "share" and "a". The server becomes tPath
            ' "\\srv", and the share "\\srv\share" must exist, or message 99 is shown and the
            ' result is False.
            If InputPath.StartsWith("\\") Then
                If tParts.Length > 3 Then

                    tStep = tStep & "e"

                    tPath = "\\" & tParts(LBound(tParts) + 2)       'Aangepast invoer UNC
                    tStep = tStep & "f"

                    If Not Directory.Exists(tPath & "\" & tParts(LBound(tParts) + 3)) Then
                        tStep = tStep & "g"
                        MsgBox(LanReg.LAN().ResString(99, ILang.ResStringType.RSMsgBoxes, Nothing) & vbCrLf & vbCrLf & tPath & "\" & tParts(LBound(tParts) + 3), MsgBoxStyle.Exclamation, "MailToFile")
                        Return False
                    End If
                End If
            End If
            If Not InputPath.StartsWith("\\") Then
                ' When the local root is missing, the drive list is checked again, and only a
                ' failure there stops the method with message 98. Otherwise the search continues.
                If Not Directory.Exists(tPath) Then

                    tStep = tStep & "h"

                    DriveList = LocalNetwork.DriveList(InputPath, "", "", "", "")
                    If Not LocalNetwork.CheckDrives(DriveList) Then
                        tStep = tStep & "i"
                        MsgBox(LanReg.LAN().ResString(98, ILang.ResStringType.RSMsgBoxes, Nothing) & vbCrLf & vbCrLf & tPath, MsgBoxStyle.Exclamation, "MailToFile")
                        Return False
                    End If
                End If
            End If
            tStep = tStep & "j"
            ' Segments are peeled off from the end: each one is cut, together with its separator,
            ' from ExistingDir and put at the front of NonExistingDir, until ExistingDir exists.
            ' NonExistingDir is prepended to, so callers must pass it empty. For
            ' "D:\Mail\Proj\Alpha" where D:\Mail exists, the result is ExistingDir "D:\Mail" and
            ' NonExistingDir "Proj\Alpha\".
            For tIndex = UBound(tParts) To LBound(tParts) Step -1
                If tParts(tIndex) <> "" Then
                    tStep = tStep & "k"


                    If (ExistingDir.Length - tParts(tIndex).Length - 1) > 0 Then
                        tStep = tStep & "1"
                        ExistingDir = ExistingDir.Substring(0, ((ExistingDir.Length - tParts(tIndex).Length) - 1))
                    Else
                        tStep = tStep & "2"
                        ExistingDir = ""
                    End If
                    NonExistingDir = tParts(tIndex) & "\" & NonExistingDir
                    tStep = tStep & "m"

                    If ExistingDir <> "" Then
                        If System.IO.Directory.Exists(ExistingDir) Then
                            Exit For
                        End If
                    End If

                End If

            Next

            ' When the walk reaches the server segment of a UNC path, NonExistingDir starts with
            ' the server name, and the "\\" prefix is restored so that the remainder stays a valid
            ' UNC path.
            If tPath.StartsWith("\\") Then
                tStep = tStep & "n"
                If NonExistingDir.StartsWith(tPath.Substring(2)) Then
                    tStep = tStep & "o"
                    NonExistingDir = "\\" & NonExistingDir
                End If
            End If
            ' The trailing separator left by the prepending is removed, so "Proj\Alpha\" becomes
            ' "Proj\Alpha" before MakeDirectory appends its segments.
            If NonExistingDir.Length > 0 Then
                tStep = tStep & "p"

                NonExistingDir = M2FLib.GoodPath(NonExistingDir.Substring(0, NonExistingDir.Length - 1), False, "\")

            End If
            tStep = tStep & "q"
            ' True means the split was computed. It does not mean that any folder was missing or
            ' that anything was created.
            Return True


        Catch ex As System.Exception
            LogError(ex.Message, "")
            Return False

        Finally
            LogMethod("EvaluatePathNET (" & tStep & ")", False)
        End Try
    End Function


#End Region

End Module
