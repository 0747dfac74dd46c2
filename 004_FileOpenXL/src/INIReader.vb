' Loads an INI-style text file into an in-memory list of section/key/value entries and answers
' lookups against it. Read must run before GetKeyValue, which otherwise finds nothing and returns
' the default. A lookup stores its section and key in the shared _Find field, then List.Find calls
' FindElement, which compares each entry against _Find case-insensitively.
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Friend Class INIReader
    Private Structure INIValue
        Public INI_Section As String
        Public INI_Key As String
        Public INI_Value As String
    End Structure

    Private _INIFile As String = ""
    Private _Find As INIValue
    ''' <summary>
    ''' Read fills this in file order, and each call appends, so with duplicates the first matching
    ''' entry wins.
    ''' </summary>
    Private _INIValues As New List(Of INIValue)

    Public Sub New()

    End Sub

    Public Sub New(INIFile As String)
        _INIFile = INIFile
    End Sub

    Friend Function Read() As Boolean
        If _INIFile = "" Then Return False
        If Not FileSystem.FileExists(_INIFile) Then Return False

        Dim objReader As StreamReader = Nothing
        Dim strLine As String
        Dim strSection As String = ""
        Try
            objReader = New StreamReader(_INIFile)
            Do Until objReader.EndOfStream
                strLine = objReader.ReadLine.Trim
                If strLine <> "" Then
                    If strLine.Substring(0, 1) = "[" Then
                        ' For "[Paths]" the text between the bracket and the first "]" gives
                        ' "Paths"; "[]" yields an empty section, so the keys after it are skipped
                        ' until a named section appears.
                        If strLine.Contains("]") Then strSection = strLine.Substring(1, strLine.IndexOf("]") - 1)
                    Else
                        If strSection <> "" Then
                            If Not strLine.ToLower.StartsWith("rem ", StringComparison.Ordinal) AndAlso Not strLine.Substring(0, 1) = "'" Then
                                If strLine.Contains("=") Then
                                    Try
                                        Dim oIni As INIValue
                                        oIni.INI_Section = strSection
                                        ' Splits at the first "=" without trimming the parts:
                                        ' "Name = A" gives key "Name " and value " A".
                                        oIni.INI_Key = strLine.Substring(0, strLine.IndexOf("="))
                                        oIni.INI_Value = strLine.Substring(strLine.IndexOf("=") + 1)
                                        _INIValues.Add(oIni)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
            objReader.Close()
            Return True
        Catch ex As Exception
            If objReader IsNot Nothing Then objReader.Close()
            Logger.Error_("INIReader.Read", ex.Message)
            Return False
        End Try
    End Function

    Friend Function GetKeyValue(Section As String, KeyName As String, Optional DefaultValue As String = "") As String
        _Find.INI_Section = Section
        _Find.INI_Key = KeyName
        Dim strValue As String = _INIValues.Find(AddressOf FindElement).INI_Value
        ' A missing entry yields a default INIValue whose Nothing value equals "" in VB, so both
        ' missing and empty values return DefaultValue.
        If strValue = "" Then
            Return DefaultValue
        Else
            Return strValue
        End If
    End Function

    Private Function FindElement(FindIni As INIValue) As Boolean
        If FindIni.INI_Section.ToLower = _Find.INI_Section.ToLower AndAlso FindIni.INI_Key.ToLower = _Find.INI_Key.ToLower Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
