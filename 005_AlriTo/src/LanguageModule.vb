' Provides language-dependent helpers: the vendor site address with an optional language folder, a
' language info string built once and kept in module state, and the UI culture chosen from the
' stored Lang setting.
Option Explicit On
Option Strict On

Friend Module LanguageModule

#Region "Language Globals"
    Friend Const DefLan As String = "en"
    Private CultureInfoStr As String

#End Region
#Region "M2F site globals"

    Public Sub OpenM2FSite()
        System.Diagnostics.Process.Start(M2FSite())
    End Sub

    Public Function M2FSite() As String
        Dim LanguageFolder As String = ""
        On Error Resume Next
        ' Any error reading the language code leaves the folder empty, giving the bare site
        ' address.
        If Not LanReg.LAN.LanguageCode Like "" Then
            LanguageFolder = "/" & LanReg.LAN.LanguageCode & "/"
        End If
        M2FSite = "www.vendor-site.example" & LanguageFolder
    End Function

#End Region
#Region "LanguageInfo Function, use Dim LidInfo as String = LangInfo(tstWILanID, tstOLanID)"
    Public Function LangInfo(ByRef WILanguage As String, ByRef OLInfo As String) As String
        On Error GoTo L1
        ' Only the first call builds the text, e.g. "A" and "B" give "WA-OLB"; later calls return
        ' that cached value whatever their arguments.
        If CultureInfoStr Like "" Then
            CultureInfoStr = "W" & WILanguage & "-OL" & OLInfo
        End If
        LangInfo = CultureInfoStr
        Exit Function
L1:
        CultureInfoStr = "[W????-OL????"
        LangInfo = CultureInfoStr
    End Function
#End Region

    Friend Function LanguageUICode() As String
        Try
            Dim CultureN As String = ""
            ' Unlisted values such as "1", an empty setting or a read failure all give en-US.
            Select Case INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "Lang", "")
                Case "0" : CultureN = "nl-NL"
                Case "2" : CultureN = "de-DE"
                Case "3" : CultureN = "fr-FR"
                Case "4" : CultureN = "pl-PL"
                Case Else : CultureN = "en-US"
            End Select
            LanguageUICode = CultureN
        Catch
            LanguageUICode = "en-US"
        End Try
    End Function

End Module
