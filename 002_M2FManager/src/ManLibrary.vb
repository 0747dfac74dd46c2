Imports Microsoft.Win32

''' <summary>
''' Repairs Outlook's hold on the add-in: its resiliency lists and its connect (load) values.
''' </summary>
Module ManLibrary
    Private Const ConnectPath As String = "Software\Microsoft\Office\Outlook\Addins\MailToFile.Connect"

    Private Function ResiliencyPath(ByVal ListName As String) As String
        Return "SOFTWARE\Microsoft\Office\" & modRegistryNew.GetRegistryOulookVersion() & "\Outlook\Resiliency\" & ListName
    End Function

    ''' <summary>
    ''' Removes the add-in's entries from one of Outlook's resiliency lists (DisabledItems,
    ''' CrashingAddinList). An entry is the add-in's when its name, or its data (binary data as
    ''' UTF-16 text), names MailToFile; the entries of other add-ins stay.
    ''' </summary>
    Friend Sub DeleteJUResiliencyValues(ByVal ListName As String)
        Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey(ResiliencyPath(ListName), True)
            If rk Is Nothing Then Exit Sub
            For Each sName As String In rk.GetValueNames()
                Dim Data As Object = rk.GetValue(sName)
                Dim sData As String = If(TypeOf Data Is Byte(), System.Text.Encoding.Unicode.GetString(Data), CStr(Data))
                If (sName & sData).ToLower.Contains("mailtofile") Then rk.DeleteValue(sName)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Keeps Outlook from disabling the add-ins and turns off inline replies, unless
    ''' RegistryChanges is "false".
    ''' </summary>
    Friend Sub SetResiliencyEtc()
        If GetM2FRegINIValue(M2FRegType.MailToFile_SETTINGS, "RegistryChanges", "true").ToLower() = "false" Then Exit Sub
        Dim sOffice As String = "SOFTWARE\Microsoft\Office\" & modRegistryNew.GetRegistryOulookVersion()
        modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, sOffice & "\Outlook\Message", "DisableReadingPaneCompose", 1, RegistryValueKind.DWord)
        modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, ResiliencyPath("DoNotDisableAddinList"), "MailToFile.Connect", 1, RegistryValueKind.DWord)
        modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, ResiliencyPath("DoNotDisableAddinList"), "MailToFileManager.Connect", 1, RegistryValueKind.DWord)
    End Sub

    ''' <summary>Has Outlook load the add-in at start-up for this user (LoadBehavior 3).</summary>
    Friend Sub SetConnectValues()
        modRegistryNew.SetRegistryValue(RegistryHive.CurrentUser, ConnectPath, "LoadBehavior", 3, RegistryValueKind.DWord)
    End Sub

    ''' <summary>Removes this user's connect values, leaving the registration that loads it.</summary>
    Friend Sub RemoveConnectValues()
        Registry.CurrentUser.DeleteSubKeyTree(ConnectPath, False)
    End Sub

    Friend Function GetRegistryStringValue(ByVal regHive As RegistryHive, ByVal keyName As String, ByVal valueName As String) As String
        Return modRegistry.GetRegistryStringValue(regHive, keyName, valueName)
    End Function
End Module
