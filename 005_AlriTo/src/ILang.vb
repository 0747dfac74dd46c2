''' <summary>
''' Holds the current interface language as a number and resolves resource strings for it through
''' GetResString. One shared instance lives in LanguageController.ILangInstance and is created on
''' first request. A new instance starts in English until DetermineLanguage or the Language setter
''' changes it. Setting Language writes both the language number and a matching Windows locale ID to
''' the registry.
''' </summary>
Public Class ILang
	''' <summary>
	''' Each category is passed unchanged to GetResString together with the string number.
	''' </summary>
	Public Enum ResStringType
		RSCaptions = 0
		RSConstants = 1000
		RSMsgBoxes = 2000
		RSInputBoxes = 3000
		RSErrors = 4000
		RSCommon = 5000
	End Enum

	Private m_CurrentLanguage As Short

	Private Const cDefaultLanguage As Short = eLanguages.ENU

	Private m_INIValue As String

#Region "Instance"
	Public Function GetILangInstance() As ILang
		If LanguageController.ILangInstance Is Nothing Then
			LanguageController.ILangInstance = New ILang
		End If

		GetILangInstance = LanguageController.ILangInstance
	End Function

	Public Sub DestroyILangInstance()
		If LanguageController.ILangInstance Is Nothing = False Then
			LanguageController.ILangInstance = Nothing
		End If
	End Sub

#End Region

#Region "Res String"
	''' <summary>
	''' As the Default property, it lets callers index the object directly, as in LAN(5,
	''' RSMsgBoxes); it returns the same result as ResString.
	''' </summary>
	Default Public ReadOnly Property ResStringOud(ByVal Nr As Short, ByVal ResType As ResStringType, Optional ByVal Tokens As Object = Nothing) As String
		Get
			ResStringOud = GetResString(m_CurrentLanguage, Nr, ResType, Tokens)
		End Get
	End Property

	Public ReadOnly Property ResString(ByVal Nr As Short, Optional ByVal ResType As ResStringType = ResStringType.RSCaptions, Optional ByVal Tokens As Object = Nothing) As String
		Get
			ResString = GetResString(m_CurrentLanguage, Nr, ResType, Tokens)
		End Get
	End Property
#End Region

#Region "Language Properties"
	Public Property Language() As Short
		Get
			Language = m_CurrentLanguage
		End Get
		Set(ByVal value As Short)
			' Values outside the NLD to PLK range are ignored and leave the language unchanged.
			If value < eLanguages.NLD Or value > eLanguages.PLK Then
				Exit Property
			End If

			' If the "Lang" registry write fails, the language is not changed; the result of the
			' LCID write that follows does not affect the outcome.
			If Not SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "Lang", CStr(CInt(value)), Microsoft.Win32.RegistryValueKind.String) Then
				Exit Property
			End If

			' The LCID defaults to 1033, so an in-range value that has no case of its own is
			' stored as 1033.
			Dim LanguageLCID = "1033"

			Select Case value
				Case eLanguages.NLD
					LanguageLCID = "1043"
				Case eLanguages.ENU
					LanguageLCID = "1033"
				Case eLanguages.DEU
					LanguageLCID = "1031"
				Case eLanguages.FRA
					LanguageLCID = "1036"
				Case eLanguages.PLK
					LanguageLCID = "1045"
			End Select
			SetM2FRegValue(M2FRegType.MailToFile_SETTINGS, "LCID", LanguageLCID, Microsoft.Win32.RegistryValueKind.String)

			m_CurrentLanguage = value
		End Set
	End Property

	Public ReadOnly Property LanguageCode() As String
		Get
			Select Case m_CurrentLanguage
				Case eLanguages.NLD
					LanguageCode = "NL"
				Case eLanguages.ENU
					LanguageCode = "EN"
				Case eLanguages.DEU
					LanguageCode = "DE"
				Case eLanguages.FRA
					LanguageCode = "FR"
				Case eLanguages.PLK
					LanguageCode = "PL"
				Case Else
					LanguageCode = ""
			End Select
		End Get
	End Property
#End Region

#Region "Determine Language"
	''' <summary>
	''' Bepaling van de taal waarin MailToFile werkt...
	''' </summary>
	Public Sub DetermineLanguage()
		' GetLanguage(1) supplies the number directly; unlike the Language setter, nothing is
		' range-checked or written to the registry here.
		m_CurrentLanguage = GetLanguage(1)
	End Sub

#End Region

#Region "Constructor"
	Sub New()
		m_CurrentLanguage = cDefaultLanguage
	End Sub

#End Region

End Class
