' Moves files listed in a registry value from temporary paths to their destinations, then clears
' that value. The value holds entries separated by "|", each written as "source*target". For each
' entry with an existing source, the source is copied to a missing target and then deleted, or
' just deleted when the target already exists; afterwards the companion file with the same base
' name and extension m2fxml is moved the same way. Folders that cannot be created are gathered and
' reported in one message box after the loop. Two small helpers log a mail's folder paths and test
' whether an attachment array has any element.
Imports System.IO
Imports Microsoft.Win32

Partial Module SaveProcedures

    Friend Sub MoveAllFromTempToDestination()
        ' Each step appends a letter or digit, and the Finally block writes the string to the exit
        ' log, showing how far the last entry got. For example, one entry whose target already
        ' exists and whose companion file moves gives "abcc1234de6lnoqs".
        Dim Progress As String = "a"
        Dim aFile As System.IO.FileInfo = Nothing
        Dim bFile As System.IO.FileInfo = Nothing
        Try
            LogMethod("MoveAllFromTempToDestination", True)
            ' An empty value exits here, before the registry is cleared, though the Finally block
            ' still logs the exit.
            Dim TempFiles As String = GetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", Nothing)
            LogValue("TempMsgFiles (registry)", TempFiles)
            If TempFiles = "" Then Exit Sub
            Progress = Progress & "b"
            '--- split into array
            Dim AllFiles() As String = TempFiles.Split("|"c)
            Progress = Progress & "c"
            Dim FilePair() As String
            Dim msg As String = ""
            Dim fromdir As String = ""
            ' Empty entries, such as the one after a trailing "|", are skipped by the check below.
            For i = LBound(AllFiles) To UBound(AllFiles)
                Progress = Progress & "c"
                If Not AllFiles(i) = "" Then
                    Progress = Progress & "1"
                    ' Entries without "*" are skipped without a log line. With more than one "*",
                    ' only the first two parts are used. Containing "*" guarantees that
                    ' FilePair(1) exists.
                    If AllFiles(i).Contains("*") Then

                        FilePair = AllFiles(i).Split("*"c)
                        Progress = Progress & "2"
                        If Not (FilePair(0) = "" Or FilePair(1) = "") Then
                            Progress = Progress & "3"
                            aFile = New FileInfo(FilePair(0))
                            bFile = New FileInfo(FilePair(1))

                            LogValue("FilePair(0)", FilePair(0))
                            LogValue("FilePair(1)", FilePair(1))
                            Progress = Progress & "4"
                            If aFile.Exists Then
                                Progress = Progress & "d"
                                ' Targets longer than 240 characters are passed through
                                ' FixMsgFileLength, and bFile is rebuilt so that the existence
                                ' checks below use the returned path.
                                If FilePair(1).Length > 240 Then
                                    Progress = Progress & "5"
                                    FilePair(1) = FixMsgFileLength(FilePair(1))
                                    bFile = New FileInfo(FilePair(1))
                                End If
                                ' When the target already exists, nothing is copied. The target is
                                ' set to read-only and archive, and the source is deleted.
                                If bFile.Exists Then
                                    Progress = Progress & "e"
                                    Try
                                        Const NewAttr As FileAttributes = FileAttributes.Archive Or FileAttributes.ReadOnly
                                        If (Not bFile.Attributes = FileAttributes.Archive) Or 1 = 1 Then
                                            LogMessage("Changing target file attributes from " & bFile.Attributes.ToString & " to " & NewAttr.ToString, CLogger.LogCommandType.StandardLog_Command)
                                            bFile.Attributes = NewAttr
                                            bFile.Refresh()
                                        End If
                                    Catch ex As Exception
                                        ' A failure to set attributes is only logged and does not
                                        ' stop the source deletion below.
                                        LogError(ex.Message, "Set file attributes of targetfile. Could be hidden!")
                                    End Try
                                    Try
                                        aFile.IsReadOnly = False
                                        Progress = Progress & "6"
                                        aFile.Delete()
                                        aFile.Refresh()
                                    Catch ex As Exception
                                        LogError(ex.Message, "Trying to delete sourcefile")
                                        ' Skipping the rest of the entry leaves the m2fxml file
                                        ' beside the undeleted source.
                                        Continue For 'otherwise move info file
                                    End Try
                                Else
                                    Progress = Progress & "f"
                                    LogValue("FileTo.DirectoryName", bFile.DirectoryName)
                                    LogValue("Directory.Exists(FileTo.DirectoryName)", Directory.Exists(bFile.DirectoryName).ToString)
                                    ' If the target folder cannot be made, it is added to the
                                    ' report. fromdir keeps only the latest source folder, so the
                                    ' message box names a single location.
                                    If Not MakeDirectory(bFile.DirectoryName, "", "", False, False) Then
                                        Progress = Progress & "g"
                                        msg = msg & bFile.DirectoryName & vbCrLf
                                        fromdir = aFile.DirectoryName
                                        Continue For 'otherwise move info file

                                    Else
                                        Try
                                            aFile.IsReadOnly = False
                                            Progress = Progress & "h"
                                            ' The file is copied, not moved, so the source is
                                            ' deleted only after Refresh confirms that the target
                                            ' exists. The target was just found missing, so CopyTo
                                            ' is called without overwrite.
                                            aFile.CopyTo(bFile.FullName)
                                            aFile.Refresh()
                                            bFile.Refresh()
                                            If bFile.Exists Then
                                                Try
                                                    Progress = Progress & "i"
                                                    bFile.IsReadOnly = True
                                                    aFile.Delete()
                                                    aFile.Refresh()
                                                    Progress = Progress & "j"
                                                Catch ex As Exception
                                                    ' A failed delete after a good copy still goes on to
                                                    ' the m2fxml step, leaving both copies of the file
                                                    ' in place.
                                                    LogError(ex.Message, "Source file not deleted but Copy successful")
                                                End Try
                                            Else
                                                Progress = Progress & "k"
                                                LogError("Target file not found, Copy failed", "")
                                                Continue For
                                            End If
                                        Catch ex As Exception
                                            LogError(ex.Message, "Copy error")
                                            Continue For 'otherwise more loss
                                        End Try

                                    End If


                                End If

                                Progress = Progress & "l"
                                '--- Move the XML file
                                FilePair(0) = FilePair(0).Substring(0, FilePair(0).LastIndexOf(".") + 1) & "m2fxml"
                                FilePair(1) = FilePair(1).Substring(0, FilePair(1).LastIndexOf(".") + 1) & "m2fxml"
                                aFile = Nothing
                                bFile = Nothing

                                aFile = New FileInfo(FilePair(0))
                                bFile = New FileInfo(FilePair(1))
                                ' The companion file is moved only when the target has none, so an
                                ' existing target companion is never overwritten.
                                If aFile.Exists AndAlso Not bFile.Exists Then
                                    Progress = Progress & "n"
                                    Try
                                        aFile.MoveTo(bFile.FullName)
                                        aFile.Refresh()
                                        Progress = Progress & "o"
                                    Catch ex As Exception
                                        LogError(ex.Message, "Trying to move " & FilePair(0))
                                        Continue For
                                    End Try
                                End If
                                Try
                                    ' A source companion that is still present, either because the
                                    ' target already had one or because the move left it behind,
                                    ' is deleted here.
                                    If aFile.Exists Then
                                        aFile.Delete()
                                        aFile.Refresh()
                                    End If
                                Catch ex As Exception
                                    Progress = Progress & "p"
                                    LogError(ex.Message, "Trying to delete " & FilePair(0))
                                End Try

                                Progress = Progress & "q"
                            Else
                                Progress = Progress & "r"
                                ' The entry is still dropped when the registry value is cleared
                                ' after the loop.
                                LogMessage("Source file not found: " & aFile.Name, CLogger.LogCommandType.StandardLog_Command)
                            End If
                        End If
                    End If
                End If
            Next
            Progress = Progress & "s"
            ' The value is cleared whatever happened to the individual entries, so skipped pairs
            ' are not retried from this list. An exception that reaches the outer Catch skips this
            ' line and leaves the value as it was.
            SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "TempMsgFiles", "", RegistryValueKind.String)
            If Not msg = "" Then
                Progress = Progress & "t"
                ' The report is shown only after the whole list is processed, so several folder
                ' failures produce one dialog.
                MsgBox("Could not create the following directories and move the emails to these locations:" & vbCrLf & vbCrLf & msg & vbCrLf & "The emails are located in:" & vbCrLf & vbCrLf & fromdir, MsgBoxStyle.Exclamation, "MailToFile")
            End If
            ' Temp data is logged on both the normal and the error path.
            LogTempData()

        Catch ex As Exception
            LogError(ex.Message, "")
            LogTempData()

        Finally
            aFile = Nothing
            bFile = Nothing
            LogMethod("MoveAllFromTempToDestination (" & Progress & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Each path is read in its own Try, so a failure reading the first still lets the second be
    ''' logged, with "&lt;Nothing&gt;" standing in for any value that could not be read.
    ''' </summary>
    Private Sub LogMailInfo(ByVal EMail As M2F_Mail)
        Try
            Dim Temp As String
            Try
                Temp = EMail.SaveSentMessageFolder.FolderPath
            Catch ex As Exception
                Temp = "<Nothing>"
            End Try
            LogValue("Item.SaveSentMessageFolder", Temp)
            Try
                Temp = EMail.R_FolderPath
            Catch ex As Exception
                Temp = "<Nothing>"
            End Try
            LogValue("EMail.Parent.FolderPath", Temp)
        Catch ex As Exception
            LogError(ex.Message, "LogMailInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when reading the lowest element raises an error, as happens for a Nothing or
    ''' zero-length array, or when that element's ToString fails. Otherwise it returns False.
    ''' </summary>
    Private Function IsEmptySaveIOArray(ByRef SaveAsArray() As M2F_Attachment.AttachmentSaveIO) As Boolean
        ' The unstructured handler sends any error in the next line straight to the IsEmpty label.
        On Error GoTo IsEmpty
        Dim temp As String = SaveAsArray(LBound(SaveAsArray)).ToString
        IsEmptySaveIOArray = False
        Exit Function
IsEmpty:
        IsEmptySaveIOArray = True
    End Function

End Module
