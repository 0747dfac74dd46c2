' When started with arguments, the program first waits about one second while pumping messages. It
' then clears the two ManLibrary resiliency lists and calls SetResiliencyEtc. Next it chooses
' between SetConnectValues and RemoveConnectValues from the add-in's LoadBehavior in the
' current-user and WOW6432Node local-machine keys. Each step appends a line to sSegnalazione.
Imports Microsoft.Win32

Module StartupModule
    <STAThread>
    Public Sub Main(ByVal sArgs() As String)
        Dim sSegnalazione As String = "start=" & Now.ToString("HHmmss") & vbCrLf & "Arguments=" & sArgs.Count.ToString
        If sArgs.Count > 0 Then
            Try
                Dim Start As Date = Now
                Dim Secondi As Integer = 1
                ' The loop runs until DateDiff reports at least Secondi seconds since Start.
                Do Until DateDiff(DateInterval.Second, Start, Now) >= Secondi
                    Application.DoEvents()
                Loop
            Catch ex As Exception

            End Try
        End If
        sSegnalazione &= vbCrLf & "DeleteJUResiliencyValues"
        ' These two calls sit outside any Try, so an exception here ends Main before the report
        ' can be shown.
        ManLibrary.DeleteJUResiliencyValues("DisabledItems")
        ManLibrary.DeleteJUResiliencyValues("CrashingAddinList")
        Try
            Try
                sSegnalazione &= vbCrLf & "SetResiliencyEtc"
                ManLibrary.SetResiliencyEtc()
            Catch ex As Exception
                sSegnalazione &= vbCrLf & "error " & ex.Message
            End Try
            Dim sKeyValueHKCU As Object = modRegistryNew.GetRegistryValue(RegistryHive.CurrentUser, "Software\Microsoft\Office\Outlook\Addins\MailToFile.Connect", "LoadBehavior", Nothing, RegistryValueKind.Unknown)
            Dim sKeyValueHKLM As Object = modRegistryNew.GetRegistryValue(RegistryHive.LocalMachine, "Software\WOW6432Node\Microsoft\Office\Outlook\Addins\MailToFile.Connect", "LoadBehavior", Nothing, RegistryValueKind.Unknown)
            ' If either hive holds LoadBehavior 3, the values are removed; otherwise they are set.
            If Not (sKeyValueHKCU = 3 Or sKeyValueHKLM = 3) Then
                Try
                    sSegnalazione &= vbCrLf & "SetConnectValues"
                    ManLibrary.SetConnectValues()
                Catch ex As Exception
                    sSegnalazione &= vbCrLf & "error " & ex.Message
                End Try
            Else
                ManLibrary.RemoveConnectValues()
            End If
        Catch ex As Exception
            sSegnalazione &= vbCrLf & "main - error " & ex.Message
        End Try
        sSegnalazione &= vbCrLf & "stop=" & Now.ToString("HHmmss")
        ' The report appears only when the LogManager string equals "true", in any letter case.
        If ManLibrary.GetRegistryStringValue(Microsoft.Win32.RegistryHive.CurrentUser, "Software\MailToFile\USER_SETTINGS", "LogManager").ToLower = "true" Then
            MsgBox(sSegnalazione, vbInformation, "M2FManager.exe")
        End If
    End Sub
End Module
