'---------------------------------------------------------------------------------------
' Modules    : MsgLib
'
' Purpose    : 
' Comments   : Tool for keeping/updating FileOpen's msg-code
'---------------------------------------------------------------------------------------
Module MsgLib
    ''' <summary>
    ''' One shared reader serves every call, and it keeps the values of the last file it read. Each
    ''' caller must copy the fields right after a read, before anything else reads another file.
    ''' </summary>
    Friend _Props As GetProperties21        ' To get COM-props of Outlook-msgs
    ''' <summary>
    ''' As MeetsCriteria uses them, SignFrom in a file name marks a received item and SignTo marks a
    ''' sent one.
    ''' </summary>
    Friend SignFrom As String
    Friend SignTo As String
    ''' <summary>
    ''' SignOpen + "A" + SignClose in a file name marks an item with attachments.
    ''' </summary>
    Friend SignOpen As String
    Friend SignClose As String
    ''' <summary>
    ''' While set, error message boxes are suppressed. It is cleared whenever a file from another
    ''' directory is read, so the user sees at most one box per directory.
    ''' </summary>
    Private LibErrFlag As Boolean
    Private CurrLibDir As String
    '
    '-----------------------------------------------------------------------------------------------------------
    ' ReadSingleFile
    '   Reads Outlook-msg of FullName
    ' Optional RoamingFile:
    '   If msg with prop-info is elsewhere, copy to/from RoamingFile before update 
    '-----------------------------------------------------------------------------------------------------------
    '
    Friend Function ReadSingleFile(ByVal FullName As String, Optional ByRef RoamingFile As String = "", Optional ByVal OverrideErrFlag As Boolean = False) As MsgFile
        ' Returns Nothing only for an empty or rejected path, or when creating the reader throws.
        ' A file whose properties cannot be read still returns a MsgFile, with FullName left
        ' unset.
        Logger.Log("ReadSingleFile (from file): " + FullName)
        If FullName.ToString = "" Then
            Return Nothing
        Else
            Dim MsgItem As New MsgFile
            FullName = GetDir(FullName, False)          ' force to full-path (to be sure)
            ' A path that still begins with a backslash after GetDir is rejected.
            If FullName.IndexOf("\") = 0 Then
                Return Nothing
            End If
            ' Everything before the last backslash is the directory that the error flag is tracked
            ' against.
            Dim NewLibDir As String = FullName.Substring(0, FullName.LastIndexOf("\"))
            If NewLibDir <> CurrLibDir Then
                LibErrFlag = False
                CurrLibDir = NewLibDir
            End If
            ' Setting the flag here suppresses message boxes for this call and for later calls in
            ' the same directory.
            If OverrideErrFlag Then LibErrFlag = True
            Try
                ' The reader is created lazily. It is created again whenever it reports that it is
                ' not initialized.
                If _Props Is Nothing Then
                    _Props = New GetProperties21
                    Application.DoEvents()
                    If PropReader() Is Nothing Then
                        Logger.Error_("ReadSingleFile", "Props not Initialized! Error=" + _Props.ErrorMessage)
                    End If
                End If
                If Not _Props.Initialized Then
                    _Props = New GetProperties21
                    Application.DoEvents()
                    If PropReader() Is Nothing Then
                        Logger.Error_("ReadSingleFile", "Props not Initialized! Error=" + _Props.ErrorMessage)
                    End If
                    If Not _Props.Initialized AndAlso LibErrFlag Then
                        Logger.Error_("ReadSingleFile", "Props not Initialized!")
                    End If
                End If
            Catch ex As Exception
                ' Whether or not a box is shown, the error is logged and the file is skipped.
                If Not LibErrFlag Then
                    MsgBox(ex.Message + vbCrLf + vbCrLf + FullName, MsgBoxStyle.Critical, My.Resources.ErrorReadingMsg)
                    LibErrFlag = True
                End If
                Logger.Error_("ReadSingleFile (_Props variable; msgbox to user once)", ex.Message + " - File name: " + FullName)
                Return Nothing          ' read file error, return nothing, only once msgbox
            End Try
            '
            Try
                If _Props IsNot Nothing Then
                    Dim RoamTo As String = ""
                    ' When the file itself holds no properties, a temporary copy is read instead.
                    ' RoamingFile is set only if that copy could not be deleted afterwards, so the
                    ' caller knows a leftover file exists.
                    If _Props.ReadProperties(FullName) Then
                        ' msg-props found, fill filerow
                        MsgItem.FullName = FullName
                        MsgItem.Title = _Props.Title
                        MsgItem.Author = _Props.Author
                        MsgItem.Subject = _Props.Subject
                        MsgItem.Comments = _Props.Comments
                        MsgItem.Too = _Props.Too
                        MsgItem.CC = _Props.CC
                        MsgItem.BCC = _Props.BCC
                        MsgItem.From = _Props.From
                        MsgItem.Attachments = _Props.Attachments
                        MsgItem.MailToFile = _Props.MailToFile
                        MsgItem.MailID = _Props.MailID
                        MsgItem.InOut = _Props.InOut
                        MsgItem.Ref = _Props.Ref
                        MsgItem.Body = _Props.Body
                        MsgItem.OutlookVersion = _Props.OutlookVersion
                        MsgItem.WindowsVersion = _Props.WindowsVersion
                        MsgItem.Conversation = _Props.Conversation
                        MsgItem.Location = _Props.Location
                        MsgItem.HTMLBody = _Props.HTMLBody
                    Else
                        ' no props in original file, try reading a copy
                        If ReadFileCopy(FullName, RoamTo) Then
                            MsgItem.FullName = FullName
                            MsgItem.Title = _Props.Title
                            MsgItem.Author = _Props.Author
                            MsgItem.Subject = _Props.Subject
                            MsgItem.Comments = _Props.Comments
                            MsgItem.Too = _Props.Too
                            MsgItem.CC = _Props.CC
                            MsgItem.BCC = _Props.BCC
                            MsgItem.From = _Props.From
                            MsgItem.Attachments = _Props.Attachments
                            MsgItem.MailToFile = _Props.MailToFile
                            MsgItem.MailID = _Props.MailID
                            MsgItem.InOut = _Props.InOut
                            MsgItem.Ref = _Props.Ref
                            MsgItem.Body = _Props.Body
                            MsgItem.OutlookVersion = _Props.OutlookVersion
                            MsgItem.WindowsVersion = _Props.WindowsVersion
                            MsgItem.Conversation = _Props.Conversation
                            MsgItem.Location = _Props.Location
                            MsgItem.HTMLBody = _Props.HTMLBody

                            ' The copy is removed only after its properties have been copied into
                            ' MsgItem.
                            If Not RemoveFileCopy(RoamTo) Then
                                RoamingFile = RoamTo
                            End If
                        Else
                            ' Once an error has been reported for this directory, later files
                            ' without properties are not logged.
                            If Not LibErrFlag Then
                                Logger.Log("Geen custom properties gevonden in: " + FullName + ", Error=" + _Props.ErrorMessage)
                            End If
                        End If
                    End If
                Else
                    Logger.Error_("ReadSingleFile", "_Props Is Nothing")
                End If
            Catch ex As Exception
                If Not LibErrFlag Then
                    MsgBox(ex.Message + vbCrLf + vbCrLf + FullName, MsgBoxStyle.Critical, My.Resources.ErrorReadingMsg)
                    LibErrFlag = True
                End If
                Logger.Error_("ReadSingleFile (msgbox to user once)", ex.Message + " - File name: " + FullName)
                Logger.Error_("ReadSingleFile (Props-error msg)", _Props.ErrorMessage)
            End Try
            Return MsgItem
        End If
    End Function
    '
    '-------------------------------------------------------------------------------------------------------------------------
    ' ReadSingleFile (array-version), copy from row to array-row
    ' it   named:   Prop, array, length: 20
    ' 0:    "FILENAME"  E:\...filename.msg
    ' 1:    "RCVD"  RCVD 20210403    or   SENT 20210403     or ---- 
    ' 2:    "NAME"      Filename part of E:\....\filename.msg
    ' 3:    "TOO"       "To field from Outlook"
    ' 4:    "FROM"      "From field from Outlook"
    ' 5:    "CC"        "cc field from Outlook"
    ' 6:    "BCC"       "bcc field from Outlook"
    ' 7:    "ATTACH"    Subdir of file                                      [A]
    ' 8:    "LASTMODIFIED"      Date modifed, for sort purposes, in numeric form 20110730163311 for 30-7-2011, 16:33:11
    ' 9:    "Subject"           "Email Subject"
    '10:    "Identifier"        Email Identifier, unique and fixed for this particular mail
    ' 11:   "RefMailID"         Suffix for Prefix in ItemArray(0)
    ' 12:   "InOut"             "In" or "Out" or ""
    ' 13:   "REF"               as in comments of received msg > <RefMailID>
    ' 14:   "Body"              contains most recent Body
    ' 15:   "OLVersion"         Outlook version
    ' 16:   "WINVersion"        Windows version where OL was installed
    ' 17:   "Conversation"      some unique id for a collection of emails
    ' 18:   "Location"          Outlook custom field
    ' 19:    HTMLBody           As it is in htmlbody of Outlook
    '-------------------------------------------------------------------------------------------------------------------------
    '
    Friend Function ReadSingleFile(ByVal FullName As String, ByVal rowSource As DataRow) As Object()
        Try
            Logger.Log("ReadSingleFile (from row): " + FullName)
            ' Fills a 20-slot array in the layout above. Slot 0 takes FullName and slots 1 to 19
            ' come from the same positions in rowSource. Any exception returns Nothing.
            If FullName.ToString = "" Then
                Return Nothing
            Else
                Dim R As New List(Of Object)(New Object(19) {})
                With R
                    .Item(0) = FullName
                    .item(1) = rowSource.ItemArray(1)
                    .item(2) = rowSource.ItemArray(2)
                    .item(3) = rowSource.ItemArray(3)
                    .item(4) = rowSource.ItemArray(4)
                    .item(5) = rowSource.ItemArray(5)
                    .item(6) = rowSource.ItemArray(6)
                    .item(7) = rowSource.ItemArray(7)
                    .item(8) = rowSource.ItemArray(8)
                    .item(9) = rowSource.ItemArray(9)
                    .item(10) = rowSource.ItemArray(10)
                    .item(11) = rowSource.ItemArray(11)
                    .item(12) = rowSource.ItemArray(12)
                    .item(13) = rowSource.ItemArray(13)
                    .item(14) = rowSource.ItemArray(14)
                    .item(15) = rowSource.ItemArray(15)
                    .item(16) = rowSource.ItemArray(16)
                    .item(17) = rowSource.ItemArray(17)
                    .item(18) = rowSource.ItemArray(18)
                    .item(19) = rowSource.ItemArray(19)
                End With
                Return R.ToArray
            End If
        Catch ex As Exception
            Logger.Error_("ReadSingleFile (copy from source)", ex.Message)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' The copy is placed directly in the roaming AppData folder under the same file name, e.g.
    ''' D:\Mail\a.msg becomes &lt;AppData&gt;\a.msg. An existing file of that name is overwritten.
    ''' </summary>
    Private Function ReadFileCopy(ByRef FullName As String, ByRef FullNameCopy As String) As Boolean
        Try
            Dim NewFullName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + FullName.Substring(FullName.LastIndexOf("\"))
            My.Computer.FileSystem.CopyFile(FullName, NewFullName, True)
            Dim Found As Boolean = _Props.ReadProperties(NewFullName)
            FullNameCopy = NewFullName
            If Not Found Then RemoveFileCopy(NewFullName)
            Return Found
        Catch ex As Exception
            Logger.Error_("ReadFileCopy", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns False instead of throwing when the delete fails.
    ''' </summary>
    Private Function RemoveFileCopy(ByVal Fullname As String) As Boolean

        Try
            My.Computer.FileSystem.DeleteFile(Fullname)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '--------------------------------------------------------------------------------------------
    ' Does MsgItem meet the criteria of Criteria
    '  CTFrom is not None and Criteria.Rcvd = True
    '  then "From" is scanned on the "From" field of the msg
    '  is CTFrom is not None and Criteria.Sent = True
    '  then "from" is scanned on the Too field
    '  if Criteria.Sent and Criteria.Rcvd = True then "from" is searched in From and Too fields of the msg
    ' If CTAttachNames is set (ATWithout = False) then the names are scanned against MsgItem.Attachments Split(";")
    '   if a name matches then "true" so: one of the attachments only
    '--------------------------------------------------------------------------------------------
    Friend Function MeetsCriteria(ByVal MsgItem As MsgFile, ByVal Criteria As Search.CriteriaType) As Boolean
        Dim bFoundText As Boolean = False
        Dim DateRcvd As String = ""
        Dim FileName As String = ""
        '
        Try
            ' With subfolders enabled, the path must start with CTDirectory (ignoring case).
            ' Otherwise it must equal CTDirectory exactly.
            If Criteria.CTSubdirs Then
                If MsgItem.Path.Length < Criteria.CTDirectory.Length OrElse MsgItem.Path.ToLower.Substring(0, Criteria.CTDirectory.Length) <> Criteria.CTDirectory.ToLower Then
                    Return False
                End If
            ElseIf MsgItem.Path.ToLower <> Criteria.CTDirectory.ToLower Then
                Return False
            End If

            If Criteria.CTDate Then
                ' With a date filter, items with no row, an empty first cell, or the MsgUnknown
                ' marker never match.
                If MsgItem.MsgFileRow Is Nothing Then Return False
                If MsgItem.MsgFileRow(0) = "" Then Return False
                If MsgItem.MsgFileRow(0) = My.Resources.MsgUnknown Then Return False
                ' The first 8 characters are compared as strings with CTFromTime and CTTillTime.
                ' This orders correctly only for fixed-width, year-first digits, e.g. "20210403" <
                ' "20210415". A shorter cell throws and the item is rejected by the Catch.
                DateRcvd = MsgItem.MsgFileRow(0).Substring(0, 8)
                If DateRcvd < Criteria.CTFromTime Or DateRcvd > Criteria.CTTillTime Then
                    Return False
                End If
            End If

            ' With no MailID there is no header information, so every test below works on the file
            ' name markers instead of the stored fields.
            If MsgItem.MailID = "" Then
                FileName = MsgItem.FileName
                If FileName = "" Then Return False      '## should in principle not happen
                ' When both Sent and Rcvd are set, or neither is, no direction filter is applied.
                If Not (Criteria.CTSent And Criteria.CTRcvd) Then           ' apply only one of those (or None)
                    If Criteria.CTSent AndAlso FileName.Contains(SignFrom) Then
                        Return False        ' we look for Sent, Filename contains Received
                    ElseIf Criteria.CTRcvd AndAlso FileName.Contains(SignTo) Then
                        Return False        ' we look for Received, Filename contains Sent
                    End If
                End If
                '
                If Criteria.CTFrom <> "" Then
                    ' Only the part of the file name from the marker onward is searched for the
                    ' name, ignoring case.
                    If Criteria.CTSent AndAlso FileName.Contains(SignTo) AndAlso Not FileName.Substring(FileName.IndexOf(SignTo)).ToLower.Contains(Criteria.CTFrom.ToLower) Then
                        Return False        ' we look for the owner of a received document, but the Sender is not the right one
                    ElseIf Criteria.CTRcvd AndAlso FileName.Contains(SignFrom) AndAlso Not FileName.Substring(FileName.IndexOf(SignFrom)).ToLower.Contains(Criteria.CTFrom.ToLower) Then
                        Return False        ' not the right source for a received item
                    End If
                End If
                If Not Criteria.CTAttachments.ATAll Then
                    If Criteria.CTAttachments.ATWith AndAlso Not FileName.Contains(SignOpen + "A" + SignClose) Then
                        Return False        ' we look for filenames containing the Attachment suffix, filename does not contain suffix
                    ElseIf Criteria.CTAttachments.ATWithout AndAlso FileName.Contains(SignOpen + "A" + SignClose) Then
                        Return False        ' we look for filenames NOT containing the Attachment suffix, filename does contain suffix
                    End If
                End If
                If Criteria.CTText <> "" Then
                    ' Without header information, "all fields" means the full path and "subject"
                    ' means the file name.
                    If Criteria.CTAllFields Then
                        bFoundText = MeetsCondition(MsgItem.FullName, Criteria.CTText, Criteria.CTCondition)
                    End If
                    If Not bFoundText AndAlso Criteria.CTSubject Then
                        bFoundText = MeetsCondition(FileName, Criteria.CTText, Criteria.CTCondition)
                    End If
                Else
                    bFoundText = True                   ' search text empty, so found
                End If
                Return bFoundText
            Else
                ' MsgItem has headerInfo
                If Not (Criteria.CTSent And Criteria.CTRcvd) Then           ' apply only one of those (or None)
                    If Criteria.CTSent AndAlso MsgItem.InOut = "In" Then
                        Return False        ' we look for Sent, Msg is registered as Received
                    ElseIf Criteria.CTRcvd AndAlso MsgItem.InOut = "Out" Then
                        Return False        ' we look for Received, Msg is registered as Sent
                    End If
                End If
                '
                If Criteria.CTFrom <> "" Then
                    ' With both directions wanted, the name may appear in either From or Too.
                    If Criteria.CTSent AndAlso Criteria.CTRcvd Then
                        If Not (MsgItem.From.ToLower.Contains(Criteria.CTFrom.ToLower) Or MsgItem.Too.ToLower.Contains(Criteria.CTFrom.ToLower)) Then
                            Return False
                        End If
                    ElseIf Criteria.CTSent AndAlso Not MsgItem.Too.ToLower.Contains(Criteria.CTFrom.ToLower) Then
                        Return False        ' we want sent, but the sender is not the correct one
                    ElseIf Criteria.CTRcvd AndAlso Not MsgItem.From.ToLower.Contains(Criteria.CTFrom.ToLower) Then
                        Return False        ' we want received, but the from is not the correct one
                    End If
                End If

                If Criteria.CTTo <> "" Then
                    ' CTTo is checked only when InOut is "In" or "Out". With an empty InOut this
                    ' filter is skipped.
                    If MsgItem.InOut = "In" And Not MsgItem.Too.ToLower.Contains(Criteria.CTTo.ToLower) Then
                        Return False        ' we want sent, but the sender is not the correct one
                    ElseIf MsgItem.InOut = "Out" And Not MsgItem.From.ToLower.Contains(Criteria.CTTo.ToLower) Then
                        Return False        ' we want received, but the from is not the correct one
                    End If
                End If
                If Not Criteria.CTAttachments.ATAll Then
                    If Criteria.CTAttachments.ATWith AndAlso MsgItem.Attachments = "" Then
                        Return False        ' we look for msgs with attachments, msg has none
                    ElseIf Criteria.CTAttachments.ATWithout AndAlso MsgItem.Attachments <> "" Then
                        Return False        ' we look for msgs with NO attachments, msg has attachments
                    End If
                End If
                ' Attachment names are ignored when searching for items without attachments.
                If Not Criteria.CTAttachments.ATWithout AndAlso Criteria.CTAttachNames <> "" Then
                    If MsgItem.Attachments = "" Then
                        Return False ' we want to check attachmentsnames, but there are no attachments
                    End If
                    If Not FindAttachments(Criteria.CTAttachNames, MsgItem.Attachments) Then
                        Return False ' we look for msgs with the needed attachmentnames, msg has none of them
                    End If
                End If

                ' The text tests stop at the first field that matches.
                If Criteria.CTText = "" Then
                    bFoundText = True
                Else
                    Dim lSearchString As String = Criteria.CTText.ToLower
                    '
                    If Not bFoundText AndAlso ContainsSubdir(lSearchString) Then
                        If Not FindInSubdir(MsgItem.FullName, lSearchString) Then Return False
                    End If
                    If Not bFoundText AndAlso Criteria.CTSubject Then
                        ' A plain substring match on the whole search text comes first.
                        ' MeetsCondition is called only if that fails.
                        If Not MsgItem.Title Is Nothing AndAlso MsgItem.Title.ToLower.Contains(lSearchString) Then bFoundText = True
                        If Not MsgItem.Subject Is Nothing AndAlso MsgItem.Subject.ToLower.Contains(lSearchString) Then bFoundText = True
                        If Not bFoundText Then bFoundText = MeetsCondition(MsgItem.Title, lSearchString, Criteria.CTCondition)
                        If Not bFoundText Then bFoundText = MeetsCondition(MsgItem.Subject, lSearchString, Criteria.CTCondition)
                    End If
                    If Not bFoundText AndAlso Criteria.CTBody Then
                        If Not MsgItem.Body Is Nothing AndAlso MsgItem.Body.ToLower.Contains(lSearchString) Then bFoundText = True
                        If Not bFoundText Then bFoundText = MeetsCondition(MsgItem.Body, lSearchString, Criteria.CTCondition)
                    End If
                    If Not bFoundText AndAlso Not MsgItem.Ref Is Nothing AndAlso MsgItem.Ref.ToLower.Contains(lSearchString) Then bFoundText = True
                    '
                    If Not bFoundText AndAlso Criteria.CTAllFields Then
                        bFoundText = MeetsCondition(MsgItem.Attachments, lSearchString, Criteria.CTCondition)
                        If Not bFoundText Then
                            bFoundText = MeetsCondition(MsgItem.FullName, lSearchString, Criteria.CTCondition)
                        End If
                    End If
                End If
                Return bFoundText
            End If
            '
        Catch ex As Exception
            Dim LogIt As Boolean = Logger.LogIt
            Logger.Error_("MeetsCriteria", ex.Message)
            Logger.Value("FileName", "'" + FileName + "'")
            Logger.Value("MsgItem.MailID", "'" + MsgItem.MailID + "'")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both lists are ";"-separated. The function returns True as soon as any wanted name is
    ''' contained in any attachment name, ignoring case. For example, "inv;pdf" against
    ''' "Invoice.PDF;x.txt" gives True. An empty list on either side gives False.
    ''' </summary>
    Private Function FindAttachments(ByVal FindNames As String, ByVal AttNames As String) As Boolean
        If FindNames = "" OrElse AttNames = "" Then Return False

        For Each Name As String In Split(FindNames, ";")
            For Each att As String In Split(AttNames, ";")
                If att.ToLower.Contains(Name.ToLower) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' A null or empty text to search, or a search string that is blank after trimming, never
    ''' matches. Comparison ignores case.
    ''' </summary>
    Private Function MeetsCondition(ByVal SearchableString As String, ByVal SearchString As String, ByVal Condition As Search.ConditionType) As Boolean
        Dim lSearchableString As String
        Dim lSearchString As String
        Dim lArray() As String

        If SearchableString Is Nothing OrElse SearchableString = "" Then
            Return False
        End If

        lSearchableString = SearchableString.ToLower
        lSearchString = SearchString.ToLower.Trim

        If lSearchableString = "" OrElse lSearchString = "" Then
            Return False
        End If

        ' Cond_Whole requires the whole phrase as one substring.
        If Condition.Cond_Whole Then
            Return lSearchableString.Contains(lSearchString)
        Else
            ' separate words in SearchText with any space chars in between and build an array of words
            lArray = lSearchString.Split(" ".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            ' if one word in lArray only
            If lArray.Length = 1 Then
                Return lSearchableString.Contains(lSearchString)
            End If
            '
            'if more then one (1)  word in lArray, depending on Condition
            '  if Cond_Or then return true if any word was found, false if no words found
            '  if Cond_And then return false if any word was NOT found, true if all words were found
            '
            If Condition.Cond_Or Then
                For j As Integer = 0 To lArray.Length - 1
                    If lSearchableString.Contains(lArray(j)) Then
                        Return True
                    End If
                Next
                Return False
            ElseIf Condition.Cond_And Then
                For j As Integer = 0 To lArray.Length - 1
                    If Not lSearchableString.Contains(lArray(j)) Then
                        Return False
                    End If
                Next
                Return True
            Else
                ' With several words and neither Cond_Or nor Cond_And set, nothing matches.
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' True when any space-separated word starts with a backslash.
    ''' </summary>
    Private Function ContainsSubdir(ByVal SearchString As String) As Boolean
        Try
            For Each word As String In SearchString.ToLower.Trim.Split(" ".ToCharArray)
                If word.StartsWith("\") Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Logger.Error_("ContainsSubdir", ex.Message)
            Return False        ' we keep this comparer as optional, so this does not kill MeetsCriteria
        End Try
    End Function
    '
    Private Function FindInSubdir(ByVal PathString As String, ByRef SearchString As String) As Boolean
        Try
            Dim lSearchString As String = SearchString.ToLower.Trim
            '
            Dim lArray() As String = lSearchString.Split(" ".ToCharArray)
            Dim iPos As Integer = -1
            ' Only the first word starting with a backslash is used as the folder filter.
            For i As Integer = 0 To lArray.Length - 1
                If lArray(i).StartsWith("\") Then
                    iPos = i        ' item is a subdir
                    Exit For
                End If
            Next
            If iPos < 0 Then
                Return False
            End If
            '
            If lArray.Length = 0 Then
                Return False
            End If
            ' Remove the subdir from SearchString
            lSearchString = ""
            For i As Integer = 0 To lArray.Length - 1
                If i <> iPos Then lSearchString = lSearchString + lArray(i) + " "
            Next
            lSearchString = lSearchString.Trim
            ' The folder word matches anywhere in the path, ignoring case. For example, "\2021"
            ' matches D:\Mail\2021\a.msg.
            If PathString.ToLower.Contains(lArray(iPos).ToLower) Then
                SearchString = lSearchString
                Return True
            Else
                Return False
            End If
            '
        Catch ex As Exception
            Logger.Error_("FindInSubdir", ex.Message)
            Return False        ' we keep this comparer as optional, so this does not kill MeetsCriteria
        End Try
    End Function
    '
    Friend Sub ReInitPropertyReader()
        If _Props Is Nothing Then
            _Props = New GetProperties21
        End If
        If _Props IsNot Nothing Then
            Application.DoEvents()
            _Props.Reinitialize()
            Application.DoEvents()
        End If
    End Sub
End Module
