' Loads an INI file into a list of section, key and value entries and then answers lookups from
' that list. Read must be called before GetKeyValue; until then, or after a failed read, every
' lookup returns the default. Lookups compare section and key case-insensitively and return the
' first matching entry.
Imports System.IO

Class INIReader

	Private Structure INIValue
		Dim INI_Section As String
		Dim INI_Key As String
		Dim INI_Value As String
	End Structure

	Private _INIFile As String = ""
	Private _Find As INIValue
	''' <summary>
	''' Entries keep file order, and duplicate keys are all stored, so only the first of them is
	''' ever found.
	''' </summary>
	Private _INIValues As New List(Of INIValue)

#Region "Constructors"
	Sub New()
	End Sub

	Sub New(ByVal INIFile As String)
		_INIFile = INIFile
	End Sub

#End Region

#Region "Read INI file"
	Friend Function Read() As Boolean
		If _INIFile = "" Then
			Return False
		End If

		If Not FileIO.FileSystem.FileExists(_INIFile) Then
			Return False
		End If

		Dim ReadStreamReader As StreamReader
		Dim s As String
		Dim INI_Section As String = ""
		Try
			ReadStreamReader = New StreamReader(_INIFile)
			Do
				s = ReadStreamReader.ReadLine
				' A blank line, or Nothing at the end of the stream, equals "" in Visual Basic
				' string comparison and is skipped.
				If s = "" Then
					' Leeglijn; nop
				ElseIf s.Substring(0, 1) = "[" Then
					If s.Contains("]") Then
						' INI_Section gevonden
						INI_Section = s.Substring(1, s.IndexOf("]") - 1)
					End If
				ElseIf INI_Section = "" Then
					' We hebben (nog) geen section.
				ElseIf s.Length >= 4 AndAlso s.Substring(0, 4).ToLower = "rem " Then
					' hele regel rem; comment
				ElseIf s.Substring(0, 1) = "'" Then
					' hele regel vergelijkbaar met rem; comment
				Else
					' Lines before the first section, comment lines and lines without "=" are
					' dropped.
					If s.Contains("=") Then
						Try
							' INI_Key=INI_Value gevonden
							Dim t As INIValue
							t.INI_Section = INI_Section
							' The line splits at the first "=", so "a=b=c" gives key "a" and value
							' "b=c"; neither side is trimmed.
							t.INI_Key = s.Substring(0, s.IndexOf("="))
							t.INI_Value = s.Substring(s.IndexOf("=") + 1)
							_INIValues.Add(t)
						Catch ex As Exception
						End Try
					End If
				End If
			Loop Until ReadStreamReader.EndOfStream
			ReadStreamReader.Close()
			Return True
		Catch ex As Exception
			LogError(ex.Message, "INIReader.Read")
			Return False
		End Try
	End Function
#End Region

#Region "Function GetKeyValue"
	''' <summary>
	''' Return Key Value from INI file.
	''' </summary>
	''' <param name="Section">Section</param>
	''' <param name="Key">Key</param>
	Friend Function GetKeyValue(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As String = "") As String
		Dim FoundValue As String

		' The search target is kept in _Find because FindElement, passed as a predicate, reads it
		' from there.
		_Find.INI_Section = Section
		_Find.INI_Key = Key
		' When nothing matches, Find returns an empty INIValue whose INI_Value is Nothing, which
		' compares equal to "" below, so a missing key and a key with an empty value both yield
		' DefaultValue.
		FoundValue = _INIValues.Find(AddressOf FindElement).INI_Value
		If FoundValue = "" Then
			GetKeyValue = DefaultValue
		Else
			GetKeyValue = FoundValue
		End If

	End Function

	''' <summary>
	''' Locates ini-Section and ini-Key combination
	''' </summary>
	''' <returns>True if combination is found</returns>
	Private Function FindElement(ByVal FindIni As INIValue) As Boolean
		If FindIni.INI_Section.ToLower = _Find.INI_Section.ToLower Then
			If FindIni.INI_Key.ToLower = _Find.INI_Key.ToLower Then
				FindElement = True
			Else
				FindElement = False
			End If
		Else
			FindElement = False
		End If
	End Function

#End Region

End Class
