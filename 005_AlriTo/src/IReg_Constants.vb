' Shared constants for string building and settings: single punctuation characters and digits as
' strings, a multi-character field delimiter, boolean text in word and numeric forms, registry
' subkey paths and three forms of the message file extension.
Option Strict Off
Option Explicit On

Module IReg_Constants
	' Global string constants
	Public Const vbEmptyString As String = ""
	Public Const vbSpace As String = " "
	Public Const vbComma As String = ","
	Public Const vbStrDot As String = "."
	Public Const vbDotComma As String = ";"
	Public Const vbDoubleDot As String = ":"
	Public Const vbUnderscore As String = "_"
	Public Const vbMinus As String = "-"
	Public Const vbDoubleQuote As String = """"
	Public Const vbQuote As String = "'"
	Public Const vbRoof As String = "^"
	Public Const vbStar As String = "*"
	Public Const vbBackSlash As String = "\"
	Public Const vbSlash As String = "/"
    Public Const vbAt As String = "@"
    Public Const vbDollar As String = "$"
    Public Const vbQuestionMark As String = "?"
    Public Const vbPipeLine As String = "|"

    ''' <summary>
    ''' The digits 0 to 9 as one-character strings, for joining into text without converting
    ''' numbers.
    ''' </summary>
    Public Const vbZeroString As String = "0"
	Public Const vbOneString As String = "1"
	Public Const vbTwoString As String = "2"
	Public Const vbThreeString As String = "3"
	Public Const vbFourString As String = "4"
	Public Const vbFiveString As String = "5"
	Public Const vbSixString As String = "6"
	Public Const vbSevenString As String = "7"
	Public Const vbEightString As String = "8"
	Public Const vbNineString As String = "9"
	
	' Special chain to separate infos
	Public Const TDel As String = "%&^"
	
	
	''' <summary>
	''' These match the text that Boolean.ToString produces, so stored values can be compared or
	''' parsed directly.
	''' </summary>
	Public Const TrueString As String = "True"
	Public Const FalseString As String = "False"
	' Numeric boolean values
	Public Const NumericTrueString As String = "1"
	''' <summary>
	''' NumericTrueString and NumericFalseString are the same text as vbOneString and vbZeroString.
	''' </summary>
	Public Const NumericFalseString As String = "0"

	''' <summary>
	''' Integer forms of the numeric booleans, plus -1 as an error result that falls outside both.
	''' </summary>
	Public Const NumericTrue As Integer = 1
	Public Const NumericFalse As Integer = 0
	Public Const NumericError As Integer = -1
    
    ' Registry keys
    Public Const IRegSoftwareRoot As String = "Software\"
    ''' <summary>
    ''' These paths carry no hive prefix, so they are opened beneath whichever registry root key is
    ''' used.
    ''' </summary>
    Public Const M2FRegSettings As String = "Software\MailToFile\SETTINGS"
    Public Const M2FRegUserSettings As String = "Software\MailToFile\USER_SETTINGS"
    Public Const M2FRegEmailInfo As String = "Software\MailToFile\EMAIL_INFO"
    
    ' Message file extension and filter
    Public Const ExtensieMSG As String = "msg"
    ''' <summary>
    ''' The bare extension, the dotted form for appending or comparing, and a wildcard pattern for
    ''' file searches.
    ''' </summary>
    Public Const MsgExtension As String = ".msg"
    Public Const MsgFilter As String = "*.msg"
End Module
