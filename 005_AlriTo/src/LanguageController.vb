' Looks up localized resource strings by language and numeric ID and fills numbered placeholders
' with caller-supplied tokens. GetResString builds the resource name and reads the text, then
' ResFormat calls ReplaceTokenPos once per token, which splices the text at the bounds
' FindTokenPos computes.
Option Explicit On
Option Strict On
Friend Module LanguageController
    Private UnicodeData() As Byte
    Public ILangInstance As ILang

#Region "String Functions"
    Private Structure ReplaceBounderies
        Public LeftBound As Short
        Public RightBound As Short
    End Structure

    Private Structure ResString
        Public StringType As ILang.ResStringType
        Public Nr As Short
    End Structure

#End Region

#Region "Language code"

    Public Function GetResString(ByVal Lang As Short, ByRef Nr As Short, ByRef ResType As ILang.ResStringType, Optional ByRef Tokens As Object = Nothing) As String
        Dim ResStrNr As ResString
        ResStrNr.Nr = Nr
        ResStrNr.StringType = ResType
        Dim Result As String = GetResourceString(Lang, ResStrNr)
        Result = ResFormat(Result, Tokens)
        ' A resource holding a single space stands for empty text, so it comes back as an empty
        ' string.
        If Result = " " Then Result = ""
        GetResString = Result
    End Function
    Private Function GetResourceString(ByRef Lang As Short, ByRef ID As ResString) As String
        On Error Resume Next
        ' The resource name is "str" plus Lang*10000 + type value + Nr; for example Lang 2, a type
        ' worth 100 and Nr 15 give "str20115".
        Dim Resource As String = My.Resources.ResourceManager.GetString("str" & CStr(Lang * 10000 + CInt(ID.StringType) + ID.Nr))
        ' A missing resource gives Nothing without an error: it reads as an empty text.
        If Err.Number <> 0 OrElse Resource Is Nothing Then Resource = ""
        Return Resource
    End Function
#End Region

#Region "Replace Tokens"
    Private Function ResFormat(ByRef Expression As String, Optional ByRef Tokens As Object = Nothing) As String
        Try
            ResFormat = Expression
            If IsNothing(Tokens) Then
            ElseIf ResFormat = "" Then
            ElseIf IsArray(Tokens) Then
                Dim Done As Short
                Dim FromToken As Short
                Dim I As Short
                Dim Tokenlist() As String
                Tokenlist = CType(Tokens, String())
                ' Placeholders are numbered from 1, so a zero-based array shifts each index up by
                ' one while a one-based array uses its indexes as they are.
                If LBound(Tokenlist) = 0 Then
                    FromToken = 1
                Else
                    FromToken = 0
                End If
                For I = CShort(LBound(Tokenlist)) To CShort(UBound(Tokenlist))
                    Done = CShort(I + FromToken)
                    ResFormat = ReplaceTokenPos(ResFormat, Tokenlist(CInt(I)), Done)
                Next I
            Else
                Dim FromToken2 As Short = 1
                ResFormat = ReplaceTokenPos(ResFormat, CStr(Tokens), FromToken2)
            End If
        Catch
            ' Any failure during replacement, such as a missing placeholder, makes the whole
            ' result empty.
            ResFormat = ""
        End Try
    End Function
    Private Function ReplaceTokenPos(ByRef Source As String, ByRef ReplaceWith As String, ByRef TokenNr As Short) As String
        With FindTokenPos(Source, TokenNr)
            ReplaceTokenPos = Left(Source, .LeftBound) & ReplaceWith & Right(Source, .RightBound)
        End With
    End Function

    Private Function FindTokenPos(ByRef Source As String, ByRef TokenNr As Short) As ReplaceBounderies
        ' A placeholder runs from "#N>" through the next "#"; in "Saved #1>file# ok" (length 17)
        ' "#1>" starts at 7, so LeftBound is 6, the closing "#" is at 14 and RightBound is 3,
        ' keeping "Saved " and " ok".
        With FindTokenPos
            ' If "#N>" is absent InStr gives 0, LeftBound becomes -1 and Left then throws.
            .LeftBound = CShort(InStr(Source, "#" & CStr(TokenNr) & ">") - 1)
            .RightBound = CShort(Len(Source) - (InStr(.LeftBound + 2, Source, "#")))
        End With
    End Function
#End Region

#Region "Utility Functions"
    Private Function LenByte(ByRef bArray() As Byte) As Integer
        ' An unallocated array makes UBound fail, so the count falls back to 0.
        On Error GoTo ErrLenB
        LenByte = UBound(bArray) - LBound(bArray) + 1
        Exit Function
ErrLenB:
        LenByte = 0
    End Function

#End Region

End Module
