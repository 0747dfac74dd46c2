' Stores a list of strings in the registry as one separator-joined value and reads it back, and
' offers an interactive test of that round trip. RegToList splits the stored text into a list, and
' ListToReg joins a list and writes it. TestLists calls both, then repeats case-insensitive prefix
' searches over the list until the input is empty.
Imports INIRegistryLib

Module List
    Friend Structure RegElement
        Dim Section As String
        Dim KeyName As String
        Dim KeyValue As String
        Dim DefaultValue As String
    End Structure
    'Constants


    Public Const AppSettings = "SETTINGS" 'Application Key
    Public Const UserSettings = "USER_SETTINGS" 'User Key
    Public Const EmailInfoSettings = "EMAIL_INFO" 'EMail Key
    Friend Const ErrorRNO_MORE_ITEMS As Short = 259
    Private Const HKEY_CURRENT_CONFIG = &H80000005
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_CURRENT_USER = &H80000001

    ''' <summary>
    ''' Reads the "EmailFolderTest" list, writes it back unchanged, and reports the item count, the
    ''' joined length and whether the write succeeded; every error is logged and shown instead of
    ''' rethrown.
    ''' </summary>
    Friend Sub TestLists()
        Try
            Dim EmailFolders As List(Of String)
            Dim mystring As String
            Dim Result As Boolean
            LogMessage("voor opvragen x0620")
            EmailFolders = RegToList(M2FRegType.MailToFile_USER_SETTINGS, "EmailFolderTest", "|")
            LogMessage("na opvragen x0620")
            mystring = String.Join("|", EmailFolders.ToArray)
            LogMessage("voor wegschrijven mystring in registry")
            Result = ListToReg(M2FRegType.MailToFile_USER_SETTINGS, "EmailFolderTest", "|", EmailFolders)
            LogMessage("na wegschrijven mystring in registry")
            MsgBox("x0620.Count=" & EmailFolders.Count & vbNewLine &
                   "myString.Length=" & mystring.Length.ToString &
                   "Wegschrijven gelukt=" & Result.ToString)
            Dim SearchText As String = ""
            Dim FirstIndex As Integer = -1
            Dim Last As Integer = -1

            Do
                ' The previous search text is passed as InputBox's second argument; an empty
                ' answer, which includes pressing Cancel, leaves the loop and the sub.
                SearchText = InputBox("Zoek in lijst", SearchText)

                If SearchText = "" Then
                    Exit Sub
                End If
                FirstIndex = EmailFolders.FindIndex(Function(element) element.ToLower.StartsWith(SearchText.ToLower))
                ' Equal first and last indexes mean exactly one match. For example, with ["Inbox",
                ' "Info", "Sent"] and "in", the first index is 0 and the last is 1, so "more
                ' found" is shown.
                Last = EmailFolders.FindLastIndex(Function(element) element.ToLower.StartsWith(SearchText.ToLower))
                If FirstIndex < 0 Then
                    MsgBox("not found")
                Else
                    MsgBox(EmailFolders(FirstIndex) & vbNewLine & IIf(FirstIndex = Last, "1 found", "more found"), MsgBoxStyle.Information, "Result")
                End If

            Loop

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "TestLists")
            MsgBox(ex.Message, MsgBoxStyle.Critical, "TestLists")
        End Try
    End Sub
    '-                               SUBROUTINES
    Friend Function RegToList(ByVal RegKey As M2FRegType,
                       ByVal KeyName As String,
                       ByVal Separator As String,
                       Optional ByVal DefaultValue As String = "") As List(Of String)

        Try
            ' For example, a stored "A|B|C" with separator "|" gives three items, while an empty
            ' value gives a one-element list holding "".
            Return GetM2FRegINIValue(RegKey, KeyName, DefaultValue).Split(Separator).ToList
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RegToList")
            ' Callers get Nothing rather than an empty list when reading fails.
            RegToList = Nothing
        End Try


    End Function 'RegToList

    Friend Function ListToReg(ByVal RegKey As M2FRegType,
                           ByVal KeyName As String,
                           ByVal Separator As String,
                           ByVal EmailFolders As List(Of String)) As Boolean

        Try
            ' Inverse of RegToList: the items are joined with the separator and written as a plain
            ' registry string, so an empty list stores "".
            Return SetM2FRegValue(RegKey, KeyName, String.Join(Separator, EmailFolders.ToArray), Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ListToReg")
            ListToReg = False
        End Try
    End Function 'ListToReg



End Module
