Option Strict OFf
Option Explicit On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

'*************************************************************************************
Module AuxiliaryFunctions
    Private Const EncryptionKey As String = "ENCRYPTION_KEY" ' only the first 8 characters (64 bits) are used
    Private key As Byte() = New Byte() {}

    ' Vector to be used for encryption and decryption. It is also
    ' 8 bytes long (64 bits). It seems that for DES, the key and
    ' the IV should be different and should not be simple ASCII
    ' characters.
    Private IV As Byte() = New Byte() {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}

    Public Function RemoveExtensions(ByRef fileName As String, Optional ByRef extensions As String = "") As String
        'Verwijder opgegeven extensie(s) uit gegeven string van bestandsnaam.
        'fileName: Bestandsnaam waaruit de extensie wordt verwijderd.
        'extensions: Te verwijderen extensie; Indien bereikt als extensions="" dan wordt de bedrijfsextensie uit AlleVik gebruikt.
        'Resultaat is de 'verwijderkopie' van de bestandsnaam (zonder ".EXT" aan het einde))
        Try
            If extensions = "" Then extensions = M2FLib.GetBedrijfsExtensie()

            If LanReg.REG().Inkorten And extensions <> "" Then
                Dim s() As String = extensions.Split(";")
                Dim r As Integer = 0
                For i = 0 To UBound(s)
                    If s(i).Trim <> "" Then
                        r += 1
                    End If
                Next i
                If r = 0 Then
                    RemoveExtensions = fileName
                    Exit Function
                End If
                Dim sa() As String = New String((r - 1)) {}
                r = 0
                For i = 0 To UBound(s)
                    If s(i).Trim <> "" Then
                        sa(r) = s(i)
                        r += 1
                    End If
                Next i
                RemoveExtensions = StringManipulations.RemoveMultiple(fileName, sa, CompareMethod.Text)
            Else
                RemoveExtensions = fileName
            End If
        Catch ex As Exception
            LogError(ex.Message, "RemoveExtensions")
            RemoveExtensions = fileName
        End Try
    End Function

    Public Sub AddToMruList(ByVal FullPath As String) 'Adds or replaces a path to the Mru list
        Try
            LogMethod("AddToMruList", True)
            Dim path = M2FLib.GoodPath(FullPath, True, "\")
            LogValue("Path", path)
            Dim MruList As List(Of String) = List.RegToList(INIRegistryLib.M2FRegType.AlleVik_USER_SETTINGS, "MRUFolderList", "|", "")

            If Not path.StartsWith("https") Then
                If Not Directory.Exists(path) Then
                    LogError("Saving non-directory to MRU Folders!", "")
                End If
            End If

            Dim index As Integer = MruList.FindIndex(Function(element As String) element.ToLower = path.ToLower())
            If index < 0 Then
                MruList.Insert(0, path)
            Else
                MruList.RemoveAt(index)
                MruList.Insert(0, path)
            End If

            pMRUMax = CInt(INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.AlleVik_SETTINGS, "MRUMax", "30"))
            If pMRUMax = 0 Then pMRUMax = 30
            For i = MruList.Count - 1 To pMRUMax Step -1
                MruList.RemoveAt(i)
            Next
            List.ListToReg(INIRegistryLib.M2FRegType.AlleVik_USER_SETTINGS, "MRUFolderList", "|", MruList)
        Catch ex As Exception
            LogError(ex.Message, "")
        Finally
            LogMethod("AddToMruList", False)
        End Try
    End Sub

    Friend Function x0815(ByVal encryptedText As String) As String
        ' Decrypt the incoming DES encrypted string into a normal string.
        Try
            ' Utf8, = 8 bits per character ; kenmerk.De indeling en lengte van de UTF-bytereeks is variabel.
            Dim inputByteArray As Byte() = New Byte(encryptedText.Length) {}
            key = Encoding.UTF8.GetBytes(Left(EncryptionKey, 8))
            Dim des As New DESCryptoServiceProvider()
            ' Buffer the incoming string from Base64 into a byte array. 
            inputByteArray = Convert.FromBase64String(encryptedText)
            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding__1 As Encoding = Encoding.UTF8
            x0815 = encoding__1.GetString(ms.ToArray())
        Catch ex As Exception
            LogError("Error trying to decrypt: " & ex.Message, "x0815")
            x0815 = ""
        End Try
    End Function

End Module
