Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices

''' <summary>
''' Shares one set of WinINet handles and a 13-entry shift table across its methods. InternetReady
''' opens the session that GetInternetFile needs. GetUpdateInfo builds and encrypts a status record,
''' then sends it through ReadURI.
''' </summary>
Module Update
    ''' <summary>
    ''' ANSI WinINet entry points called by InternetReady and GetInternetFile; each handle is passed
    ''' around as Long.
    ''' </summary>
    Private Declare Function InternetConnect Lib "wininet.dll" Alias "InternetConnectA" (ByVal hInternetSession As Long, ByVal sServerName As String, ByVal nServerPort As Integer, ByVal sUsername As String, ByVal sPassword As String, ByVal lService As Long, ByVal lFlags As Long, ByVal lContext As Long) As Long
    Private Declare Function HttpOpenRequest Lib "wininet.dll" Alias "HttpOpenRequestA" (ByVal hHttpSession As Long, ByVal sVerb As String, ByVal sObjectName As String, ByVal sVersion As String, ByVal sReferer As String, ByVal something As Long, ByVal lFlags As Long, ByVal lContext As Long) As Long
    Private Declare Function HttpSendRequest Lib "wininet.dll" Alias "HttpSendRequestA" (ByVal hHttpRequest As Long, ByVal sHeaders As String, ByVal lHeadersLength As Long, ByVal sOptional As String, ByVal lOptionalLength As Long) As Integer
    Private Declare Function InternetOpen Lib "wininet.dll" Alias "InternetOpenA" (ByVal sAgent As String, ByVal lAccessType As Long, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Long) As Long
    Private Declare Function HttpQueryInfo Lib "wininet.dll" Alias "HttpQueryInfoA" (ByVal hHttpRequest As Integer, ByVal lInfoLevel As Integer, ByVal sBuffer As String, ByRef lBufferLength As Integer, ByRef lIndex As Integer) As Integer
    Private Declare Function InternetReadFile Lib "wininet.dll" (ByVal hFile As Long, sBuffer As String, ByVal lNumBytesToRead As Long, lNumberOfBytesRead As Long) As Integer
    Private Declare Function InternetSetOptionStr Lib "wininet.dll" Alias "InternetSetOptionA" (ByVal hInternet As Long, ByVal lOption As Long, ByVal sBuffer As String, ByVal lBufferLength As Long) As Integer
    Private Declare Function InternetCloseHandle Lib "wininet.dll" (ByVal hInet As Long) As Integer
    Private Declare Function HttpAddRequestHeaders Lib "wininet.dll" Alias "HttpAddRequestHeadersA" (ByVal hHttpRequest As Long, ByVal sHeaders As String, ByVal lHeadersLength As Long, ByVal lModifiers As Long) As Integer

    ''' <summary>
    ''' Sets the connect, receive and send timeouts on the request handle in GetInternetFile, each
    ''' with a buffer length of 4.
    ''' </summary>
    <DllImport("wininet.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
    Public Function InternetSetOption(ByVal hInternet As IntPtr, ByVal dwOption As Int32, ByVal lpBuffer As IntPtr, ByVal dwBufferLength As Int32) As Boolean
    End Function

    ''' <summary>
    ''' Called once in GetInternetFile with INTERNET_OPTION_VERSION; its result is not checked, and
    ''' the function carries on either way.
    ''' </summary>
    <DllImport("wininet.dll", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Function InternetQueryOption(ByVal hInternet As IntPtr, ByVal dwOption As UInteger, ByVal lpBuffer() As Char, ByRef lpdwBufferLength As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The agent string that InternetReady hands to InternetOpen.
    ''' </summary>
    Const scUserAgent As String = "MailToFile"
    ' Internet Constants
    Const INTERNET_OPTION_PROXY_USERNAME = 43
    Const INTERNET_OPTION_PROXY_PASSWORD = 44
    Const INTERNET_OPEN_TYPE_PRECONFIG = 0   ' Use registry setting
    Const INTERNET_DEFAULT_FTP_PORT = 21      ' Default FTP Port
    Const INTERNET_DEFAULT_GOPHER_PORT = 70      ' Default Gopher Port
    Const INTERNET_DEFAULT_HTTP_PORT = 80      ' Default HTTP Port
    Const INTERNET_DEFAULT_HTTPS_PORT = 443     ' Default HTTPS Port
    Const INTERNET_DEFAULT_SOCKS_PORT = 1080    ' Default Socks Port
    Const INTERNET_OPTION_CONNECT_TIMEOUT = 2
    Const INTERNET_OPTION_RECEIVE_TIMEOUT = 6
    Const INTERNET_OPTION_SEND_TIMEOUT = 5
    Const INTERNET_OPTION_USERNAME = 28
    Const INTERNET_OPTION_PASSWORD = 29
    Const INTERNET_SERVICE_HTTP = 3
    ''' <summary>
    ''' ORed with INTERNET_FLAG_KEEP_CONNECTION in HttpOpenRequest so each GET goes to the server
    ''' rather than a cached copy.
    ''' </summary>
    Const INTERNET_FLAG_RELOAD = &H80000000
    Const INTERNET_OPTION_SECURITY_FLAGS = 31
    Const SECURITY_FLAG_IGNORE_UNKNOWN_CA = &H100
    Const INTERNET_FLAG_IGNORE_CERT_CN_INVALID = &H1000       ' bad common name in X509 Cert.
    Const INTERNET_FLAG_IGNORE_CERT_DATE_INVALID = &H2000       ' expired X509 Cert.

    Const INTERNET_FLAG_KEEP_CONNECTION = &H400000
    Const INTERNET_FLAG_SECURE = &H800000   '  use PCT/SSL if applicable (HTTPS)
    Const INTERNET_SERVICE_FTP = 1
    Const INTERNET_SERVICE_GOPHER = 2

    'HttpQueryInfo
    Const HTTP_QUERY_CONTENT_TYPE = 1
    Const HTTP_QUERY_CONTENT_LENGTH = 5
    Const HTTP_QUERY_EXPIRES = 10
    Const HTTP_QUERY_LAST_MODIFIED = 11
    Const HTTP_QUERY_PRAGMA = 17
    Const HTTP_QUERY_VERSION = 18
    Const HTTP_QUERY_STATUS_CODE = 19
    Const HTTP_QUERY_STATUS_TEXT = 20
    Const HTTP_QUERY_RAW_HEADERS = 21
    Const HTTP_QUERY_RAW_HEADERS_CRLF = 22
    Const HTTP_QUERY_FORWARDED = 30
    Const HTTP_QUERY_SERVER = 37
    Const HTTP_QUERY_USER_AGENT = 39
    Const HTTP_QUERY_SET_COOKIE = 43
    Const HTTP_QUERY_REQUEST_METHOD = 45

    ''' <summary>
    ''' Compared with the numeric status that HttpQueryInfo returns in GetInternetFile, to choose
    ''' which pair of credentials is set on the request.
    ''' </summary>
    Const HTTP_STATUS_DENIED = 401
    Const HTTP_STATUS_PROXY_AUTH_REQ = 407

    Const HTTP_QUERY_FLAG_REQUEST_HEADERS = &H80000000
    ''' <summary>
    ''' Makes HttpQueryInfo write the status code as a number into lReturnCode rather than as text.
    ''' </summary>
    Const HTTP_QUERY_FLAG_NUMBER = &H20000000

    Const INTERNET_OPTION_VERSION = 40

    ' HttpAddRequestHeaders constants
    Const HTTP_ADDREQ_FLAG_ADD_IF_NEW = &H10000000
    ''' <summary>
    ''' GetInternetFile combines ADD with REPLACE, so a header already on the request is replaced
    ''' rather than duplicated.
    ''' </summary>
    Const HTTP_ADDREQ_FLAG_ADD = &H20000000
    Const HTTP_ADDREQ_FLAG_REPLACE = &H80000000

    ''' <summary>
    ''' Set by InternetReady and read by GetInternetFile, which returns "" while it is still 0; each
    ''' InternetReady call overwrites it.
    ''' </summary>
    Dim hInternetSession As Long
    Dim hInternetConnect As Long
    Dim hHttpOpenRequest As Long

    ''' <summary>
    ''' Thirteen entries, indices 0 to 12, to match the Tel Mod 13 index used in Encrypt and
    ''' Decrypt.
    ''' </summary>
    Dim cArray(12) As Integer

    ''' <summary>
    ''' Returns True only when the user setting NoUpdates reads "true" or the lookup throws; every
    ''' other value, including a missing one, gives False.
    ''' </summary>
    Public Function UpdateChecked() As Boolean
        Try
            LogMethod("UpdateChecked", True)

            ' The value is lowercased before the test, so "True" and "TRUE" also count; a missing
            ' value falls back to "false".
            If GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "NoUpdates", "false").ToLower = "true" Then 'Default
                Return True
            Else
                LogValue("Return value", "Always False")
                Return False
            End If
        Catch ex As Exception
            LogError(ex.Message, "")
            ' A failed lookup is treated the same as NoUpdates being set.
            Return True
        Finally
            LogMethod("UpdateChecked", False)
        End Try
    End Function

    Public Function InternetReady() As Boolean
        Try
            ' Each call opens a new session, and the result is True exactly when the returned
            ' handle is non-zero.
            hInternetSession = InternetOpen(scUserAgent, INTERNET_OPEN_TYPE_PRECONFIG, Nothing, Nothing, 0)
            LogValue("InternetReady", (hInternetSession <> 0).ToString)
            Return hInternetSession <> 0
        Catch ex As Exception
            LogError(ex.Message, "InternetReady")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a "#@#"-separated status record and encrypts it. It then makes four ReadURI requests:
    ''' a license check, the record sent to two hosts, and a plain file read. The first line of a
    ''' reply is taken as the version and the rest as the message; both are only logged.
    ''' </summary>
    Public Sub GetUpdateInfo(ByVal AppVersion As String,
                             AccountInfo As String,
                             Optional ByVal ExtraLine As String = "",
                             Optional ByVal LimitedLogging As Boolean = False)

        ' Gains one letter per stage reached, so a logged value such as "abcd" shows how far the
        ' method got before an exception.
        Dim ProcessStep As String = "a"
        ' The log is muted around the reads below and unmuted only for their result: the caller's
        ' state comes back at the end.
        Dim LoggingMuted As Boolean = LogMuted
        Try
            Dim MessageInfo As String = ""
            Dim MessageName As String = ""
            Dim M2FMessage As String = ""
            Dim M2FResult As String = ""
            Dim M2FURL As String = ""
            Dim idx As Integer = 0
            Dim M2FVersion As String = ""
            ' Default message; it is replaced only when a server reply is split into version and
            ' message below.
            Dim M2FMessThx As String = LanReg.LAN.ResString(95, ILang.ResStringType.RSMsgBoxes, Nothing)

            LogMethod("GetUpdateInfo", True)
            ' With LimitedLogging the log stays muted for the whole run; the Finally block
            ' restores the caller's setting either way.
            If LimitedLogging Then LogMuted = True

            'De huidige Outlook user ophalen (waar MTF mee draait)
            Dim LoggedInAs As String = FCBewaar.UserName()

            ' Each field ends with "#@#", so the server can split the record on that marker after
            ' decrypting it.
            MessageInfo = "[XL] " & AccountInfo & "#@#"
            If AccountInfo <> "" Then
                ' The user field is added only for a non-empty AccountInfo that contains the
                ' current user name; an empty user name is contained in any string, so that case
                ' adds "User: #@#".
                If AccountInfo.Contains(LoggedInAs) Then
                    MessageInfo &= "User: " & LoggedInAs & "#@#" 'Account optie hieronder
                End If
            End If
            MessageInfo &= GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "RegINaam", "") & "#@#" 'RegNaam
            MessageInfo &= GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "RegRCode", "") & "#@#" 'RegRCode
            MessageInfo &= LanReg.REG.EmailCounter & "#@#" 'EmailCounter
            MessageInfo &= AppVersion & "#@#" 'Current M2F Version

            ProcessStep &= "b"
            MessageInfo &= M2FLicenseString()
            MessageInfo &= "#@#"

            MessageInfo &= "ii" & FolderBrowseInfo()
            MessageInfo &= "#@#"

            ' x0787 is filled from DebugMode only while it is empty, so a value set earlier is
            ' kept.
            If x0787 = "" Then x0787 = CStr(IIf(LanReg.REG.DebugMode, "Aan", "Uit"))
            MessageInfo &= x0787 'Logging aan/uit
            MessageInfo &= "#@#"
            MessageInfo &= NETFWInfo()
            MessageInfo &= "#@#"
            MessageInfo &= M2FLib.GetOSVersion() & "-" & x0203(False, False, False) & "-" & x0768
            MessageInfo &= "#@#"

            ProcessStep &= "c"
            MessageInfo &= LanguageModule.LangInfo(x0198(False, False, False), OutlookLanguageID(True)) & "-" & M2FLanguage(False)
            MessageInfo &= "#@#"

            MessageInfo &= FileOpenCounter()
            MessageInfo &= "#@#"

            ' Eerste letter van de tegenhakende melding toevoegen (3 mogelijk)
            '  G           M            V
            ' Gereed      Mailen     Verwerken
            MessageInfo &= Left(CStr(LanReg.REG.ActionOnSend), 1)
            MessageInfo &= "#@#"

            ' Like with an empty pattern matches only the empty string, so any other x0795 value
            ' is sent after the "<pw>" marker.
            If x0795 Like "" Then
                ProcessStep &= "d"
                MessageInfo &= "<No pw>"
            Else
                ProcessStep &= "e"
                MessageInfo &= "<pw>" & x0795
            End If
            MessageInfo &= "#@#"

            ' The previous field already ended with "#@#", so ExtraLine "abc" makes the record end
            ' in "#@##@#abc", with an empty field between.
            If Not ExtraLine Like "" Then
                MessageInfo &= "#@#" & ExtraLine
            End If
            ' Shows the plain record, before encryption, only when the CheckUpdateShow setting is
            ' on.
            If M2FRegSetting("CheckUpdateShow", False) Then MsgBox(MessageInfo, vbInformation, "Statistieken")

            ProcessStep &= "f"
            ' From here on only the encrypted form of the record is placed in URLs.
            MessageInfo = Encrypt(MessageInfo)

            ProcessStep &= "g"
            ' The language code is part of the file name: a code of EN gives
            ' Mailtofile_Version_InformationEN.txt.
            MessageName = "Mailtofile_Version_Information" & LanReg.LAN.LanguageCode & ".txt"

            'Misschien eerst maar toch eens kijken of Internet 3.0 werkt.
            'Dus buiten de normale volgorde eerst site nummer 0 uitproberen. Als er iets uitkomt. Goed
            M2FURL = "https://www.updates.example/"
            LogValue("URL", M2FURL)
            Dim SiteNr As Integer = 0
            If SiteNr <> 0 Then
                M2FResult = GetInternetFile(M2FURL & MessageName)
            Else
                LogMessage($"ReadURI > 1 ({M2FURL})", CLogger.LogCommandType.StandardLog_Command)
                ' The license check sends only the file name plus "?CheckLicense" and passes the
                ' "1 (url)" text as the credential user name. Its reply is logged and then
                ' overwritten by the next request.
                M2FResult = ReadURI(M2FURL & MessageName & "?CheckLicense", $"1 ({M2FURL})", "")
            End If
            LogValue($"RetInfo from {M2FURL}", M2FResult)

            ' The encrypted record goes into the query string inside CheckUpdate( ), and the same
            ' text is sent to both hosts below.
            M2FMessage = "?CheckUpdate(" & MessageInfo & ")"

            ProcessStep &= "h"
            If SiteNr <> 0 Then
                M2FResult = GetInternetFile(M2FURL & MessageName & M2FMessage)
            Else
                LogMessage($"ReadURI > 2 ({M2FURL})", CLogger.LogCommandType.StandardLog_Command)
                M2FResult = ReadURI(M2FURL & MessageName & M2FMessage, "", "")
            End If
            LogValue($"RetInfo from {M2FURL}", M2FResult)

            ' Example: the reply "2.1" CRLF "Thanks" gives idx 4, version "2.1", and Mid$ from
            ' position 4. That substring starts at the CR, and Trim strips the CRLF to leave
            ' "Thanks". A reply with no CRLF becomes the whole version with an empty message.
            If M2FResult <> "" Then
                idx = InStr(M2FResult, vbCrLf)
                If idx > 0 Then
                    M2FVersion = Left(M2FResult, idx - 1)
                    M2FMessThx = Mid$(M2FResult, idx).Trim
                Else
                    M2FVersion = M2FResult
                    M2FMessThx = ""
                End If
            End If

            ProcessStep &= "i"
            ' Sends the same record to the second host over plain http; this reply is only logged.
            M2FURL = "http://www.mirror.example/"
            If SiteNr <> 0 Then
                M2FResult = GetInternetFile(M2FURL & MessageName & M2FMessage)
            Else
                LogMessage($"ReadURI > 3 ({M2FURL})", CLogger.LogCommandType.StandardLog_Command)
                M2FResult = ReadURI(M2FURL & MessageName & M2FMessage, "", "")
            End If
            ProcessStep &= "j"
            LogValue($"RetInfo from {M2FURL}", M2FResult)

            M2FURL = "https://www.updates.example/"
            LogMessage($"ReadURI > 4 ({M2FURL})", CLogger.LogCommandType.StandardLog_Command)
            ' Fetches the version file with no query string; only this reply decides the version
            ' and message logged at the end.
            M2FResult = ReadURI(M2FURL & MessageName, "", "")
            LogValue($"RetInfo from {M2FURL}", M2FResult)

            ' The log is unmuted for just this one message and then muted again, even if it was
            ' not muted on entry; Finally puts the caller's state back.
            If M2FResult = "" Then
                ProcessStep &= "k"
                LogMuted = False
                LogMessage($"No info returned from website! Cannot check version.", CLogger.LogCommandType.StandardLog_Command)
                LogMuted = True
            Else
                idx = InStr(M2FResult, vbCrLf)
                If idx > 0 Then
                    M2FVersion = Left(M2FResult, idx - 1)
                    M2FMessThx = Mid$(M2FResult, idx).Trim
                Else
                    M2FVersion = M2FResult
                    M2FMessThx = ""
                End If
                LogMuted = False
                LogValue("Version", M2FVersion)
                LogValue("Message", M2FMessThx)
                LogMuted = True
            End If

        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            ' Runs on success and on error, so a muted log never leaks out of this method.
            LogMuted = LoggingMuted
            LogMethod($"GetUpdateInfo ({ProcessStep})", False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends FileName and UserInfo to URL when UserInfo is given, logs the URL, and starts a
    ''' WebClient download. Failures are logged with Volgnr and the step letters reached.
    ''' </summary>
    Friend Function NewUpdateCheck(URL As String, FileName As String, Volgnr As String, Optional UserInfo As String = "") As String
        Dim sResult As String = ""
        Try
            LogMethod("NewUpdateCheck", True)

            Dim sAdd As String = "" 'Info toevoegen bij checks t/m 1.4.0
            ' With an empty UserInfo the URL is used unchanged, and FileName is not added either.
            If UserInfo <> "" Then
                sAdd = FileName & UserInfo
            End If
            URL &= sAdd
            ' A URL of 100 characters or more is logged as its first 100 characters followed by
            ' "...".
            If URL.Length < 100 Then
                LogValue("URL", URL)
            Else
                LogValue("URL [left(100)]", URL.Substring(0, 100) & "...")
            End If

            Dim ProcessStep As String = "a"
            Try
                Using wc As New System.Net.WebClient
                    ProcessStep &= "b"
                    ' Empty user name and password are set as explicit credentials on the client.
                    wc.Credentials = New NetworkCredential("", "")
                    ProcessStep &= "c"
                    wc.DownloadStringAsync(New System.Uri(URL))
                    ProcessStep &= "d"
                End Using
            Catch wex As WebException
                LogMuted = False
                LogError(wex.Message, "NewUpdateCheck > WebException " & Volgnr & " (" & ProcessStep & ")")
                LogMuted = True
            Catch ex As Exception
                LogMuted = False
                LogError(ex.Message, "NewUpdateCheck >  Exception " & Volgnr & " (" & ProcessStep & ")")
                LogMuted = True
            End Try

            Return sResult
        Catch ex As Exception
            LogError(ex.Message, "")
            Return ""
        Finally
            LogMethod("NewUpdateCheck", False)
        End Try
    End Function

    ' ------------------------ Encryption ------------------------
    ' Moet worden aangepast bij nieuwe/oude updates
    Private Sub InitCoding()
        ' Encoreer/decodeerwaarden
        cArray(0) = 5
        cArray(1) = 2
        cArray(2) = 9
        cArray(3) = 7
        cArray(4) = 6
        cArray(5) = 3
        cArray(6) = 12
        cArray(7) = 6
        cArray(8) = 1
        cArray(9) = 15
        cArray(10) = 8
        cArray(11) = 4
        cArray(12) = 13
    End Sub

    ''' <summary>
    ''' Turns each character into two hex digits, then shifts each digit's character code by a
    ''' cArray entry chosen by its position. Decrypt reverses both steps in the opposite order.
    ''' </summary>
    Private Function Encrypt(ByVal Bare As String) As String
        Dim sIn As String
        Dim sOut As String = ""
        InitCoding()

        ' Eerst omzetten in hex
        sIn = Bare
        Dim Tel As Integer
        Dim S As String
        ' Example: "Hi" becomes "4869", because H is 72 (hex 48) and i is 105 (hex 69); the hex
        ' string is twice as long as the input.
        For Tel = 1 To Len(sIn)
            S = Mid$(sIn, Tel, 1)
            sOut = sOut & Char2Hex(S)
        Next
        sIn = sOut

        ' Nu alles verschuiven/omzetten/Encoderen
        sOut = ""
        For Tel = 1 To Len(sIn)
            S = Mid$(sIn, Tel, 1)
            ' Positions start at 1, so the first digit uses cArray(1), the thirteenth uses
            ' cArray(0), and the pattern repeats every 13 characters.
            sOut = sOut & Chr(Asc(S) + cArray(Tel Mod 13))
        Next

        Return sOut
    End Function

    ''' <summary>
    ''' First subtracts the same position-based offsets that Encrypt added, then reads the result
    ''' two characters at a time as hex.
    ''' </summary>
    Private Function Decrypt(ByVal encString As String) As String
        Dim sIn As String
        Dim sDecrypted As String = ""
        InitCoding()

        'Nu alles omzetten/Dencoderen
        sIn = encString
        Dim Tel As Integer
        Dim S As String
        For Tel = 1 To Len(sIn)
            S = Mid$(sIn, Tel, 1)
            ' InitCoding runs just above, so the offsets always match the ones Encrypt used,
            ' provided the table is the same for both.
            sDecrypted = sDecrypted & Chr(Asc(S) - cArray(Tel Mod 13))
        Next

        'En nu omzetten in hex
        sIn = sDecrypted
        sDecrypted = ""
        ' With an odd length the last Mid$ returns one character, which Hex2Dec turns into 95.
        For Tel = 1 To Len(sIn) Step 2
            S = Mid$(sIn, Tel, 2)
            sDecrypted = sDecrypted & Chr(Hex2Dec(S))
        Next

        Return sDecrypted
    End Function

    ''' <summary>
    ''' Reads exactly two hex digits in either case and returns 95 for any other input. Example:
    ''' "4f" gives 4*16 + 15 = 79.
    ''' </summary>
    Private Function Hex2Dec(ByVal HexValue As String) As Integer
        Dim Retval As Integer
        Dim S As Integer

        If Len(HexValue) <> 2 Then Return 95

        S = Asc(UCase$(Left$(HexValue, 1)))
        If S >= 48 And S <= 57 Then
            Retval = (S - 48) * 16
        Else
            If S >= 65 And S <= 70 Then
                ' Subtracting 55 maps A to 10 through F to 15.
                Retval = (S - 55) * 16
            Else
                Return 95
            End If
        End If

        S = Asc(UCase$(Right$(HexValue, 1)))
        If S >= 48 And S <= 57 Then
            Retval = Retval + S - 48
        Else
            If S >= 65 And S <= 70 Then
                Retval = Retval + S - 55
            Else
                Return 95
            End If
        End If
        Hex2Dec = Retval
    End Function

    ''' <summary>
    ''' Only codes from 16 to 255 give two digits. Example: a code of 10 gives "A", which is
    ''' replaced by Hex(95) = "5F"; a code above 255 is replaced the same way.
    ''' </summary>
    Private Function Char2Hex(ByVal c As String) As String
        ' Converteerd een bepaald karakter van de string naar Hexcode.
        ' Levert 95 (_) op als de conversie niet kan plaatsvinden.
        Dim ch As String

        ch = Hex(Asc(c))
        If Len(ch) <> 2 Then
            ch = Hex(95)
        End If
        Return ch
    End Function

    ''' <summary>
    ''' Downloads a URL given without a scheme over HTTP on port 80 through WinINet, and returns the
    ''' body or "" on any failure. It needs InternetReady to have set hInternetSession first.
    ''' </summary>
    Private Function GetInternetFile(ByVal URL As String) As String
        Dim sPending As String
        Dim sBuffer As String
        Dim lNumberOfBytesRead As Long
        Dim lFlags As Long

        Dim lReturnCode As Long
        Dim ProcessStep As String = "a"
        Try
            Dim bDoLoop As Boolean
            Dim S As String
            Dim lHeadersLength As Long

            Dim lCheck As Integer
            Dim lBufferLength As Long
            Dim lTo As Long
            Dim lBuffer() As Char = Nothing

            ' Without a session from InternetReady no request is attempted.
            If hInternetSession = 0 Then
                ProcessStep &= "y"
                Return ""
            End If

            ProcessStep &= "b"
            'Controleren of het huidige Windows versie internet ondersteunt.
            InternetQueryOption(hInternetSession, INTERNET_OPTION_VERSION, lBuffer, Len(lBuffer))

            ProcessStep &= "c"
            lTo = INTERNET_DEFAULT_HTTP_PORT
            lFlags = 0

            'set up an HTTP session
            hInternetConnect = InternetConnect(hInternetSession, CheckUrl(URL), lTo, "", "", INTERNET_SERVICE_HTTP, 0, 0)

            ProcessStep &= "d"
            'make sure we got a valid connect handle
            If hInternetConnect > 0 Then
                ProcessStep &= "e"
                S = vbNullString
                lHeadersLength = 0

                'create an http GET request
                hHttpOpenRequest = HttpOpenRequest(hInternetConnect, "GET", GetUrlObject(URL), "HTTP/1.0", vbNullString, 0, INTERNET_FLAG_RELOAD Or INTERNET_FLAG_KEEP_CONNECTION Or lFlags, 0)

                ProcessStep &= "f"
                If hHttpOpenRequest <> 0 Then
                    ProcessStep &= "g"
                    'send the request
                    Dim sHeader As String = "Accept-Language: en" & vbCrLf
                    lCheck = HttpAddRequestHeaders(hHttpOpenRequest, sHeader, Len(sHeader), HTTP_ADDREQ_FLAG_ADD Or HTTP_ADDREQ_FLAG_REPLACE)
                    ProcessStep &= "h"
                    sHeader = "Connection: Keep-Alive" & vbCrLf
                    lCheck = HttpAddRequestHeaders(hHttpOpenRequest, sHeader, Len(sHeader), HTTP_ADDREQ_FLAG_ADD Or HTTP_ADDREQ_FLAG_REPLACE)

                    ProcessStep &= "i"
                    ' The same 2000 value is applied to the connect, receive and send timeouts.
                    Dim TimeoutValue As Long = 2000
                    lCheck = InternetSetOption(hHttpOpenRequest, INTERNET_OPTION_CONNECT_TIMEOUT, TimeoutValue, 4)
                    ProcessStep &= "j"
                    lCheck = InternetSetOption(hHttpOpenRequest, INTERNET_OPTION_RECEIVE_TIMEOUT, TimeoutValue, 4)
                    ProcessStep &= "k"
                    lCheck = InternetSetOption(hHttpOpenRequest, INTERNET_OPTION_SEND_TIMEOUT, TimeoutValue, 4)

                    ProcessStep &= "l"
                    Dim cx As Integer = 0
                    ' The loop runs with cx from 0 to 10, so the request is sent up to 11 times;
                    ' credentials set after a 401 or 407 take effect on the next send.
                    Do
                        lCheck = HttpSendRequest(hHttpOpenRequest, vbNullString, 0, S, lHeadersLength)

                        ProcessStep &= "m"
                        ' Not binds only to (lCheck = 1), so this returns "" when the send failed
                        ' with last DLL error 12045. The branch below returns "" for any other
                        ' failed send.
                        If Not (lCheck = 1) And (Err.LastDllError = 12045) Then
                            ProcessStep &= "n"
                            Return ""
                        Else
                            'make sure the http send request succeeded
                            If Not lCheck Then
                                ProcessStep &= "v"
                                Return ""
                            End If

                            ProcessStep &= "p"
                            lBufferLength = Len(lReturnCode)
                            HttpQueryInfo(hHttpOpenRequest, HTTP_QUERY_STATUS_CODE Or HTTP_QUERY_FLAG_NUMBER, lReturnCode, lBufferLength, 0)
                            ProcessStep &= "q"
                            ' A 401 sets server credentials and a 407 sets proxy credentials on
                            ' the request handle; any other status leaves it unchanged.
                            Select Case lReturnCode
                                Case HTTP_STATUS_DENIED ' If the status code indicates Access Denied,
                                    ProcessStep &= "t"
                                    lCheck = InternetSetOptionStr(hHttpOpenRequest, INTERNET_OPTION_USERNAME, "IUSR_WEBHOST1", Len("IUSR_WEBHOST1") + 1)
                                    ProcessStep &= "u"
                                    lCheck = InternetSetOptionStr(hHttpOpenRequest, INTERNET_OPTION_PASSWORD, "IUSR_WEBHOST1", Len("IUSR_WEBHOST1") + 1)

                                Case HTTP_STATUS_PROXY_AUTH_REQ ' If the status code indicates HTTP_STATUS_PROXY_AUTH_REQ (requires proxy authorization)
                                    ProcessStep &= "r"
                                    lCheck = InternetSetOptionStr(hHttpOpenRequest, INTERNET_OPTION_PROXY_USERNAME, "IUSR_WEBHOST1", Len("IUSR_WEBHOST1") + 1)
                                    ProcessStep &= "s"
                                    lCheck = InternetSetOptionStr(hHttpOpenRequest, INTERNET_OPTION_PROXY_PASSWORD, "IUSR_WEBHOST1", Len("IUSR_WEBHOST1") + 1)
                            End Select
                        End If
                        cx += 1
                    Loop While cx <= 10

                    bDoLoop = True
                    sBuffer = New String(" ", 2048)
                    sPending = ""

                    'keep reading data until there are no bytes left
                    Do While bDoLoop
                        ProcessStep &= "z"
                        sBuffer = vbNullString
                        bDoLoop = InternetReadFile(hHttpOpenRequest, sBuffer, Len(sBuffer), lNumberOfBytesRead)
                        ProcessStep &= "1"
                        sPending = sPending & Left$(sBuffer, lNumberOfBytesRead)

                        If lNumberOfBytesRead = 0 Then
                            bDoLoop = False
                        End If
                        ProcessStep &= "2"
                    Loop

                    ProcessStep &= "3"
                    'We zijn klaar, we returnen de hele string (of een fout)
                    Return sPending
                Else
                    ProcessStep &= "w"
                    Return ""
                End If
            Else
                ProcessStep &= "x"
                Return ""
            End If

        Catch ex As Exception
            LogError(ex.Message, "GetInternetFile (" & ProcessStep & ")")
            Return ""
        End Try
    End Function

    Private Function CheckUrl(ByVal URL As String) As String
        ' In: www.yahoo.com/index.html
        ' Out: www.yahoo.com
        If URL Like "" Then
            Return ""
        ElseIf InStr(URL, "/") <> 0 Then
            Return Left(URL, InStr(URL, "/") - 1)
        Else
            Return URL
        End If
    End Function

    Private Function GetUrlObject(ByVal URL As String) As String
        ' In: www.yahoo.com/index.html
        ' Out: /index.html
        If InStr(URL, "/") <> 0 Then
            ' Example: "host/index.html" has length 15 and "/" at 5, so Right takes 15 - 5 + 1 =
            ' 11 characters: "/index.html".
            Return Right(URL, Len(URL) - InStr(URL, "/") + 1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The registry result is put after a fixed label, so an error text also ends up in the status
    ''' record.
    ''' </summary>
    Private Function NETFWInfo() As String
        Dim Out As String = "Highest .NET FW Version: "
        Out &= GetVersionFromRegistry()
        Return Out
    End Function

    Private Function GetVersionFromRegistry() As String
        Try
            Dim NewestVersion As String = ""
            ' OpenRemoteBaseKey with an empty machine name opens the local machine's hive.
            Using ndpKey As Microsoft.Win32.RegistryKey =
                  Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(
                    Microsoft.Win32.RegistryHive.
                      LocalMachine, "").OpenSubKey(
                        "SOFTWARE\Microsoft\NET Framework Setup\NDP\")
                For Each versionKeyName As String In ndpKey.GetSubKeyNames()
                    ' Only subkeys whose names start with "v" are examined.
                    If versionKeyName.StartsWith("v") Then
                        Dim versionKey As Microsoft.Win32.RegistryKey = ndpKey.OpenSubKey(versionKeyName)
                        Dim version As String = DirectCast(versionKey.GetValue("Version", ""), String)
                        Dim sp As String = versionKey.GetValue("SP", "").ToString
                        Dim Install As String = versionKey.GetValue("Install", "").ToString

                        ' A version key without its own Version value is searched one level
                        ' deeper, in its subkeys.
                        If version <> "" Then
                            ' Versions are compared as strings, character by character:
                            ' "4.8.03761" beats "4.0.30319", and so does "4" beat "10".
                            If version > NewestVersion Then NewestVersion = version
                        Else
                            Dim subVersionNames As String() = versionKey.GetSubKeyNames()
                            For Each subVersionName As String In subVersionNames
                                Dim subKey As Microsoft.Win32.RegistryKey = versionKey.OpenSubKey(subVersionName)
                                version = DirectCast(subKey.GetValue("Version", ""), String)
                                If version <> "" Then sp = subKey.GetValue("SP", "").ToString
                                Install = subKey.GetValue("Install", "").ToString
                                If version > NewestVersion Then NewestVersion = version
                            Next
                        End If
                    End If
                Next
            End Using
            Return NewestVersion
        Catch ex As Exception
            LogError(ex.Message, "GetVersionFromRegistry: ")
            ' The error text is returned instead of a version, so the caller always gets a string.
            Return "Error: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' When the running version differs from the CurVer setting, it clears CheckUpdate and then
    ''' stores the new CurVer. A missing CurVer counts as different.
    ''' </summary>
    Friend Sub REGCheckUpdate()
        Try
            LogMethod("REGCheckUpdate", True)

            Dim M2FVerCurrent As String = CurrentAppVersion()
            Dim M2FVerRegistry As String = GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "CurVer", "")

            LogValue("M2FVerCurrent", M2FVerCurrent)
            LogValue("M2FVerRegistry", M2FVerRegistry)

            If M2FVerCurrent <> M2FVerRegistry Then
                LogMessage("REGCheckUpdate: CheckUpdate wordt leeg gemaakt", CLogger.LogCommandType.StandardLog_Command)
                ' CheckUpdate is cleared before CurVer is written, so if the second write fails,
                ' the next start finds a mismatch again and repeats both writes.
                SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "CheckUpdate", "", Microsoft.Win32.RegistryValueKind.String)
                SetM2FRegValue(M2FRegType.MailToFile_USER_SETTINGS, "CurVer", M2FVerCurrent, Microsoft.Win32.RegistryValueKind.String)
            End If
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("REGCheckUpdate", False)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads URIName as text with the given credentials; any exception is logged and gives "".
    ''' </summary>
    Friend Function ReadURI(URIName As String, Optional UserName As String = "", Optional Password As String = "") As String
        Try
            Dim M2FResult As String = ""
            Using client As WebClient = New WebClient()
                ' ServicePointManager settings are process-wide, so this protocol choice also
                ' applies to later connections made by other code.
                ServicePointManager.SecurityProtocol = CType(3072, SecurityProtocolType)
                client.Credentials = New NetworkCredential(UserName, Password)
                ' OpenRead sends the request and returns the response stream; the reader reads it
                ' to the end before the client is disposed.
                Dim stream As Stream = client.OpenRead(New Uri(URIName))
                Using streamReader As StreamReader = New StreamReader(stream)
                    M2FResult = streamReader.ReadToEnd()
                End Using
            End Using
            Return M2FResult
        Catch wex As System.Net.WebException
            LogError(wex.Message, "ReadURI [WebException]")
            Return ""
        Catch ex As Exception
            LogError(ex.Message, "ReadURI")
            Return ""
        End Try
    End Function

End Module
