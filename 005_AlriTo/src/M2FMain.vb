' Gathers filing metadata for Outlook items and runs the filing dialog, keeps in-memory snapshots
' of the profile's mail accounts and stores, shows evaluation reminder screens, and saves items
' with fallbacks. Mail2File is the entry point: on first use it fills AllAccounts and MyStores
' through LogAllStoresAndAccounts, resolves an optional parent item, then passes one FCMeta
' through Collect, Interact and Bewaar in that order. The account and store lists are module-level
' state read by lookups such as GetValidAddress, SaveAllowed and GetMailToFileTempStoreID, so
' those lookups only find anything after LogAllStoresAndAccounts has run. The three Save*Item
' routines share BlackListedStores, a list of store EntryID hash strings that stops later saves
' into a store once a save there has failed.
Imports M2FRoutines
Imports Redemption
Imports Microsoft.Office.Interop

Module M2FMain

    ''' <summary>
    ''' Set to True by Reclame after the tools-options tip has been returned, so that tip appears at
    ''' most once while this module's state lives.
    ''' </summary>
    Public OLSession As Boolean

    ''' <summary>
    ''' Matched two ways: as a case-insensitive path suffix in LogAllStoresAndAccounts and as a
    ''' case-sensitive suffix in GetMailToFileTempStoreID, and with ".pst" removed as a store
    ''' display name in LogAllStoresAndAccounts and RemoveM2FStore.
    ''' </summary>
    Public Const M2FTempStore As String = "MailToFileTempStorage.pst"

    ''' <summary>
    ''' Filled only by LogAllStoresAndAccounts and never cleared here, so a second call appends
    ''' duplicate entries; Mail2File calls it only while AllAccounts is still empty.
    ''' </summary>
    Public MyStores As New List(Of ActiveStore)
    Public AllAccounts As New List(Of ActiveAccount)

    ''' <summary>
    ''' NotSending shares the value 0 with AlreadySent, so a comparison against either name is true
    ''' for both.
    ''' </summary>
    Public Enum SendStatus
        AlreadySent = 0
        NormalSent = 1
        BackupSent = 2
        NotSending = AlreadySent ' an item that is filed, not sent
    End Enum

#Region "Nag screen"
    ''' <summary>
    ''' Reference dates read only by Date1Elapsed and Date2Elapsed, which compare them with today's
    ''' date.
    ''' </summary>
    Private Const cDatum1 As Date = #9/9/2024#
    Private Const cDatum2 As Date = #10/10/2024#
    ''' <summary>
    ''' Set when Reclame consumes REG.TSet and cleared once REG.TimeIsUp is seen, so the time-up
    ''' message is produced once per running period.
    ''' </summary>
    Private mTimeIsRunning As Boolean
    ''' <summary>
    ''' Last e-mail counter value Reclame has seen; 0 means not seeded yet, and seeding stores
    ''' counter minus 1 so the current mail still counts as new.
    ''' </summary>
    Private mPrevCount As Integer
    ''' <summary>
    ''' Cache flags: Date1Elapsed computes its answer once and returns mDate1Elapsed from then on,
    ''' so a date passed while the process keeps running is not noticed until the module state is
    ''' recreated.
    ''' </summary>
    Private mDate1OK As Boolean
    Private mDate1Elapsed As Boolean
    ''' <summary>
    ''' Same caching pair as above, used by Date2Elapsed.
    ''' </summary>
    Private mDate2OK As Boolean
    Private mDate2Elapsed As Boolean

    ''' <summary>
    ''' Cache for DefaultAccountInfo; once m_WaardeBekend is True the stored text is returned and
    ''' never recomputed.
    ''' </summary>
    Private m_WaardeBekend As Boolean = False
    Private m_AccInfo As String = ""

    ''' <summary>
    ''' Snapshot of one RDO store plus its linked account, built in LogAllStoresAndAccounts.
    ''' DontSaveHere is set there for IMAP stores and for Exchange stores not reported as cached,
    ''' and SaveAllowed reads it. AccountID stays -1 until filled; GetAccountID yields -2 when the
    ''' store has no account.
    ''' </summary>
    Friend Class ActiveStore
        Friend StoreName As String
        Friend StoreType As String
        Friend IsDefaultStore As Boolean
        Friend AccountName As String
        Friend AccountID As Integer = -1
        Friend AccountAddress As String
        Friend AccountExchangeName As String
        Friend ConnectedAccount As RDOAccount
        Friend StoreID As String
        Friend StoreIDHashcode As Integer
        Friend StorePath As String
        Friend isReadOnly As Boolean
        Friend IsExchange As Boolean
        Friend ExchangeIsCached As Boolean
        Friend ExchangeIsArchive As Boolean
        Friend IsHotmail As Boolean
        Friend DontSaveHere As Boolean = False
    End Class

    ''' <summary>
    ''' Snapshot of one mail account, built in LogAllStoresAndAccounts; IsDefaultAccount is set only
    ''' for the first account in the profile's mail account order.
    ''' </summary>
    Friend Class ActiveAccount
        Friend Name As String
        Friend ID As Integer = -1
        Friend AccountType As String
        Friend IsDefaultAccount As Boolean
        Friend SMTPAddress As String
        Friend IsExchange As Boolean
        Friend ExchangeName As String
        Friend IsCached As Boolean
        Friend IsArchive As Boolean
        Friend IsHotmail As Boolean
        Friend StorePath As String
        Friend StoreID As String
        Friend StoreIDHashcode As Integer
    End Class
#End Region

#Region "Meta information"
    ''' <summary>
    ''' Runs one filing dialog and returns its FCMeta. Arguments are ByRef, so Collect, Interact and
    ''' Bewaar may replace the caller's selection, mail or IDs. The returned FCMeta is whatever
    ''' state it had when work stopped; on an exception the caller gets it after a message box, not
    ''' an exception.
    ''' </summary>
    Public Function Mail2File(ByRef Handle As Integer,
                              Optional ByRef Selectie As Object = Nothing,
                              Optional ByRef EMail As M2F_Mail = Nothing,
                              Optional ByRef ParentEntryID As String = "",
                              Optional ByRef ParentStoreID As String = "",
                              Optional ByRef ItemSending As SendStatus = SendStatus.AlreadySent) As mcInterface.FCMeta
        Dim FCMeta As New mcInterface.FCMeta
        Dim tmpParent As M2F_Mail
        Try
            PublicValues.LogMethod("Mail2File", True)
            'Start with an empty FCMeta, ready for saving
            FCMeta.FCOutput.Save = False
            ' Cancel is True only until EmptyFCMeta runs below; an exception thrown before that
            ' point returns a meta marked as cancelled, while after it Cancel starts as False.
            FCMeta.FCOutput.Cancel = True
            PublicValues.ResetDBErrors()
            ' Lazy one-time fill of the account and store snapshots that the later lookups depend
            ' on.
            If AllAccounts.Count = 0 Then LogAllStoresAndAccounts()

            CompressUpdateAndRepair()

            EmptyFCMeta(FCMeta)

            FCMeta.FCInput.OwnrHandle = Handle
            tmpParent = Nothing
            ' A parent is resolved only when an EntryID is given; ParentStoreID is passed
            ' alongside so GetItemFromID can open the item in a non-default store.
            If ParentEntryID <> "" Then
                Try
                    tmpParent = New M2F_Mail
                    ' GetItemFromID throws when the item no longer exists at that ID; the catch
                    ' below then leaves tmpParent as Nothing and filing continues without a
                    ' parent.
                    tmpParent.Make(CType(getMAPI(), Outlook._NameSpace).GetItemFromID(ParentEntryID, ParentStoreID), False, False, "")
                Catch ex As Exception
                    LogMessage("Make Parent via GetItemFromID not successful, parent may be deleted or moved", CLogger.LogCommandType.StandardLog_Command)
                    tmpParent = Nothing
                End Try
            End If
            Collect(FCMeta, Selectie, EMail, tmpParent, ItemSending)
            ' The reminder data is computed before Interact so it travels inside FCInput and the
            ' dialog can display it.
            FCMeta.FCInput.Nag = Reclame(CheckExtraFuncties:=True)
            LogMessage("Meta screen owner is: " & Handle.ToString, CLogger.LogCommandType.StandardLog_Command)
            ' The second argument is True when no single mail was passed, i.e. the call works from
            ' Selectie.
            Interact(FCMeta, (EMail Is Nothing))
            Logger.TimerReset()
            Bewaar(FCMeta, Selectie, EMail, tmpParent)

            ' The mail-count reminder only runs after a real save, so cancelled dialogs do not
            ' advance the counter check.
            If FCMeta.FCOutput.Save Then
                Reclame(CheckAantalMails:=True)
            End If
            Return FCMeta
        Catch ex2 As Exception
            ' The message shows the exception's HResult through the resource string plus the site
            ' text; the log gets the plain message.
            MsgBox(LAN.ResString(9, 4000, ex2.HResult.ToString) & " (" & M2FSite() & ")", MsgBoxStyle.Exclamation, "MailToFile")
            LogError(ex2.Message, "")
            Return FCMeta
        Finally
            PublicValues.LogMethod("Mail2File", False)
        End Try
    End Function

    ''' <summary>
    ''' Scans the trimmed subject character by character, collecting runs of digits and hyphens;
    ''' each run ending at another character goes to CheckDossNr and the first non-empty result is
    ''' returned. Example: "Re: 1234567-12 offer" yields the run "1234567-12", which CheckDossNr
    ''' keeps whole. Subjects under 7 characters return "" without scanning.
    ''' </summary>
    Private Function ExtractDossierNr(ByRef SubjectStr As String) As String
        Dim SubjectText As String
        Dim i As Int16
        Dim ch As Int16
        Dim tmpDoss As String = ""
        SubjectText = Trim(SubjectStr)
        If Len(SubjectText) < 7 Then
            ExtractDossierNr = ""
        Else
            Dim Result As String
            For i = 0 To Len(SubjectText) - 1
                ch = Asc(Mid(SubjectText, i + 1, 1))
                ' 48 to 57 are the ASCII digits and 45 is the hyphen, so only those characters
                ' extend the current run.
                If (ch >= 48 And ch <= 57) Or ch = 45 Then
                    tmpDoss = tmpDoss & Chr(ch)
                Else
                    Result = CheckDossNr(tmpDoss)
                    ' Like "" matches only the empty string, so this is True exactly when
                    ' CheckDossNr accepted the run.
                    If Not Result Like "" Then
                        ExtractDossierNr = Result
                        Exit Function
                    End If
                    tmpDoss = ""
                End If
            Next

            ' The loop only tests a run when a non-digit follows it, so a number at the very end
            ' of the subject is tested here.
            Result = CheckDossNr(tmpDoss)
            If Result Like "" Then
                ExtractDossierNr = ""
                tmpDoss = ""
            Else
                ExtractDossierNr = Result
                tmpDoss = Result
            End If

            ' tmpDoss holds the same value just assigned to the return value above, so this line
            ' changes nothing in either branch.
            ExtractDossierNr = tmpDoss
        End If
    End Function

    ''' <summary>
    ''' Normalises a digit/hyphen run. Without a hyphen: under 7 characters gives "", otherwise the
    ''' first 10 are kept. With the first hyphen at 1-based position p: p below 8 (under 7 leading
    ''' characters) gives ""; fewer than 2 characters after the hyphen keeps only the part before it
    ''' under the same 7 to 10 rule; otherwise the text up to 2 characters past the hyphen is kept.
    ''' Example: "12345678-9" has p=9 and length 10, 9 &gt; 8, so "12345678" is returned.
    ''' </summary>
    Private Function CheckDossNr(ByRef DossNr As String) As String
        Dim tmpDossNr As String
        Dim CheckPositie As Int16
        tmpDossNr = DossNr

        If Len(tmpDossNr) > 0 Then
            CheckPositie = InStr(tmpDossNr, "-")
            If CheckPositie > 0 Then
                If CheckPositie < 8 Then
                    tmpDossNr = ""
                Else
                    ' Len minus 2 marks the last position that still leaves two characters after
                    ' the hyphen; a hyphen beyond it has 0 or 1 trailing characters.
                    If CheckPositie > Len(tmpDossNr) - 2 Then
                        tmpDossNr = Left(tmpDossNr, CheckPositie - 1)

                        If Len(tmpDossNr) < 7 Then
                            tmpDossNr = ""
                        Else
                            If Len(tmpDossNr) > 10 Then
                                tmpDossNr = Left(tmpDossNr, 10)
                            End If
                        End If
                    Else
                        ' The result is at most p+2 characters, so it exceeds 13 only when p is 12
                        ' or more. Example: "12345678901-23" has p=12, is cut to 14 characters and
                        ' then shortened to "1234567890" by the branch below.
                        tmpDossNr = Left(tmpDossNr, CheckPositie + 2)

                        If Len(tmpDossNr) > 13 Then
                            CheckPositie = InStr(tmpDossNr, "-")
                            If CheckPositie > 0 Then
                                If CheckPositie >= 10 Then
                                    tmpDossNr = Left(tmpDossNr, 10)
                                Else
                                    tmpDossNr = Right(tmpDossNr, 13)
                                End If
                            Else
                                tmpDossNr = Left(tmpDossNr, 10)
                            End If
                        End If
                    End If
                End If
            Else
                If Len(tmpDossNr) < 7 Then
                    tmpDossNr = ""
                Else
                    If Len(tmpDossNr) > 10 Then
                        tmpDossNr = Left(tmpDossNr, 10)
                    End If
                End If
            End If
        Else
            tmpDossNr = ""
        End If
        Return tmpDossNr
    End Function

#End Region

#Region "Reclame"
    ''' <summary>
    ''' Produces evaluation reminders. The flags are handled in a fixed order (ShowMessage,
    ''' InitMailCounter, CheckAantalMails, CheckExtraFuncties) and the first one set decides the
    ''' path. Only the CheckExtraFuncties path returns a filled NagScreen for the caller to show;
    ''' the other paths display SScr themselves and return an empty NagScreen. OHandle is not read.
    ''' </summary>
    Friend Function Reclame(Optional ByRef CheckAantalMails As Boolean = False,
                          Optional ByRef CheckExtraFuncties As Boolean = False,
                          Optional ByRef ShowMessage As Boolean = False,
                          Optional ByRef OHandle As Integer = 0,
                          Optional ByRef InitMailCounter As Boolean = False) As mcInterface.NagScreen
        Dim NagDue As Boolean
        Try
            LogMethod("Reclame", True)
            Dim i As Integer
            Dim r As Short
            Dim Ntz As New mcInterface.NagScreen
            LogValue("MailToFileLicense", MailToFileLicense(False).ToString)
            LogValue("x0488.Language", LAN.Language.ToString)
            ' For these license values no reminder of any kind is produced; every later path also
            ' requires license value 4096 or runs only when REG state says so.
            If (MailToFileLicense(False) = 131072 Or MailToFileLicense(False) = 1 Or MailToFileLicense(False) = 0 Or MailToFileLicense(False) = 8 Or MailToFileLicense(False) = 128) Then
                Return New mcInterface.NagScreen
            End If

            If ShowMessage Then
                SScr.lblRegister.Visible = True
                SScr.BovenDeStreep = LAN.ResString(56, ILang.ResStringType.RSMsgBoxes, Nothing)
                SScr.lblLicensee.Text = LAN.ResString(56, ILang.ResStringType.RSMsgBoxes, Nothing)
                SScr.OnderDeStreep = LAN.ResString(57, ILang.ResStringType.RSMsgBoxes, Nothing)

                SScr.Display(clsInfoScreen.InfoDisplayType.DemoTimeScreen)
                Return New mcInterface.NagScreen
            End If

            ' Seeds mPrevCount without showing anything, so the first CheckAantalMails call
            ' compares against a known starting point.
            If InitMailCounter And MailToFileLicense(False) = 4096 Then
                LogMessage("InitMailCounter", CLogger.LogCommandType.StandardLog_Command)
                If mPrevCount = 0 Then
                    mPrevCount = REG.EmailCounter - 1
                End If
                Return New mcInterface.NagScreen
            End If

            Dim aantalMailsString As String = ""
            If CheckAantalMails Then
                LogMessage("CheckAantalMails", CLogger.LogCommandType.StandardLog_Command)
                If MailToFileLicense(False) <> 4096 Then Return New mcInterface.NagScreen
                ' Counter example: mPrevCount 17 and counter 23 checks 18 through 23, hits 20 and
                ' nags; mPrevCount 21 and counter 23 checks only 22 and 23 and stays silent. Once
                ' Date1Elapsed is True every check nags regardless of the count.
                i = REG.EmailCounter
                If mPrevCount = 0 Then
                    mPrevCount = i - 1
                End If
                ' Counters 0 and 1 never nag; returning here also skips the mPrevCount update
                ' below.
                If i = 0 Or i = 1 Then Return New mcInterface.NagScreen
                If Date1Elapsed() Then
                    LogValue("Date1Elapsed", "True")
                    NagDue = True
                Else
                    LogValue("Date1Elapsed", "False")
                    LogValue("MCount", CStr(mPrevCount))
                    LogValue("Mails", CStr(i))
                    Dim k As Integer
                    For k = mPrevCount + 1 To i
                        If k Mod 10 = 0 Then
                            NagDue = True
                            Exit For
                        End If
                    Next
                End If
                ' Stored before the NagDue test, so mails already checked are not counted again on
                ' the next call.
                mPrevCount = i

                If Not NagDue Then Return New mcInterface.NagScreen

                SScr.lblRegister.Visible = True
                ' RandomNumber(0, 2) picks one of three caption pairs, 119 to 121 above the line
                ' and 122 to 124 below it; only r = 1 appends the site text.
                r = RandomNumber(0, 2)
                ' A counter of 1 has already returned above, so this branch always runs and the
                ' suffix is always set: "i" when LAN.Language is 4, "s" otherwise.
                If i <> 1 Then
                    If LAN.Language = 4 Then
                        aantalMailsString = "i"
                    Else
                        aantalMailsString = "s"
                    End If
                End If
                ' Splitting on "%&^" builds the three substitution values for ResString: the
                ' count, the suffix and a line break.
                Dim splits As String() = Split(i & "%&^" & aantalMailsString & "%&^" & vbCrLf, "%&^")
                SScr.BovenDeStreep = LAN.ResString(119 + r, ILang.ResStringType.RSCaptions, splits)
                If r = 1 Then
                    SScr.OnderDeStreep = LAN.ResString(122 + r, ILang.ResStringType.RSCaptions, Nothing) & " " + M2FSite()
                Else
                    SScr.OnderDeStreep = LAN.ResString(122 + r, ILang.ResStringType.RSCaptions, Nothing)
                End If
                SScr.Display(clsInfoScreen.InfoDisplayType.DemoTimeScreen)
                Return New mcInterface.NagScreen
            End If

            If CheckExtraFuncties Then
                LogMessage("CheckExtraFuncties", CLogger.LogCommandType.StandardLog_Command)
                ' The tip is returned once per session, for license value 4096 while REG.TOSeen is
                ' False; a stored REG.Tip from 1 to 6 replaces the random choice, selecting
                ' caption 155 + r.
                If MailToFileLicense(False) = 4096 And REG.TOSeen = False And OLSession = False Then
                    LogMessage("REG.HasSeenToolsOptions = False", CLogger.LogCommandType.StandardLog_Command)
                    Ntz.RegisterLbl = True
                    r = RandomNumber(1, 6)
                    If REG.Tip >= 1 And REG.Tip <= 6 Then
                        r = REG.Tip
                    End If
                    LogValue("Tip", CStr(r))
                    Ntz.Line2 = LAN.ResString(154, ILang.ResStringType.RSCaptions, Nothing)
                    Ntz.Line1 = LAN.ResString(155, ILang.ResStringType.RSCaptions, Nothing) & vbCrLf & LAN.ResString(155 + r, ILang.ResStringType.RSCaptions, Nothing)
                    Ntz.Show = True
                    OLSession = True
                    Return Ntz
                End If

                ' Consuming REG.TSet by resetting it makes this start message appear once and
                ' starts the period that the TimeIsUp check below watches.
                If REG.TSet = True Then
                    mTimeIsRunning = True
                    REG.TSet = False
                    r = RandomNumber(0, 2)
                    Ntz.RegisterLbl = False
                    Dim splitstr() As String
                    splitstr = Split(vbCrLf & "%&^" & (GetDemoTime()).ToString, "%&^")
                    Ntz.Line1 = LAN.ResString(125 + r, ILang.ResStringType.RSCaptions, splitstr)
                    Ntz.Line2 = LAN.ResString(128 + r, ILang.ResStringType.RSCaptions, Nothing)
                    Ntz.Show = True
                    Return Ntz
                End If

                ' Shown once: mTimeIsRunning is cleared as soon as REG.TimeIsUp is seen.
                If mTimeIsRunning = True Then
                    LogValue("TimeIsRunning", "True")
                    If REG.TimeIsUp = True Then
                        mTimeIsRunning = False
                        r = RandomNumber(0, 2)
                        Ntz.RegisterLbl = True
                        Ntz.Line1 = LAN.ResString(131 + r, ILang.ResStringType.RSCaptions, vbCrLf)
                        Ntz.Line2 = LAN.ResString(134 + r, ILang.ResStringType.RSCaptions, LAN.ResString(118, ILang.ResStringType.RSCaptions, Nothing))
                        Ntz.Show = True
                    End If
                End If
            End If

            Return Ntz
        Catch ex As Exception
            ' Any failure yields an empty NagScreen, so an error never produces a reminder.
            LogError(ex.Message, "")
            Return New mcInterface.NagScreen
        Finally
            LogMethod("Reclame", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns True, after showing the time-over screen, for license value 4096 once Date2Elapsed
    ''' is True. An exception also returns True, so a failure here is treated like an expired
    ''' period.
    ''' </summary>
    Friend Function EindDatumBereikt() As Boolean
        Dim s As String = "a"
        Try
            If MailToFileLicense(False) <> 4096 Then
                s &= "b"
                Return False
            End If
            If Date2Elapsed() Then
                s &= "c"
                With SScr
                    s &= "d"
                    .lblRegister.Visible = True
                    .BovenDeStreep = LAN.ResString(152, ILang.ResStringType.RSCaptions, Nothing)
                    .OnderDeStreep = Trim(LAN.ResString(123, ILang.ResStringType.RSCaptions, Nothing)) & " " & M2FSite()
                    .Display(clsInfoScreen.InfoDisplayType.DemoTimeOver)
                    s &= "e"
                    EindDatumBereikt = True
                    Return True
                End With
            Else
                s &= "f"
                Return False
            End If
        Catch ex As Exception
            s &= "G"
            LogError(ex.Message, "EindDatumBereikt")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Same test as Date1Elapsed, limited to license value 4096; produces no screen.
    ''' </summary>
    Friend Function LaatsteMaandIngegaan() As Boolean
        If MailToFileLicense(False) <> 4096 Then Return False
        If Date1Elapsed() Then
            LaatsteMaandIngegaan = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Randomize reseeds from the system timer on each call. Rnd is in [0, 1), so Int((U - L + 1) *
    ''' Rnd + L) falls in L..U; for 0..2, Rnd 0.7 gives Int(2.1) = 2. The range check below returns
    ''' LowerBound for any result outside the bounds.
    ''' </summary>
    Private Function RandomNumber(ByRef LowerBound As Int16, ByRef UpperBound As Int16) As Int16
        'Generate random value between LowerBound and UpperBound
        Dim temp As Int16
        Randomize()
        temp = Int(((UpperBound - LowerBound) + 1) * Rnd() + LowerBound)
        If temp < LowerBound Or temp > UpperBound Then temp = LowerBound
        Return temp
    End Function
    Private Function Date1Elapsed() As Boolean
        If Not mDate1OK Then
            If MailToFileLicense(False) <> 4096 Then
                mDate1Elapsed = False
            Else
                ' Fixed-width yyyyMMdd strings sort in date order, so this is True only on days
                ' strictly after the reference date; licenses other than 4096 always get False.
                mDate1Elapsed = cDatum1.ToString("yyyyMMdd") < Now.Date.ToString("yyyyMMdd")
            End If
            mDate1OK = True
        End If
        Return mDate1Elapsed
    End Function
    Friend Function Date2Elapsed() As Boolean
        If Not mDate2OK Then
            If MailToFileLicense(False) <> 4096 Then
                mDate2Elapsed = False
            Else
                mDate2Elapsed = cDatum2.ToString("yyyyMMdd") < Now.Date.ToString("yyyyMMdd")
            End If
            mDate2OK = True
        End If
        Return mDate2Elapsed
    End Function
#End Region

#Region "Account info"

    ''' <summary>
    ''' Returns "Name (SMTP address)" for the account flagged default, or FCBewaar.UserName when
    ''' none is flagged. The result is cached, so if this runs before AllAccounts is filled the user
    ''' name is kept even after accounts are loaded. An exception returns the user name without
    ''' caching it.
    ''' </summary>
    Public Function DefaultAccountInfo() As String
        Try
            LogMethod("DefaultAccountInfo", True)
            If m_WaardeBekend Then Return m_AccInfo

            For i As Integer = 0 To AllAccounts.Count - 1
                If AllAccounts(i).IsDefaultAccount Then
                    m_AccInfo = AllAccounts(i).Name + " (" + AllAccounts(i).SMTPAddress + ")"
                    m_WaardeBekend = True
                    Return m_AccInfo
                End If
            Next
            m_AccInfo = FCBewaar.UserName
            m_WaardeBekend = True
            Return m_AccInfo
        Catch ex As Exception
            LogError(ex.Message, "")
            Return FCBewaar.UserName
        Finally
            PublicValues.LogMethod("DefaultAccountInfo: [" & m_AccInfo & "]", False)
        End Try
    End Function
#End Region

#Region "Meta information"

    ''' <summary>
    ''' Clears every input flag, path string and output flag before Collect fills them; setting
    ''' Cancel to False here overrides the True assigned in Mail2File.
    ''' </summary>
    Private Sub EmptyFCMeta(Meta As mcInterface.FCMeta)
        With Meta.FCInput
            .ShowReFw = False
            .OneMail = False
        End With

        With Meta.FCCommon
            .MapCorr = ""
            .MapFldr = ""
            .MapKlPr = ""
            .RootCorr = ""
            .RootKlPr = ""
            .SaveInOL = False
            .PrintMail = False
            .SaveInOLParent = False
            .PrintParent = False
            .SaveParent = False
            .SubCorr = ""
            .OndwMail = ""
            .OndwParent = ""
            .SubKlPr = ""
            .UseCorr = False
            .UseFldr = False
            .UseKlPr = False
        End With
        With Meta.FCOutput
            .Cancel = False
            .DontSave = False
            .Save = False
        End With
    End Sub
#End Region

#Region "Various"

    ''' <summary>
    ''' True when SubFldr is the given default folder of the store or lies up to four levels below
    ''' it: the loop compares the folder itself and then up to four ancestors. Example: a folder
    ''' three levels under Inbox matches on the fourth comparison. GetStore falls back to the
    ''' default store for an unknown Store_ID, so the check then runs against the default store's
    ''' folder.
    ''' </summary>
    Public Function IsSubfolderOfDefaultFolder(SubFldr As RDOFolder, defFldr As rdoDefaultFolders, Store_ID As String) As Boolean
        Try
            Dim o As RDOFolder = SubFldr
            Dim rdodefFldr As RDOFolder = Nothing
            Try
                rdodefFldr = GetStore(Store_ID).GetDefaultFolder(defFldr)
            Catch ex As Exception
                rdodefFldr = Nothing
                LogMessage("Could not find default folder " + defFldr.ToString, CLogger.LogCommandType.StandardLog_Command)
            End Try
            If rdodefFldr Is Nothing Then Return False

            ' Five comparisons bound the walk; a folder nested deeper than four levels under the
            ' default folder returns False.
            For i As Integer = 1 To 5
                If MyCompareEntryIDs(o.EntryID, rdodefFldr.EntryID) Then
                    Return True
                End If
                o = o.Parent
                If o Is Nothing Then Return False
            Next

            Return False
        Catch ex As Exception
            LogError(ex.Message, "IsSubfolderOfDefaultFolder")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same walk for an Outlook folder, comparing its EntryIDs with an RDO default folder. The
    ''' Outlook enum is cast to the RDO enum by numeric value. Unlike the RDO overload, exceptions
    ''' here return False without logging.
    ''' </summary>
    Public Function IsSubfolderOfDefaultFolder(SubFldr As Outlook.Folder, defFldr As Outlook.OlDefaultFolders, Store_ID As String) As Boolean
        Try
            Dim o As Outlook.Folder = SubFldr
            Dim rdodefFldr As RDOFolder = Nothing
            Try
                rdodefFldr = GetStore(Store_ID).GetDefaultFolder(CType(defFldr, Redemption.rdoDefaultFolders))
            Catch ex As Exception
                rdodefFldr = Nothing
                LogMessage("Could not find default folder " + defFldr.ToString, CLogger.LogCommandType.StandardLog_Command)
            End Try
            If rdodefFldr Is Nothing Then Return False

            For i As Integer = 1 To 5
                If MyCompareEntryIDs(o.EntryID, rdodefFldr.EntryID) Then
                    Return True
                End If
                o = o.Parent
                If o Is Nothing Then Return False
            Next

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Stores and account"

    'Display a list of all known Stores and Mail Accounts 
    Public Sub LogAllStoresAndAccounts()
        ' Rebuilds the snapshots in two passes: mail accounts in profile order into AllAccounts,
        ' then every RDO store into MyStores, logging each entry. It also changes the profile:
        ' IMAP accounts get purge and deletion flags switched off and saved, stores whose kind
        ' cannot be read and whose file is missing are removed, and the temp store is removed when
        ' it lives in the temp save folder. pM2FDefaultStoreID is set the first time the default
        ' store is met.
        Try
            LogMethod("LogAllStoresAndAccounts", True)
            Dim NewActStore As ActiveStore
            Dim NewAccount As ActiveAccount
            Dim RAcc As RDOAccount
            Dim DefaultAccount As RDOAccount
            Dim TempStore As Boolean
            Dim TempM2FPstInProgramDir As Boolean
            Dim RIMAPAcc As RDOIMAPAccount
            Dim RStorecount As Integer
            Dim Outlookstorecount As Integer
            Dim p As Integer
            Dim i As Integer

            Dim ContainsIMAPAccOrStore As Boolean

            NewActStore = Nothing

            LogValue("RDO_S.Profiles.Count", RDO_S().Profiles.Count.ToString)
            LogValue("RDO_S.Accounts.Count", RDO_S().Accounts.Count.ToString)

            GetTmpSavedir()
            ' RDO store objects
            RStorecount = RDO_S().Stores.Count
            Outlookstorecount = AddIn.Application.Session.Stores.Count


            LogValue("RDO_S.Stores.Count", RStorecount.ToString)
            LogValue("Application.Session.Stores.Count", Outlookstorecount.ToString)
            ' A mismatch between the RDO and Outlook store counts is only logged; processing
            ' continues with the RDO stores.
            If RStorecount <> Outlookstorecount Then
                LogError("StoreCount error!", "")
            End If


            For p = 1 To RDO_S().Profiles.Count
                LogValue("  Profile " & p.ToString & " Name", RDO_S().Profiles.Item(p))
            Next
            LogValue("  Current Profile", RDO_S().ProfileName)

            DefaultAccount = Nothing
            TempStore = True
            TempM2FPstInProgramDir = False
            RIMAPAcc = Nothing
            ContainsIMAPAccOrStore = False


            'Lijst van mail-accounts
            For Each RAcc In RDO_S().Accounts.GetOrder(rdoAccountCategory.acMail) 'deze is voor enkel mailaccounts
                NewAccount = New ActiveAccount

                Try
                    NewAccount.Name = GetName(RAcc)
                    ' The first account in the mail order is treated as the default account; every
                    ' later one is marked non-default.
                    If DefaultAccount Is Nothing Then
                        DefaultAccount = RAcc
                        NewAccount.IsDefaultAccount = True
                    Else
                        NewAccount.IsDefaultAccount = False
                    End If

                    NewAccount.AccountType = RAcc.AccountType.ToString
                    If RAcc.AccountType = rdoAccountType.atIMAP Then

                        ' Disable Serverside actions when deleting an IMAP ACCOUNT
                        Dim AchangedInPurgeMarked As Boolean = False
                        ' Save is called only when at least one flag was actually changed, and
                        ' AccountChangedInPurgeMarked records that for other code; any error here
                        ' is ignored so the account is still listed.
                        Try
                            RIMAPAcc = CType(RAcc, RDOIMAPAccount)
                            If RIMAPAcc.EnablePurgeOnSwitch = True Then
                                RIMAPAcc.EnablePurgeOnSwitch = False
                                AchangedInPurgeMarked = True
                            End If
                            If RIMAPAcc.MarkForDeletion = True Then
                                RIMAPAcc.MarkForDeletion = False
                                AchangedInPurgeMarked = True
                            End If
                            If AchangedInPurgeMarked = True Then
                                AccountChangedInPurgeMarked = True
                                RAcc = RIMAPAcc
                                RAcc.Save()
                            End If
                        Catch
                        End Try
                        ContainsIMAPAccOrStore = True
                    End If
                    ' AccountTypeStr is appended in parentheses whenever it differs from the enum
                    ' name, so the log shows both forms.
                    If NewAccount.AccountType <> RAcc.AccountTypeStr Then
                        NewAccount.AccountType &= " (" & RAcc.AccountTypeStr & ")"
                    End If
                    If RAcc.AccountType = rdoAccountType.atHTTP Then
                        NewAccount.IsHotmail = True
                    End If
                    NewAccount.SMTPAddress = GetSMTPAddress(RAcc)
                    NewAccount.IsExchange = RAcc.IsExchange   'this works in Redemption :-) 
                    If NewAccount.IsExchange Then
                        ' IsCached is read late-bound through CObj on the primary store; only
                        ' cached Exchange accounts get an OST path, so non-cached ones keep an
                        ' empty StorePath.
                        NewAccount.IsCached = CBool(CObj(RAcc).PrimaryStore.IsCached)
                        NewAccount.ExchangeName = RAcc.CurrentUser.Address
                        If NewAccount.IsCached Then
                            Try
                                NewAccount.StorePath = CType(RAcc, RDOExchangeAccount).PrimaryStore.OstPath
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        NewAccount.StorePath = RAccPath(RAcc)
                    End If
                    NewAccount.ID = RAcc.ID
                    NewAccount.StoreID = GetStoreID(RAcc)
                    ' The hash is stored only for a non-empty ID; an empty ID leaves
                    ' StoreIDHashcode at 0.
                    If NewAccount.StoreID <> "" Then
                        NewAccount.StoreIDHashcode = NewAccount.StoreID.GetHashCode
                    End If

                    AllAccounts.Add(NewAccount)
                Catch ex As Exception
                    ' An account that fails anywhere in the block is logged and left out of
                    ' AllAccounts.
                    LogError(ex.Message, "(Log 1 Single account)")
                End Try

                NewAccount = Nothing
            Next RAcc

            LogMessage("----------------------STORES------------------------", CLogger.LogCommandType.StandardLog_Command)

            i = 0
            For Each RStore As RDOStore In RDO_S().Stores
                Dim lh As String = "a"
                i += 1

                Try
                    lh &= "b"
                    With RStore
                        NewActStore = New ActiveStore
                        lh &= "c"
                        NewActStore.StoreName = .Name
                        LogValue("RStore.Name (" & i.ToString & ")", NewActStore.StoreName)
                        lh &= "d"
                        Dim err As Boolean = False
                        ' A StoreKind that throws marks the store as suspect; the block below then
                        ' checks whether its file still exists.
                        Try
                            NewActStore.StoreType = .StoreKind.ToString
                            lh &= "1"
                        Catch exx As Exception
                            err = True
                            lh &= "2"
                        End Try

                        If err Then
                            Try
                                lh &= "3"
                                NewActStore.StorePath = GetStorePath(RStore)
                                lh &= "4"
                                ' File.Exists("") is False, so a store whose path cannot be
                                ' resolved is removed from the profile as well. Continue For
                                ' inside the Try still runs the Finally below.
                                If Not System.IO.File.Exists(NewActStore.StorePath) Then
                                    lh &= "5"
                                    RStore.Remove()
                                    lh &= "6"
                                    LogMessage("STORE HAD BEEN REMOVED FROM OUTLOOK! (" & lh & ")", CLogger.LogCommandType.StandardLog_Command)
                                    Continue For
                                End If
                            Catch ex As Exception
                                lh &= "7"
                                ' If even path lookup throws, the store is removed from the
                                ' profile and skipped.
                                RStore.Remove()
                                lh &= "8"
                                LogMessage("STORE HAD BEEN REMOVED FROM OUTLOOK! (" & lh & ")", CLogger.LogCommandType.StandardLog_Command)
                                Continue For
                            End Try

                        End If

                        lh &= "9"


                        LogValue("  RStore.Type", NewActStore.StoreType)
                        NewActStore.IsDefaultStore = .Default
                        LogValue("  RStore.IsDefaultStore", NewActStore.IsDefaultStore.ToString)
                        ' Stores without an account are skipped, except the temp store identified
                        ' by its name without ".pst".
                        If .StoreAccount Is Nothing Then
                            If .Name <> M2FTempStore.Replace(".pst", "") Then
                                LogMessage("  >RDOStore.StoreAccount is Nothing so account is no longer valid! Recommendation: Check this account.", CLogger.LogCommandType.StandardLog_Command)
                                Continue For
                            End If
                        End If

                        lh &= "e"
                        NewActStore.AccountName = GetAccountName(.StoreAccount)
                        LogValue("  RStore.Account.Name", NewActStore.AccountName)

                        lh &= "f"
                        NewActStore.AccountID = GetAccountID(.StoreAccount)
                        LogValue("  RStore.Account.ID", NewActStore.AccountID.ToString)

                        lh &= "g"
                        Try
                            NewActStore.ConnectedAccount = .StoreAccount
                            If .StoreAccount Is Nothing Then
                                LogValue("  RStore.ConnectedAccount", "Nothing")
                            Else
                                LogValue("  RStore.ConnectedAccount", NewActStore.ConnectedAccount.Name)
                            End If
                        Catch ex As Exception
                            LogValue("  RStore.ConnectedAccount", "?? [Error]")
                        End Try

                        NewActStore.StoreID = .EntryID

                        ' An empty EntryID is replaced by the StoreID of the store's IPM root
                        ' folder when that can be read; otherwise it stays empty.
                        If NewActStore.StoreID = "" Then
                            lh &= "0"
                            LogMessage("Before calling IPMRootFolder", CLogger.LogCommandType.StandardLog_Command)
                            Try
                                NewActStore.StoreID = .IPMRootFolder.StoreID
                                lh &= "1"
                            Catch ex As Exception
                                lh &= "2"
                            End Try

                            LogMessage("After calling IPMRootFolder", CLogger.LogCommandType.StandardLog_Command)
                        End If

                        LogValue("  RStore.StoreID", NewActStore.StoreID)

                        lh &= "h"
                        NewActStore.StoreIDHashcode = NewActStore.StoreID.GetHashCode()
                        LogValue("  RStore.Hashcode", NewActStore.StoreIDHashcode.ToString)

                        ' Hotmail, IMAP4 and EAS stores are all flagged through the same IsHotmail
                        ' field.
                        If .StoreKind = TxStoreKind.skHotmail _
                            OrElse .StoreKind = TxStoreKind.skIMAP4 _
                            OrElse .StoreKind = TxStoreKind.skEAS Then

                            lh &= "i"
                            NewActStore.IsHotmail = True
                        End If

                        LogValue("  RStore.IsHotmail", NewActStore.IsHotmail.ToString)

                        ' IMAP stores are marked so SaveAllowed refuses them.
                        If .StoreKind = TxStoreKind.skIMAP4 Then
                            ContainsIMAPAccOrStore = True
                            NewActStore.DontSaveHere = True
                        End If

                        lh &= "j"
                        NewActStore.StorePath = GetStorePath(RStore)
                        NewActStore.StorePath = GetUNCPath(NewActStore.StorePath)
                        LogValue("  RStore.StorePath", NewActStore.StorePath)

                        lh &= "k"
                        If NewActStore.StorePath <> "" Then
                            If NewActStore.StorePath.ToLower.EndsWith(M2FTempStore.ToLower) Then

                                lh &= "l"
                                ' The folder part runs up to and including the last backslash,
                                ' e.g. "C:\Temp\MailToFileTempStorage.pst" gives "C:\Temp\";
                                ' equality with GetTmpSavedir therefore requires that value to end
                                ' with a backslash too. A match schedules removal at the end of
                                ' this method.
                                If StrComp(NewActStore.StorePath.Substring(0, NewActStore.StorePath.LastIndexOf("\") + 1), GetTmpSavedir(), CompareMethod.Text) = 0 Then
                                    lh &= "0"
                                    TempStore = False
                                    TempM2FPstInProgramDir = True
                                Else
                                    If System.IO.File.Exists(NewActStore.StorePath) Then
                                        lh &= "1"
                                    Else
                                        LogError("Impossible: store not found", "Store is supposed to be: " & NewActStore.StorePath)
                                    End If
                                End If

                                ' The read-only attribute is checked only for the temp store file;
                                ' other stores keep isReadOnly False.
                                If System.IO.File.Exists(NewActStore.StorePath) Then
                                    If FileSystemManipulation.isReadOnly(NewActStore.StorePath) Then
                                        NewActStore.isReadOnly = True
                                    End If
                                End If
                                lh &= "m"
                            End If
                            LogValue("  RStore.isReadOnly", NewActStore.isReadOnly.ToString)
                        Else
                            LogValue("  RStore.isReadOnly", "<not applicable>")
                        End If
                        If .StoreAccount Is Nothing Then
                            NewActStore.IsExchange = False
                        Else
                            NewActStore.IsExchange = .StoreAccount.IsExchange
                        End If
                        LogValue("  RStore.IsExchange", NewActStore.IsExchange.ToString)
                        lh &= "x"
                        If NewActStore.IsExchange = True Then
                            lh &= "z"
                            Try
                                NewActStore.AccountExchangeName = CStr(CObj(.StoreAccount).User.Address)
                            Catch ex As Exception
                                lh &= "0"
                            End Try
                            LogValue("  RStore.Account.ExchangeName", NewActStore.AccountExchangeName)
                            Try
                                ' If IsCached cannot be read, ExchangeIsCached stays False and the
                                ' store is then marked DontSaveHere below.
                                NewActStore.ExchangeIsCached = CBool(CObj(RStore).IsCached)
                                LogValue("  RStore.Account.ExchangeIsCached", NewActStore.ExchangeIsCached.ToString)
                            Catch
                                LogValue("  RStore.Account.ExchangeIsCached", "??")
                            End Try
                            lh &= "1"
                            Try
                                NewActStore.ExchangeIsArchive = CBool(CObj(RStore).IsArchive)
                                LogValue("  RStore.Account.ExchangeIsArchive", NewActStore.ExchangeIsArchive.ToString)
                            Catch
                                LogValue("  RStore.Account.ExchangeIsArchive", "??")
                            End Try
                            ' Exchange stores not known to be cached are excluded from saving
                            ' through SaveAllowed.
                            If Not NewActStore.ExchangeIsCached Then
                                NewActStore.DontSaveHere = True
                            End If
                        End If

                        ' AccountAddress is always empty on a fresh ActiveStore, so this branch
                        ' always runs; a store without an account keeps "".
                        If NewActStore.AccountAddress = "" Then
                            lh &= "2"
                            If .StoreAccount Is Nothing Then
                                NewActStore.AccountAddress = ""
                            Else
                                NewActStore.AccountAddress = GetSMTPAddress(.StoreAccount)
                            End If
                        End If

                        ' Set only while still empty, so the first store matching the default
                        ' store's EntryID wins and later calls keep it.
                        If pM2FDefaultStoreID = "" Then
                            If .EntryID = RDO_S().Stores.DefaultStore.EntryID Then
                                pM2FDefaultStoreID = NewActStore.StoreID
                                LogValue("M2FDefaultStoreID", CStr(pM2FDefaultStoreID.GetHashCode))
                            End If
                        End If
                    End With
                    LogValue("  RStore.Account.DontSaveHere", NewActStore.DontSaveHere.ToString)
                    LogValue("  RStore.Account.Address", NewActStore.AccountAddress)
                    MyStores.Add(NewActStore)
                    lh &= "3"
                Catch ex As Exception
                    LogError("Stores " & i.ToString & " (" & lh & ") error: " & ex.Message, CStr(ex.HResult))
                Finally
                    ' Runs on every path, including Continue For and errors, so a half-filled
                    ' store from a failed iteration is never added later.
                    NewActStore = Nothing
                End Try
            Next RStore

            LogMessage("----------------------ACCOUNTS----------------------", CLogger.LogCommandType.StandardLog_Command)
            Dim j As Integer = 0

            For n As Integer = 0 To AllAccounts.Count - 1
                j += 1
                LogValue("RAccount.Name (" & (n + 1).ToString & ")", AllAccounts(n).Name)
                LogValue("  RAccount.AccountType", AllAccounts(n).AccountType)
                LogValue("  RAccount.SMTPAddress", AllAccounts(n).SMTPAddress)
                LogValue("  RAccount.IsDefaultAccount", AllAccounts(n).IsDefaultAccount.ToString)
                LogValue("  RAccount.ID", AllAccounts(n).ID.ToString)
                LogValue("  RAccount.IsHotmail", AllAccounts(n).IsHotmail.ToString)
                LogValue("  RAccount.IsExchange", AllAccounts(n).IsExchange.ToString)
                If AllAccounts(n).IsExchange Then
                    LogValue("  RAccount.ExchangeName", AllAccounts(n).ExchangeName)
                    LogValue("  RAccount.IsCached", AllAccounts(n).IsCached.ToString)
                    LogValue("  RAccount.IsArchive", AllAccounts(n).IsArchive.ToString)
                End If
                LogValue("  RAccount.StorePath", AllAccounts(n).StorePath)
                LogValue("  RAccount.StoreID", AllAccounts(n).StoreID)
                LogValue("  RAccount.Hashcode", AllAccounts(n).StoreIDHashcode.ToString)
            Next

            LogMessage("----------------------------------------------------", CLogger.LogCommandType.StandardLog_Command)
            LogValue("REG.ActionOnSend", REG.ActionOnSend.ToString)
            LogValue("ContainsIMAPAccOrStore", ContainsIMAPAccOrStore.ToString)
            LogValue("x0760", x0760.ToString)
            LogValue("Add_M2F_Pst", TempStore.ToString)

            ' Removal happens after the loop; the temp store's entry already added to MyStores
            ' stays in the list.
            If TempM2FPstInProgramDir Then
                RemoveM2FStore()
            End If
            If pM2FDefaultStoreID = "" Then
                LogMessage("==> NB: Default StoreID not determined!", CLogger.LogCommandType.StandardLog_Command)
            Else
                LogHashCode(pM2FDefaultStoreID, "StoreID", False)
            End If

        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("LogAllStoresAndAccounts", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first of three values whose read does not throw: the Exchange user name, a
    ''' late-bound UserName, then Name. An empty string from an earlier source is returned as is,
    ''' not passed over.
    ''' </summary>
    Private Function GetName(ByVal RAcc As RDOAccount) As String
        Try
            If RAcc.IsExchange Then Return RAcc.CurrentUser.Name
        Catch
        End Try
        Try
            Return CObj(RAcc).UserName
        Catch
        End Try
        Try
            Return RAcc.Name
        Catch
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Unlike GetName, each fallback is tried only when the previous value is empty: account name,
    ''' then current user name, then NT account name. Nothing gives "".
    ''' </summary>
    Private Function GetAccountName(ByVal RAcc As RDOAccount) As String
        Try
            If RAcc Is Nothing Then Return ""
            Dim s As String = ""
            Try
                s = RAcc.Name
            Catch
                s = ""
            End Try
            Try
                If s = "" Then s = RAcc.CurrentUser.Name
            Catch
                s = ""
            End Try
            Try
                If s = "" Then s = RAcc.CurrentUser.NTAccountName
            Catch
                s = ""
            End Try
            Return s
        Catch ex As Exception
            LogError(ex.Message, "GetAccountName")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' -2 marks a missing account and -1 a failed read, so callers can tell the two apart.
    ''' </summary>
    Private Function GetAccountID(ByVal RAcc As RDOAccount) As Integer
        Dim s As Integer = -1
        Try
            If RAcc Is Nothing Then Return -2
            s = RAcc.ID
        Catch ex As Exception
            s = -1
            LogError(ex.Message, "GetAccountID")
        End Try
        Return s
    End Function


    ''' <summary>
    ''' Case-sensitive exact match on SMTP address; the first matching account's name wins,
    ''' otherwise DefaultVal.
    ''' </summary>
    Private Function GetAccName(ByVal MySMTPAddress As String,
                                ByVal DefaultVal As String,
                                ByVal Accnts As List(Of ActiveAccount)) As String
        Try
            For Each acc In Accnts
                If acc.SMTPAddress = MySMTPAddress Then
                    Return acc.Name
                End If
            Next
            Return DefaultVal
        Catch ex As Exception
            Return DefaultVal
        End Try

    End Function
    ''' <summary>
    ''' While scanning, fills AccountAddress on stores whose AccountName or StoreName equals the
    ''' account's SMTP address ignoring case, so a store named after the address becomes matchable.
    ''' Returns the first store whose AccountAddress then matches; an account without an SMTP
    ''' address returns Nothing at once. The fill-in persists in MyStores.
    ''' </summary>
    Private Function GetAccStore(ByVal Acc As ActiveAccount) As ActiveStore
        Try
            Dim mSmtpAdd As String = Acc.SMTPAddress
            If mSmtpAdd = "" Then Return Nothing

            For i As Integer = 0 To MyStores.Count - 1
                If StrComp(MyStores(i).AccountName, mSmtpAdd, CompareMethod.Text) = 0 Then
                    If MyStores(i).AccountAddress = "" Then
                        MyStores(i).AccountAddress = mSmtpAdd
                    End If
                End If

                If StrComp(MyStores(i).StoreName, mSmtpAdd, CompareMethod.Text) = 0 Then
                    If MyStores(i).AccountAddress = "" Then
                        MyStores(i).AccountAddress = mSmtpAdd
                    End If
                End If

                If StrComp(MyStores(i).AccountAddress, mSmtpAdd, CompareMethod.Text) = 0 Then Return MyStores(i)
            Next
            Return Nothing
        Catch ex As Exception
            LogError(ex.Message, "GetAccStore")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Picks the store that belongs to each account type: the delivery store for EAS and POP3, the
    ''' primary store for Exchange, the account store for HTTP, IMAP and PST. LDAP, MAPI, other and
    ''' unknown types give "", as does any exception.
    ''' </summary>
    Private Function GetStoreID(ByVal Account As RDOAccount) As String
        Try
            Select Case Account.AccountType
                Case rdoAccountType.atEAS
                    Return CType(Account, RDOEASAccount).DeliverToStore.EntryID
                Case rdoAccountType.atExchange
                    Return CType(Account, RDOExchangeAccount).PrimaryStore.EntryID
                Case rdoAccountType.atHTTP
                    Return CType(Account, RDOHTTPAccount).Store.EntryID
                Case rdoAccountType.atIMAP
                    Return CType(Account, RDOIMAPAccount).Store.EntryID
                Case rdoAccountType.atLDAP
                    Return ""
                Case rdoAccountType.atMAPI
                    Return ""
                Case rdoAccountType.atOther
                    Return ""
                Case rdoAccountType.atPOP3
                    Return CType(Account, RDOPOP3Account).DeliverToStore.EntryID
                Case rdoAccountType.atPST
                    Return CType(Account, RDOPSTAccount).Store.EntryID
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            LogError(ex.Message, "GetStoreID")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the address from the type-specific RDO account class; PST, LDAP, MAPI and other types
    ''' have no address and give "".
    ''' </summary>
    Private Function GetSMTPAddress(ByVal Account As RDOAccount) As String
        Try
            Select Case Account.AccountType
                Case rdoAccountType.atEAS
                    Return CType(Account, RDOEASAccount).Email
                Case rdoAccountType.atExchange
                    Return CType(Account, RDOExchangeAccount).User.SMTPAddress
                Case rdoAccountType.atHTTP
                    Return CType(Account, RDOHTTPAccount).SMTPAddress
                Case rdoAccountType.atIMAP
                    Return CType(Account, RDOIMAPAccount).SMTPAddress
                Case rdoAccountType.atLDAP
                    Return ""
                Case rdoAccountType.atMAPI
                    Return ""
                Case rdoAccountType.atOther
                    Return ""
                Case rdoAccountType.atPOP3
                    Return CType(Account, RDOPOP3Account).SMTPAddress
                Case rdoAccountType.atPST
                    Return ""
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            LogError(ex.Message, "GetSMTPAddress")
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Only EAS and Exchange accounts yield a path (their OST file); every other type gives "".
    ''' </summary>
    Private Function GetAccountPath(ByVal Account As RDOAccount) As String
        Try
            If Account Is Nothing Then Return ""
            Select Case Account.AccountType
                Case rdoAccountType.atEAS
                    Return CType(Account, RDOEASAccount).OstPath
                Case rdoAccountType.atExchange
                    Return CType(Account, RDOExchangeAccount).PrimaryStore.OstPath
                Case rdoAccountType.atHTTP
                    Return ""
                Case rdoAccountType.atIMAP
                    Return ""
                Case rdoAccountType.atLDAP
                    Return ""
                Case rdoAccountType.atMAPI
                    Return ""
                Case rdoAccountType.atOther
                    Return ""
                Case rdoAccountType.atPOP3
                    Return ""
                Case rdoAccountType.atPST
                    Return ""
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            LogError(ex.Message, "GetAccountPath")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Tries the sources in a fixed order and returns the first non-empty path: OstPath for a
    ''' primary Exchange mailbox, OstPath through the public-folders class for a delegate mailbox,
    ''' OstPath through the general Exchange class, a late-bound pstpath, the mailbox OstPath again,
    ''' then a late-bound ostpath. Each step's exception is caught and only empties RetVal. The lh
    ''' letters record which steps ran and are logged when nothing is found.
    ''' </summary>
    Private Function GetStorePath(ByVal RStore As RDOStore) As String

        Dim RetVal As String = ""
        Dim lh As String = "a"
        Dim Kind As TxStoreKind
        Dim KindKnown As Boolean = False
        Try
            Kind = RStore.StoreKind
            KindKnown = True
        Catch
        End Try
        Try
            If KindKnown AndAlso Kind = TxStoreKind.skPrimaryExchangeMailbox Then
                'Stel over van Cached Exchange naar Remote Mailbox
                Try
                    lh &= "b"
                    RetVal = CType(RStore, RDOExchangeMailboxStore).OstPath
                Catch ex As Exception
                    lh &= "c"
                    RetVal = ""
                End Try
            End If

            ' Each early return stops the later late-bound reads once a path is known.
            If RetVal <> "" Then Return RetVal

            If KindKnown AndAlso Kind = TxStoreKind.skDelegateExchangeMailbox Then
                Try
                    lh &= "d"
                    RetVal = CObj(CType(RStore, RDOExchangePublicFoldersStore)).OstPath
                Catch ex As Exception
                    lh &= "e"
                    RetVal = ""
                End Try
            End If

            If RetVal <> "" Then Return RetVal

            If RetVal = "" AndAlso KindKnown AndAlso (Kind = TxStoreKind.skPrimaryExchangeMailbox _
                            Or Kind = TxStoreKind.skDelegateExchangeMailbox) Then
                Try
                    lh &= "f"
                    RetVal = CObj(CType(RStore, RDOExchangeStore)).OstPath
                Catch ex As Exception
                    lh &= "g"
                    RetVal = ""
                End Try
            End If

            If RetVal <> "" Then Return RetVal

            'Dit is voor alle andere stores
            Try
                lh &= "h"
                RetVal = CObj(RStore).pstpath
            Catch ex As Exception
                lh &= "i"
                RetVal = ""
            End Try

            If RetVal <> "" Then Return RetVal

            ' For non-Exchange stores this cast throws and RetVal becomes "", leaving the
            ' late-bound ostpath read below as the last source.
            Try
                lh &= "4"
                RetVal = CType(RStore, RDOExchangeMailboxStore).OstPath
            Catch ex As Exception
                lh &= "5"
                RetVal = ""
            End Try

            Try
                lh &= "j"
                If RetVal = "" Then
                    RetVal = CObj(RStore).ostpath
                End If
            Catch ex As Exception
                lh &= "k"
                RetVal = ""
            End Try

            If RetVal = "" Then
                LogMessage("GetStorePath <empty> (" + lh + ")", CLogger.LogCommandType.StandardLog_Command)
            End If
            Return RetVal
        Catch ex As Exception
            LogError(ex.Message, "GetStorePath (" + lh + ")")
            Return RetVal
        End Try
    End Function


    ''' <summary>
    ''' Prefers the delivery store's PST path and falls back to its OST path; Like "" is True only
    ''' for an empty string.
    ''' </summary>
    Private Function RAccPath(ByVal RAcc As RDOAccount) As String
        Try
            Dim RetVal As String = RAccPstPath(RAcc)
            If RetVal Like "" Then
                RetVal = RAccOstPath(RAcc)
            End If

            Return RetVal
        Catch ex As Exception
            LogError(ex.Message, "RAccPath")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads late-bound from DeliverToStore; accounts without a delivery folder, and any exception,
    ''' give "".
    ''' </summary>
    Private Function RAccPstPath(ByVal RAcc As RDOAccount) As String
        Try
            If RAcc Is Nothing Then Return ""
            If Not ContainsDeliverToFolder(RAcc) Then Return ""
            Return CObj(RAcc).DeliverToStore.PstPath
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' OST counterpart of RAccPstPath with the same guards.
    ''' </summary>
    Private Function RAccOstPath(ByVal RAcc As RDOAccount) As String
        Try
            If RAcc Is Nothing Then Return ""
            If Not ContainsDeliverToFolder(RAcc) Then Return ""
            Return CObj(RAcc).DeliverToStore.OstPath
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Display name of the account's delivery store; errors are logged and give "".
    ''' </summary>
    Private Function RAccName(ByVal RAcc As RDOAccount) As String
        Try
            If RAcc Is Nothing Then Return ""
            If Not ContainsDeliverToFolder(RAcc) Then Return ""
            Return CObj(RAcc).DeliverToStore.Name
        Catch ex As Exception
            LogError(ex.Message, "RAccName")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The StoreID comes from the delivery store's root folder; a missing root folder gives "".
    ''' </summary>
    Private Function RAccStoreID(ByVal RAcc As RDOAccount) As String
        Try
            If RAcc Is Nothing Then Return ""
            If Not ContainsDeliverToFolder(RAcc) Then Return ""
            If CObj(RAcc).DeliverToStore.RootFolder Is Nothing Then Return ""
            Return CObj(RAcc).DeliverToStore.RootFolder.StoreID
        Catch ex As Exception
            LogError(ex.Message, "RAccStoreID")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' True when the account's delivery store is the profile's default store; any failure gives
    ''' False.
    ''' </summary>
    Private Function RAccDefault(ByVal RAcc As RDOAccount) As Boolean
        Try
            If RAcc Is Nothing Then Return False
            If Not ContainsDeliverToFolder(RAcc) Then Return False
            Return CObj(RAcc).DeliverToStore.Default
        Catch ex As Exception
            LogError(ex.Message, "RAccDefault")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when the delivery folder has a store with a non-empty EntryID.
    ''' </summary>
    Private Function ContainsStore_EntryID(ByVal RAcc As RDOAccount) As Boolean
        Try
            If RAcc Is Nothing Then Return False
            If Not ContainsDeliverToFolder(RAcc) Then Return False
            If CObj(RAcc).DeliverToFolder.Store Is Nothing Then Return False
            If CObj(RAcc).DeliverToFolder.Store.EntryID = "" Then Return False
            Return True
        Catch ex As Exception
            LogError(ex.Message, "ContainsStore_EntryID")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DeliverToFolder is read late-bound, so account types without that member, and a Nothing
    ''' account, raise an exception that is reported as False.
    ''' </summary>
    Private Function ContainsDeliverToFolder(ByVal RAcc As RDOAccount) As Boolean
        Try
            If CObj(RAcc).DeliverToFolder Is Nothing Then Return False
            Return True
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Translates an Exchange account's ExchangeName into its SMTP address, ignoring case. A
    ''' matching non-Exchange address and an unmatched input both come back unchanged, so only the
    ''' Exchange match changes the result; the first match in AllAccounts order wins.
    ''' </summary>
    Public Function GetValidAddress(ByVal MailAddress As String) As String
        Try
            For i As Integer = 0 To AllAccounts.Count - 1
                If AllAccounts(i).IsExchange Then
                    If StrComp(AllAccounts(i).ExchangeName, MailAddress, vbTextCompare) = 0 Then
                        Return AllAccounts(i).SMTPAddress
                    End If
                Else
                    If StrComp(AllAccounts(i).SMTPAddress, MailAddress, vbTextCompare) = 0 Then
                        Return MailAddress
                    End If
                End If
            Next
            Return MailAddress
        Catch ex As Exception
            LogError(ex.Message, "GetValidAddress")
            Return MailAddress
        End Try
    End Function

    ''' <summary>
    ''' Scans the 1-based Stores collection for an exact, case-sensitive EntryID match. An unknown
    ''' ID or an error returns the default store rather than Nothing, so callers cannot tell a miss
    ''' from a hit on the default store.
    ''' </summary>
    Public Function GetStore(Store_ID As String) As RDOStore
        Try
            For i As Integer = 1 To RDO_S.Stores.Count
                If RDO_S.Stores.Item(i).EntryID = Store_ID Then
                    Return CType(RDO_S.Stores.Item(i), RDOStore)
                End If
            Next
            Return GetDefaultStore()
        Catch ex As Exception
            LogError(ex.Message, "GetStore")
            Return GetDefaultStore()
        End Try
    End Function

    Public Function GetDefaultStore() As RDOStore
        Try
            ' Nothing is returned only when reading the default store throws.
            Return CType(RDO_S.Stores.DefaultStore, RDOStore)
        Catch ex As Exception
            LogError(ex.Message, "GetDefaultStore")
            Return Nothing
        End Try
    End Function

    Public Sub LogDefaultAccount()
        Try
            ' Logs the SMTP address of the first account in mail order, the same account
            ' LogAllStoresAndAccounts flags as default.
            Dim defAcc As String = CType(RDO_S.Accounts.GetOrder(Redemption.rdoAccountCategory.acMail), RDOAccountOrderList).Item(1).CurrentUser.SMTPAddress
            LogValue("Redemption Default Account", defAcc)
        Catch ex As Exception
            LogMessage("Redemption Default Account could not be determined", CLogger.LogCommandType.StandardLog_Command)
        End Try
    End Sub

#End Region

#Region "Functions without further use"

    ''' <summary>
    ''' First case-insensitive SMTP match decides; an empty address or no match gives False.
    ''' </summary>
    Friend Function IsExchangeAccount(AccountAddress As String) As Boolean
        Try
            If AccountAddress = "" Then Return False
            For i As Integer = 0 To AllAccounts.Count - 1
                If StrComp(AllAccounts(i).SMTPAddress, AccountAddress, CompareMethod.Text) = 0 Then
                    Return AllAccounts(i).IsExchange
                End If
            Next
            Return False
        Catch ex As Exception
            LogError(ex.Message, "IsExchangeAccount")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only Exchange accounts are compared; a cached match does not stop the loop, so a later
    ''' non-cached account with the same address still returns True.
    ''' </summary>
    Friend Function IsNonCachedExchangeAccount(MailAddress As String) As Boolean
        Try
            For i As Integer = 0 To AllAccounts.Count - 1
                If AllAccounts(i).IsExchange Then
                    If StrComp(AllAccounts(i).SMTPAddress, MailAddress, CompareMethod.Text) = 0 Then
                        If AllAccounts(i).IsCached = False Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            LogError(ex.Message, "IsNonCachedExchangeAccount")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Stores missing from MyStores, and any error, count as allowed; only a known store with
    ''' DontSaveHere set returns False.
    ''' </summary>
    Friend Function SaveAllowed(Store_ID As String) As Boolean
        Try
            For i As Integer = 0 To MyStores.Count - 1
                If MyStores(i).StoreID = Store_ID Then
                    Return Not MyStores(i).DontSaveHere
                End If
            Next
            Return True
        Catch ex As Exception
            LogError(ex.Message, "SaveAllowed")
            Return True
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Looks up the temp store by display name (file name without ".pst") and removes it from the
    ''' profile; an exception, for example when no such store exists, is only logged.
    ''' </summary>
    Friend Sub RemoveM2FStore()
        Try
            Dim TempStore As Redemption.RDOStore = CType(RDO_S.Stores(M2FTempStore.Replace(".pst", "")), Redemption.RDOStore)
            If TempStore IsNot Nothing Then
                TempStore.Remove()
            End If
        Catch ex As Exception
            LogError(ex.Message, "RemoveM2FStore")
        End Try
    End Sub

    ''' <summary>
    ''' Case-sensitive suffix match, unlike the lowercased comparison in LogAllStoresAndAccounts;
    ''' returns the first matching store's ID or "".
    ''' </summary>
    Friend Function GetMailToFileTempStoreID() As String
        Try
            For i As Integer = 0 To MyStores.Count - 1
                If MyStores(i).StorePath <> "" Then
                    If MyStores(i).StorePath.EndsWith(M2FTempStore) Then
                        Return MyStores(i).StoreID
                    End If
                End If
            Next
            Return ""
        Catch ex As Exception
            LogError(ex.Message, "GetMailToFileTempStoreID")
            Return ""
        End Try

    End Function

#Region "Item deletion"
    ''' <summary>
    ''' Releases the item's inner objects first, collects garbage so their wrappers are finalised,
    ''' then disposes the wrapper and clears the caller's variable through ByRef.
    ''' </summary>
    Friend Sub KillM2F_Mail(ByRef EMail As M2F_Mail)
        Try
            If EMail IsNot Nothing Then
                EMail.KillAllObjects()
            End If
            CollectGarbage()
            If EMail IsNot Nothing Then
                EMail.Dispose()
            End If
            EMail = Nothing
        Catch ex As Exception
            LogError(ex.Message, "KillM2F_Item")
        End Try
    End Sub


    ''' <summary>
    ''' ReleaseComObject lowers the wrapper's reference count; the caller's variable is cleared only
    ''' if that call succeeds, because a throw skips the next line and is swallowed.
    ''' </summary>
    Friend Sub KillObject(ByRef ComObject As Object, Optional ByVal DoGarbage As Boolean = False)
        Try
            Try
                If ComObject Is Nothing Then Exit Sub
                Runtime.InteropServices.Marshal.ReleaseComObject(ComObject)
                ComObject = Nothing
            Catch

            End Try

            If DoGarbage Then CollectGarbage()
        Catch ex As Exception
            LogError(ex.Message, "KillObject [Object]")
        End Try
    End Sub

    ''' <summary>
    ''' The second Collect reclaims objects released by finalizers that ran during
    ''' WaitForPendingFinalizers; DoEvents then processes pending window messages.
    ''' </summary>
    Friend Sub CollectGarbage()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            LogError(ex.Message, "CollectGarbage")
        End Try
    End Sub

    ''' <summary>
    ''' Reading Saved serves as a probe: any exception from the wrapper is reported as False.
    ''' </summary>
    Friend Function ItemStillExists(ByVal m2f As M2F_Mail) As Boolean
        Try
            Dim ItemSaved = m2f.Saved
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Saving and valid e-mail addresses"

    ''' <summary>
    ''' Rejects empty text, text starting with "/o" in any case, and text lacking "@" or "."; the
    ''' rest must parse as a System.Net.Mail.MailAddress. Example: "a@b" fails on the missing dot
    ''' before parsing.
    ''' </summary>
    Friend Function IsValidEmailFormat(ByVal MailAddress As String) As Boolean
        Try
            If MailAddress = "" Then Return False
            If MailAddress.ToLower.StartsWith("/o") Then Return False
            If Not (MailAddress.Contains("@") And MailAddress.Contains(".")) Then Return False
            Dim Address As New System.Net.Mail.MailAddress(MailAddress)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves a mail item in stages: skip when already saved or its store is listed, otherwise
    ''' Outlook Save, then RDO SaveAs. With pSkipSave set, the Outlook stage only logs and still
    ''' exits as success. When both stages fail the user is warned and the store's hash is added to
    ''' BlackListedStores, so later saves into that store are skipped.
    ''' </summary>
    Friend Sub SaveMailItem(ByRef m2f As M2F_Mail, ByVal Origin As String)
        Dim ParentStoreID As String = ""
        Dim SaveFailed As Boolean
        Try
            ' The key is the parent folder's StoreID hash as text, the same format BlackListed
            ' compares; if it cannot be read it stays "", which BlackListed(String) never matches.
            ParentStoreID = m2f.OLMail.Parent.StoreID.GetHashCode.ToString
        Catch ex As Exception
            LogError(ex.Message, "SaveMailItem 2 > StoreIDHash")
        End Try
        SaveFailed = False
        Try
            ' Already-saved items return without touching the store.
            If m2f.OLMail.Saved Then LogMessage("[MailItem NOT saved because Saved=True / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command) : Exit Sub
            If BlackListed(ParentStoreID) Then LogMessage("[MailItem NOT saved because in list of x0315 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command) : Exit Sub

            Try
                If Not pSkipSave Then
                    ' An exception from Outlook Save is swallowed so the RDO SaveAs fallback below
                    ' runs.
                    m2f.OLMail.Save()
                    LogMessage("[MailItem saved 2 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                Else
                    LogMessage("[MailItem NOT saved 2 (SkipSave=True) / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                End If
                Exit Sub
            Catch
            End Try
            Try
                CType(m2f.oRDOMail, IRDOMail).SaveAs("", 4)
                LogMessage("[MailItem saved via RDO 2 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                Exit Sub
            Catch
                SaveFailed = True
            End Try
        Catch ex As Exception
            LogError(ex.Message, "[SaveMailItem 2 / " & Origin & "]")
            SaveFailed = True
        End Try


        If SaveFailed Then
            LogMessage("Showing user message about saving store that will be marked as readonly", CLogger.LogCommandType.StandardLog_Command)
            Try
                ' Splitting a double line break on a marker it does not contain yields a
                ' one-element array, passed as the resource string's only substitution; " (*)" is
                ' appended when the store hash could not be determined.
                MsgBox(LAN.ResString(56, ILang.ResStringType.RSErrors, Split(vbCrLf & vbCrLf, "%&^")) & IIf(ParentStoreID = "", " (*)", ""), MsgBoxStyle.Exclamation, "MailToFile")
                If Not BlackListedStores.Contains(ParentStoreID) Then
                    BlackListedStores.Add(ParentStoreID)
                    LogMessage("!! Mailitem store " & ParentStoreID & " added to list", CLogger.LogCommandType.StandardLog_Command)
                End If
            Catch ex As Exception
                LogError(ex.Message, "SaveMailItem 2 > UserMessage")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Same staged save as SaveMailItem for report items: the Outlook stage uses OLReport, while
    ''' the fallback still goes through oRDOMail and a failure lists the store the same way.
    ''' </summary>
    Friend Sub SaveReportItem(ByRef m2f As M2F_Mail, ByVal Origin As String)
        Dim ParentStoreID As String = ""
        Dim SaveFailed As Boolean
        Try
            ParentStoreID = m2f.OLReport.Parent.StoreID.GetHashCode.ToString
        Catch ex As Exception
            LogError(ex.Message, "SaveReportItem 2 > StoreIDHash")
        End Try
        SaveFailed = False
        Try
            If m2f.OLReport.Saved Then LogMessage("[ReportItem NOT saved because Saved=True / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command) : Exit Sub
            If BlackListed(ParentStoreID) Then LogMessage("[ReportItem NOT saved because in list of x0315 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command) : Exit Sub

            Try
                If Not pSkipSave Then
                    m2f.OLReport.Save()
                    LogMessage("[ReportItem saved 2 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                Else
                    LogMessage("[ReportItem NOT saved 2 (SkipSave=True) / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                End If
                Exit Sub
            Catch
            End Try
            Try
                CType(m2f.oRDOMail, IRDOMail).SaveAs("", 4)
                LogMessage("[ReportItem saved via RDO 2 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                Exit Sub
            Catch
                SaveFailed = True
            End Try
        Catch ex As Exception
            LogError(ex.Message, "[SaveReportItem 2 / " & Origin & "]")
            SaveFailed = True
        End Try


        If SaveFailed Then
            LogMessage("Showing user message about saving store that will be marked as readonly", CLogger.LogCommandType.StandardLog_Command)
            Try
                MsgBox(LAN.ResString(56, ILang.ResStringType.RSErrors, Split(vbCrLf & vbCrLf, "%&^")) & IIf(ParentStoreID = "", " (*)", ""), MsgBoxStyle.Exclamation, "MailToFile")
                If Not BlackListedStores.Contains(ParentStoreID) Then
                    BlackListedStores.Add(ParentStoreID)
                    LogMessage("!! ReportItem store " & ParentStoreID & " added to list", CLogger.LogCommandType.StandardLog_Command)
                End If
            Catch ex As Exception
                LogError(ex.Message, "SaveReportItem 2 > UserMessage")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Same staged save for meeting items through OLMeeting, with the same RDO fallback and store
    ''' listing on failure.
    ''' </summary>
    Friend Sub SaveMeetingItem(ByRef m2f As M2F_Mail, ByVal Origin As String)
        Dim ParentStoreID As String = ""
        Dim SaveFailed As Boolean
        Try
            ParentStoreID = m2f.OLMeeting.Parent.StoreID.GetHashCode.ToString
        Catch ex As Exception
            LogError(ex.Message, "SaveMeetingItem 2 > StoreIDHash")
        End Try

        SaveFailed = False
        Try
            If m2f.OLMeeting.Saved Then LogMessage("[MeetingItem NOT saved because Saved=True / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command) : Exit Sub
            If BlackListed(ParentStoreID) Then LogMessage("[MeetingItem NOT saved because in list of x0315 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command) : Exit Sub

            Try
                If Not pSkipSave Then
                    m2f.OLMeeting.Save()
                    LogMessage("[MeetingItem saved 2 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                Else
                    LogMessage("[MeetingItem NOT saved 2 (SkipSave=True) / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                End If
                Exit Sub
            Catch
            End Try

            Try
                CType(m2f.oRDOMail, IRDOMail).SaveAs("", 4)
                LogMessage("[MeetingItem saved via RDO 2 / " & Origin & "]", CLogger.LogCommandType.StandardLog_Command)
                Exit Sub
            Catch
                SaveFailed = True
            End Try
        Catch ex As Exception
            LogError(ex.Message, "[SaveMeetingItem 2 / " & Origin & "]")
            SaveFailed = True
        End Try

        If SaveFailed Then
            LogMessage("Showing user message about saving store that will be marked as readonly", CLogger.LogCommandType.StandardLog_Command)
            Try
                MsgBox(LAN.ResString(56, ILang.ResStringType.RSErrors, Split(vbCrLf & vbCrLf, "%&^")) & IIf(ParentStoreID = "", " (*)", ""), MsgBoxStyle.Exclamation, "MailToFile")
                If Not BlackListedStores.Contains(ParentStoreID) Then
                    BlackListedStores.Add(ParentStoreID)
                    LogMessage("!! MeetingItem store " & ParentStoreID & " added to list", CLogger.LogCommandType.StandardLog_Command)
                End If
            Catch ex As Exception
                LogError(ex.Message, "SaveMeetingItem 2 > UserMessage")
            End Try

        End If
    End Sub


    ''' <summary>
    ''' Compares the store EntryID hash of the item's RDO object; an empty list answers False
    ''' without touching the item. On an exception it logs which link of the chain was Nothing and
    ''' returns False.
    ''' </summary>
    Friend Function BlackListed(ByVal m2f As M2F_Mail) As Boolean

        Try
            If BlackListedStores.Count = 0 Then Return False
            Return BlackListedStores.Contains(m2f.oRDOMail.Store.EntryID.GetHashCode.ToString)
        Catch ex As Exception
            LogError(ex.Message, "BlackListed [M2F_Mail]")
            LogValue("x0769 Is Nothing", (BlackListedStores Is Nothing).ToString)
            LogValue("m2f Is Nothing", (m2f Is Nothing).ToString)
            If m2f IsNot Nothing Then
                LogValue("m2f.oRDOMail Is Nothing", (m2f.oRDOMail Is Nothing).ToString)
                If m2f.oRDOMail IsNot Nothing Then
                    LogValue("m2f.oRDOMail.Store Is Nothing", (m2f.oRDOMail.Store Is Nothing).ToString)
                    If m2f.oRDOMail.Store IsNot Nothing Then
                        LogValue("m2f.oRDOMail.Store.EntryID Is Nothing", (m2f.oRDOMail.Store.EntryID Is Nothing).ToString)
                    End If
                End If
            End If

            Return False
        End Try


    End Function


    ''' <summary>
    ''' Same hash test for a bare RDOMail; errors give False.
    ''' </summary>
    Friend Function BlackListed(ByVal m2fRDO As Redemption.RDOMail) As Boolean

        Try
            If BlackListedStores.Count = 0 Then Return False
            Return BlackListedStores.Contains(m2fRDO.Store.EntryID.GetHashCode.ToString)
        Catch ex As Exception
            LogError(ex.Message, "BlackListed [RDOMail]")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Converts an Outlook object to its RDO counterpart to read the store; if that fails, falls
    ''' back to the late-bound Parent.StoreID. Both paths use the same hash-as-text key.
    ''' </summary>
    Friend Function BlackListed(ByVal m2fObject As Object) As Boolean
        Try
            If BlackListedStores.Count = 0 Then Return False


            Dim ItemStore As RDOMail = Nothing
            Try
                ItemStore = RDO_S().GetRDOObjectFromOutlookObject(m2fObject)
            Catch ex As Exception

            End Try
            If ItemStore Is Nothing Then
                If m2fObject.Parent Is Nothing Then
                    LogValue("m2fObject.Parent Is Nothing [BlackListed Object]", "True")
                    Return False
                Else
                    Return BlackListedStores.Contains(m2fObject.Parent.StoreID.GetHashCode.ToString)
                End If
            End If

            Return BlackListedStores.Contains(ItemStore.Store.EntryID.GetHashCode.ToString)
        Catch ex As Exception
            LogError(ex.Message, "BlackListed [Object]")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' An empty hash is never listed, which covers the "" key that the Save*Item routines use when
    ''' the store hash could not be read.
    ''' </summary>
    Friend Function BlackListed(ByVal strHash As String) As Boolean

        Try
            If BlackListedStores.Count = 0 Then Return False
            If strHash = "" Then Return False
            Return BlackListedStores.Contains(strHash)
        Catch ex As Exception
            LogError(ex.Message, "BlackListed [Hash]")
            Return False
        End Try
    End Function

#End Region

End Module
