' Builds and shows a modal dialog with a licensee text block, a version text block and clickable
' labels to close it, open the license file and register or order. The constructor saves the close
' label's colour and loads captions from the language resources. Display stores the display type,
' then FillCaptions builds both text blocks, sets the register label's caption and copies the
' results into PublicValues.MailToFileValue, and then the form is shown. The register label's
' click handler decides what to do from that label's current caption, so FillCaptions has to run
' first. F12 writes a tab-separated listing for a directory tree to a log file, but only when the
' gzinfo setting is "true".
#Region "Imports"

Imports System.IO
Imports System.Windows.Forms
Imports M2FRoutines

#End Region

Public Class clsInfoScreen
#Region "Declarations"

    ''' <summary>
    ''' Chooses which captions FillCaptions builds. Display uses HelpScreen when no type is passed.
    ''' </summary>
    Public Enum InfoDisplayType
        StartScreen
        HelpScreen
        DemoTimeScreen
        DemoTimeOver
    End Enum

    ''' <summary>
    ''' Designer colour of lblClose, kept so the red hover colour can be undone.
    ''' </summary>
    Private m_ForeColor As Color
    Private m_LanguageCode As String

    Private m_LicFormFormTitle As String
    Private m_LicFormFile As String
    Private m_LicFormButton As String

#End Region

#Region "Lokale Declarations"

    Private m_LicenseFileNotFoundErrMsg As String
    Private m_LicenseeHeight As Integer
    Private m_LicenseeY As Integer
    ''' <summary>
    ''' Text for lblLicensee. Callers can set it, but FillCaptions replaces it for HelpScreen and
    ''' StartScreen, and fills it only when empty for the demo types.
    ''' </summary>
    Private m_Bovendestreep As String
    Private m_Onderdestreep As String
    ''' <summary>
    ''' Set by Display before FillCaptions reads it.
    ''' </summary>
    Private m_DType As InfoDisplayType

#End Region

#Region "Constructor"

    Public Sub New()

        ' Dit aanroepen is vereist door de Windows Form-ontwerper.
        InitializeComponent()
        ' Voeg eventuele initialisaties na de InitializeComponent()-aanroep toe.
        m_ForeColor = lblClose.ForeColor
        m_LicenseeHeight = lblLicensee.Height
        m_LicenseeY = lblLicensee.Location.Y
        ' Loads captions, messages and the license path from the resources at construction, so the
        ' form has text even before Display. FillCaptions sets several of these labels again.
        RegisterText = LanReg.LAN().ResString(118, ILang.ResStringType.RSCaptions, Nothing)
        LicenseText = LanReg.LAN().ResString(117, ILang.ResStringType.RSCaptions, Nothing)
        CloseText = LanReg.LAN().ResString(69, ILang.ResStringType.RSCaptions, Nothing)
        LanguageCode = LanReg.LAN().LanguageCode
        m_LicenseFileNotFoundErrMsg = LanReg.LAN().ResString(48, ILang.ResStringType.RSMsgBoxes, Nothing)
        LicFormFile = InteropForms.theLicenseFile()
        LicFormFormTitle = LanReg.LAN().ResString(162, ILang.ResStringType.RSCaptions, Nothing)
        LicFormButton = LanReg.LAN().ResString(163, ILang.ResStringType.RSCaptions, Nothing)
    End Sub

#End Region
    Public WriteOnly Property LicenseeText() As String
        Set(ByVal value As String)
            lblLicensee.Text = value
        End Set
    End Property

    ''' <summary>
    ''' A value set here before Display survives only for DemoTimeScreen and DemoTimeOver, and only
    ''' if it is not empty.
    ''' </summary>
    Public Property BovenDeStreep() As String
        Get
            Return m_Bovendestreep
        End Get
        Set(ByVal Value As String)
            m_Bovendestreep = Value
        End Set
    End Property


    Public Property OnderDeStreep() As String
        Get
            Return m_Onderdestreep
        End Get
        Set(ByVal Value As String)
            m_Onderdestreep = Value
        End Set
    End Property

    Public WriteOnly Property LicenseDataText() As String
        Set(ByVal value As String)
            lblLicenseData.Text = value
        End Set
    End Property


    Public WriteOnly Property RegisterText() As String
        Set(ByVal value As String)
            lblRegister.Text = value
        End Set
    End Property

    Public WriteOnly Property RegisterVisible() As Boolean
        Set(ByVal value As Boolean)
            lblRegister.Visible = value
        End Set
    End Property

    Public WriteOnly Property LicenseText() As String
        Set(ByVal value As String)
            lblLicense.Text = value
        End Set
    End Property

    Public WriteOnly Property CloseText() As String
        Set(ByVal value As String)
            lblClose.Text = value
        End Set
    End Property

    Public WriteOnly Property LicenseFileNotFoundErrMsg() As String
        Set(ByVal value As String)
            m_LicenseFileNotFoundErrMsg = value
        End Set
    End Property

    Public WriteOnly Property LanguageCode() As String
        Set(ByVal value As String)
            m_LanguageCode = value
        End Set
    End Property

    Public WriteOnly Property LicFormFile() As String
        Set(ByVal value As String)
            m_LicFormFile = value
        End Set
    End Property

    Public WriteOnly Property LicFormButton() As String
        Set(ByVal value As String)
            m_LicFormButton = value
        End Set
    End Property
    Public WriteOnly Property LicFormFormTitle() As String
        Set(ByVal value As String)
            m_LicFormFormTitle = value
        End Set
    End Property


    Private Sub lblClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblClose.Click
        ' Resets the hover red before closing.
        lblClose.ForeColor = m_ForeColor
        Close()
    End Sub


    Private Sub lblClose_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblClose.MouseMove
        ' The form's own MouseMove handler sets the colour back, so the label is red only while
        ' the pointer is over it.
        lblClose.ForeColor = Color.Red
    End Sub


    Private Sub NagScreenNew_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Close()
        End If

        ' ToLower makes the check on the setting case-insensitive, so "True" or "TRUE" also turns
        ' on F12.
        If (e.KeyCode = Keys.F12 AndAlso
            INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "gzinfo", "").ToLower = "true") Then
            Try
                ' Vraag de root(aanpasbaar)
                Dim s As String = InputBox("Root dir", "gzinfo")
                ' InputBox returns an empty string on Cancel as well, so cancelling ends the
                ' handler here.
                If (s = "") Then
                    Return
                End If

                Dim di As DirectoryInfo = New DirectoryInfo(s)
                If (Not di.Exists) Then
                    Return
                End If

                ' The log file is deleted first, so the writer, although opened in append mode,
                ' starts a fresh file on each run.
                Dim fi As FileInfo = New FileInfo(MailToFilePad.GetUserFolder(False, False, "") + "XmlInfo.log")

                If (fi.Exists) Then
                    fi.Delete()
                End If

                Dim _Writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fi.FullName, True)
                fi = Nothing

                WriteXmlInfo(di, _Writer)

                _Writer.Close()
                MsgBox("Klaar", MsgBoxStyle.Information, "gzinfo")
            Catch ex As Exception
                ' Any failure, such as a missing folder or a file that is locked, is shown in a
                ' message box instead of being raised.
                MsgBox(ex.Message, MsgBoxStyle.Critical, "gzinfo")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first. For each directory it reads the two pipe-joined field lists and
    ''' writes one line per entry: the ID, the file and the directory path, separated by tabs.
    ''' Example: "a|b" and "x|y" found in C:\R give "a&lt;tab&gt;x&lt;tab&gt;C:\R" and
    ''' "b&lt;tab&gt;y&lt;tab&gt;C:\R". Each level catches its own errors and returns False, so a
    ''' failing subdirectory does not stop its siblings.
    ''' </summary>
    Private Function WriteXmlInfo(di As DirectoryInfo, _Writer As StreamWriter)
        Try
            Dim s1 As String = PublicValues.EF().GetFieldValueList(di.FullName, "mi_MailID", "|", False)
            Dim s2 As String = PublicValues.EF().GetFieldValueList(di.FullName, "mi_MsgFile", "|", False)
            ' Lines are written only when both lists are non-empty. Subdirectories are visited
            ' either way.
            If s1 <> "" And s2 <> "" Then
                ' hebben we een geldige xml
                Dim s11() As String = Split(s1, "|")
                Dim s22() As String = Split(s2, "|")
                ' Entries in the two lists are paired by position.
                For i As Integer = LBound(s11) To UBound(s11)
                    _Writer.WriteLine(s11(i) & vbTab & s22(i) & vbTab & di.FullName)
                Next i
            End If
            Dim dires() As DirectoryInfo = di.GetDirectories
            For Each diri As DirectoryInfo In dires
                WriteXmlInfo(diri, _Writer)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Sub NagScreen_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        lblClose.ForeColor = m_ForeColor
    End Sub


    Private Sub lblLicense_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblLicense.Click
        Dim frmLicInfo As New clsLicenseInfo
        ' The path is logged before the existence check, so the log shows the path even when the
        ' file is missing.
        PublicValues.LogValue("LicenseFile", m_LicFormFile)

        ' A missing file only shows the message. The license screen is not started.
        If (Not FileIO.FileSystem.FileExists(m_LicFormFile)) Then
            MsgBox(m_LicenseFileNotFoundErrMsg, MsgBoxStyle.Exclamation, "MailToFile")
            Exit Sub
        End If

        InteropForms.RunLicenseScreenNET(m_LicFormFile)

    End Sub

    Private Sub lblRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblRegister.Click
        Try
            ' Compares the caption with freshly loaded resource strings, so it depends on
            ' FillCaptions having set one of them. Resource 118 opens the order page in the
            ' default browser, and resource 109 starts registration.
            If lblRegister.Text = LanReg.LAN().ResString(118, ILang.ResStringType.RSCaptions, Nothing) Then
                Dim url As String = "www.order-page.example"

                If m_LanguageCode <> "" Then
                    ' A language code of "de", for example, adds "/de" to the address.
                    url = url + "/" & m_LanguageCode
                End If
                Dim O As Process = Process.Start(url)
            ElseIf (lblRegister.Text = LanReg.LAN().ResString(109, ILang.ResStringType.RSCaptions, Nothing)) Then
                ' Registration is refused with the resource 140 message when the program's major
                ' version is below 5 and GetOLVersionShort is 16 or more.
                If (My.Application.Info.Version.Major < 5 And PublicValues.GetOLVersionShort >= 16) Then
                    MsgBox(LanReg.LAN().ResString(140, ILang.ResStringType.RSCaptions, Nothing), MsgBoxStyle.Information, "MailToFile")
                    Return
                End If
                ' After a successful registration the ConfigKey setting is removed and the
                ' captions are rebuilt, so the dialog shows the new licensee.
                If (InteropForms.RunRegistrationScreenNET) Then
                    INIRegistryLib.DeleteM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ConfigKey")
                    FillCaptions()
                End If
            End If
        Catch ex As Exception
            ' eat it
        End Try
    End Sub

    ''' <summary>
    ''' Errors from building the captions or showing the form are logged, not raised to the caller.
    ''' </summary>
    Public Sub Display(Optional ByVal DisplayType As InfoDisplayType = InfoDisplayType.HelpScreen)
        Try
            m_DType = DisplayType
            FillCaptions()
            Me.ShowDialog()
        Catch ex As Exception
            PublicValues.LogError("Display: " & ex.Message, ex.HResult)
        End Try
    End Sub

    Private Sub FillCaptions()
        ' Each checkpoint adds a letter ("a", "ab", "abc", "abcd"). Finally logs the result, which
        ' shows how far the method got before an exception.
        Dim Stap As String = "a"
        Try
            PublicValues.LogMethod("FillCaptions", True)

            Dim Licensee As String = Trim(LanReg.LAN().ResString(70, ILang.ResStringType.RSCaptions, Nothing)) & " "
            Dim VersionInfo As String

            ' RegINaamW is used first, with RegINaam as the fallback.
            Dim RegINaam As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RegINaamW", "")
            If (RegINaam = "") Then
                RegINaam = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "RegINaam", "")
            End If
            ' A pattern of "" matches only an empty string, so an unregistered install shows the
            ' resource 140 text.
            If (RegINaam Like "") Then
                Licensee = Licensee + LanReg.LAN().ResString(140, ILang.ResStringType.RSCaptions, Nothing)
            Else
                ' A Label treats a single ampersand as a mnemonic marker, so it is doubled to show
                ' literally.
                Licensee = Licensee + Replace(RegINaam, "&", "&&")
            End If

            ' Capitalises only the first letter of resource 117, e.g. "LICENSE" becomes "License".
            Licensee = Licensee + vbNewLine & Strings.Left(LanReg.LAN().ResString(117, ILang.ResStringType.RSCaptions, Nothing), 1) & Mid(LanReg.LAN().ResString(117, ILang.ResStringType.RSCaptions, Nothing), 2).ToLower() & " >> " & LanReg.REG().LicenseString(M2FRoutines.M2FLicense.TMailToFileLicense.NotSet)

            ' A license with an end date gets the resource 30 prefix if the expiry is still in the
            ' future, otherwise the resource 45 prefix. The expiry date is then added in short
            ' format inside the parentheses.
            If (M2FLib.LicenseHasEndDate()) Then
                If (M2FLib.LicenseExpiryDate(#1/1/0313#) > Now) Then
                    Licensee = Licensee & " (" & LanReg.LAN().ResString(30, ILang.ResStringType.RSCommon, Nothing)
                Else
                    Licensee = Licensee & " (" & LanReg.LAN().ResString(45, ILang.ResStringType.RSMsgBoxes, Nothing)
                End If
                Licensee = Licensee & " " & M2FLib.LicenseExpiryDate(#1/1/0313#).ToShortDateString & ")"
            End If

            If LanReg.REG().DebugMode Then
                Licensee = Licensee & vbNewLine & "Logdir: " & MailToFilePad.GetLogDir()
            End If

            Stap &= "b"

            With My.Application.Info.Version
                VersionInfo = LanReg.LAN().ResString(15, ILang.ResStringType.RSConstants, Nothing) & " " & .Major & "." & .Minor & "." & CStr(.Build) _
                    & ", Outlook " & PublicValues.OL64bit & "-bit, Windows v " & PublicValues.WindowsVersion _
                    & vbNewLine & Chr(169) & " 2002-" & Year(Now) & " Sample Software Ltd" & LanReg.LAN().ResString(33, ILang.ResStringType.RSConstants, Nothing)
            End With

            ' Each type records its name under "DType". HelpScreen also hides the register label.
            If m_DType = InfoDisplayType.DemoTimeScreen Then
                PublicValues.MailToFileValue("DType") = "DemoTimeScreen"
                lblRegister.Text = LanReg.LAN().ResString(118, ILang.ResStringType.RSCaptions, Nothing)
            ElseIf m_DType = InfoDisplayType.DemoTimeOver Then
                PublicValues.MailToFileValue("DType") = "DemoTimeOver"
                lblRegister.Text = LanReg.LAN().ResString(118, ILang.ResStringType.RSCaptions, Nothing)
            ElseIf m_DType = InfoDisplayType.HelpScreen Then
                lblRegister.Visible = False
                PublicValues.MailToFileValue("DType") = "HelpScreen"
            ElseIf m_DType = InfoDisplayType.StartScreen Then
                PublicValues.MailToFileValue("DType") = "StartScreen"
            Else
                PublicValues.MailToFileValue("DType") = "<[error]: not set!!!!>"
            End If

            Stap &= "c"

            lblClose.Text = LanReg.LAN().ResString(69, ILang.ResStringType.RSCaptions, Nothing)

            lblLicense.Text = LanReg.LAN().ResString(117, ILang.ResStringType.RSCaptions, Nothing)
            ' Clears a visible register label's caption. Only the demo types put text back below,
            ' so a StartScreen keeps an empty caption.
            If lblRegister.Visible = True Then
                lblRegister.Text = ""
            End If

            If (m_DType = InfoDisplayType.DemoTimeScreen Or m_DType = InfoDisplayType.DemoTimeOver) Then
                If (lblRegister.Visible = True) Then
                    lblRegister.Text = LanReg.LAN().ResString(118, ILang.ResStringType.RSCaptions, Nothing)
                End If
            Else
                ' HelpScreen and StartScreen always replace both text blocks with the built texts.
                m_Bovendestreep = Licensee
                m_Onderdestreep = VersionInfo
                If (m_DType = InfoDisplayType.HelpScreen) Then
                    lblRegister.Text = LanReg.LAN().ResString(109, ILang.ResStringType.RSCaptions, Nothing)
                End If
            End If

            ' For the demo types, built text fills only the blocks the caller left empty.
            If (m_Bovendestreep Like "") Then
                m_Bovendestreep = Licensee
            End If
            If (m_Onderdestreep Like "") Then
                m_Onderdestreep = VersionInfo
            End If

            ' Stores the text blocks before line-break normalisation.
            PublicValues.MailToFileValue("BovenDeStreep") = m_Bovendestreep
            PublicValues.MailToFileValue("OnderDeStreep") = m_Onderdestreep
            Stap &= "d"
            ' A single pass halves doubled breaks, and then CRLF becomes LF. "A", CRLF CRLF, "B"
            ' becomes "A", LF, "B", while three CRLFs end up as two LFs.
            m_Bovendestreep = m_Bovendestreep.Replace(vbCrLf & vbCrLf, vbCrLf)
            m_Bovendestreep = m_Bovendestreep.Replace(vbCr & vbCr, vbCr)
            m_Bovendestreep = m_Bovendestreep.Replace(vbCrLf, vbLf)
            lblLicensee.Text = m_Bovendestreep

            ' The lower block is shown without normalisation.
            lblLicenseData.Text = m_Onderdestreep

        Catch ex As Exception
            ' Errors are logged and the labels keep whatever was set before the failure.
            PublicValues.LogError(ex.Message, "")
        Finally
            PublicValues.LogMethod("FillCaptions (" & Stap & ")", False)
        End Try
    End Sub

End Class
