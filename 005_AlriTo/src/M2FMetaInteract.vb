' Runs the save flow for one message metadata object. It checks the configured drives and may stop
' at a one-time prefix-date warning. It then passes the metadata either to the simple-save form or
' to the info screen followed by the interactor. Exceptions are logged and not rethrown, and the
' exit is always logged.
Imports AlriTo.LocalNetwork
Module M2FMetaInteract
	Friend Sub Interact(ByRef Meta As mcInterface.FCMeta, ByRef IsMultiSelect As Boolean)
		Try
            PublicValues.LogMethod("Interact", True)
            Dim TestList As List(Of String) = DriveList(LanReg.REG.RootKlPr, LanReg.REG.RootCorr,
                                                    LanReg.REG.RootFldr, LanReg.REG.ShortcutFolder, "")
            CheckDrives(TestList)
            PublicValues.LogValue("PublicValues.MCI Is Nothing", (PublicValues.MCI Is Nothing).ToString)
            ' Exit Try still runs the Finally block, so the exit log entry is written even when
            ' the user cancels at the warning.
            If DateTimeWarning() Then Exit Try
            PublicValues.M2FFFLogFromScript = True
            If Meta.FCInput.UseSS Then
                InteropForms.RunSimpleSaveNET(Meta)
            Else
                ' The info screen is shown first, and only when Nag.Show is set; the interactor
                ' runs in either case.
                If Meta.FCInput.Nag.Show Then InteropForms.RunInfoScreenNET(Meta, Nothing)
                InteropForms.RunInteractorNET(Meta, IsMultiSelect, Nothing, "", False)
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
        Finally
            PublicValues.LogMethod("Interact", False)
        End Try
	End Sub
	Private Function DateTimeWarning() As Boolean
		Try
			If Not LanReg.REG.UsePrefix Then Return False
			Dim s1 As String
			' Once the stored flag reads true, in any case, the check is skipped, so each user
			' sees the warning at most once.
			If INIRegistryLib.GetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "DateTimeWarning", "", Nothing).ToLower = "true" Then Return False
			s1 = LanReg.REG.PrefixDate
			' For example, a prefix of yyyy-mm-dd warns, while yyyy-MM-dd hh-mm does not, because
			' any uppercase M suppresses the warning.
			If s1.Contains("m") And Not s1.Contains("M") Then
				' The flag is stored before the dialog, so it is set whether the user answers Yes
				' or No.
				INIRegistryLib.SetM2FRegValue(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "DateTimeWarning", "True", Microsoft.Win32.RegistryValueKind.String)
				' Returns True, which aborts Interact, only when the user picks No, which is also
				' the default button.
				Return MsgBox(LanReg.LAN().ResString(204, ILang.ResStringType.RSMsgBoxes, New String() {s1, vbCrLf}) & vbCrLf & vbCrLf &
							  LanReg.LAN().ResString(203, ILang.ResStringType.RSMsgBoxes), vbYesNo + vbDefaultButton2 + vbQuestion _
							  , "MailToFile") = MsgBoxResult.No
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any failure, including one while reading the settings, lets the save go on.
            PublicValues.LogError(ex.Message, "DateTimeWarning")
            Return False
        End Try
    End Function
End Module
