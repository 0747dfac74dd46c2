Imports M2FManager
Imports Microsoft.Win32
Imports Xunit

' Main works on this user's registry (and the machine's WOW6432Node add-in key); each test
' starts from and leaves behind a registry without the keys it touches.
<Collection("Registry")>
Public Class StartupModuleTests
    Implements IDisposable

    Private Const Office As String = "SOFTWARE\Microsoft\Office\14.0\Outlook"
    Private Const Connect As String = "Software\Microsoft\Office\Outlook\Addins\MailToFile.Connect"
    Private Const MachineConnect As String = "Software\WOW6432Node\Microsoft\Office\Outlook\Addins\MailToFile.Connect"

    ''' <summary>
    ''' Dispose runs first to clear leftovers from an earlier run, then each resiliency list gets
    ''' one entry for the add-in and one unrelated entry, so the tests can check that only the
    ''' add-in's entries go.
    ''' </summary>
    Public Sub New()
        Dispose()
        Using rk As RegistryKey = Registry.CurrentUser.CreateSubKey(Office & "\Resiliency\DisabledItems")
            ' DisabledItems values are binary UTF-16 bytes of a DLL path, so the entry has to be
            ' found from the decoded bytes, not from its value name.
            rk.SetValue("1A2B", Text.Encoding.Unicode.GetBytes("C:\Program Files\MailToFile\MailToFile.dll"), RegistryValueKind.Binary)
            rk.SetValue("3C4D", Text.Encoding.Unicode.GetBytes("C:\Program Files\Other\Other.dll"), RegistryValueKind.Binary)
        End Using
        Using rk As RegistryKey = Registry.CurrentUser.CreateSubKey(Office & "\Resiliency\CrashingAddinList")
            rk.SetValue("MailToFile.Connect", 1, RegistryValueKind.DWord)
            rk.SetValue("Other.Connect", 1, RegistryValueKind.DWord)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Registry paths ignore case, so deleting this tree also removes the per-user Connect key;
        ' passing False means a missing key does not throw.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\Microsoft\Office", False)
        modRegistry.DeleteM2FRegValue(modRegistry.M2FRegType.MailToFile_SETTINGS, "RegistryChanges")
        Registry.LocalMachine.DeleteSubKeyTree(MachineConnect, False)
    End Sub

    Private Function ValueOf(ByVal Path As String, ByVal Name As String) As Object
        Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey(Path)
            ' A missing key and a missing value both give Nothing, so Assert.Null covers either
            ' case.
            Return If(rk Is Nothing, Nothing, rk.GetValue(Name))
        End Using
    End Function

    <Fact>
    Public Sub MainClearsTheAddinsResiliencyEntriesAndConnectsIt()
        StartupModule.Main(New String() {})

        Assert.Null(ValueOf(Office & "\Resiliency\DisabledItems", "1A2B"))
        Assert.Null(ValueOf(Office & "\Resiliency\CrashingAddinList", "MailToFile.Connect"))
        Assert.NotNull(ValueOf(Office & "\Resiliency\DisabledItems", "3C4D"))
        Assert.NotNull(ValueOf(Office & "\Resiliency\CrashingAddinList", "Other.Connect"))
        ' A DWORD comes back as a boxed Integer, which is why these compare against the Integer 1.
        Assert.Equal(1, ValueOf(Office & "\Resiliency\DoNotDisableAddinList", "MailToFile.Connect"))
        Assert.Equal(1, ValueOf(Office & "\Resiliency\DoNotDisableAddinList", "MailToFileManager.Connect"))
        Assert.Equal(1, ValueOf(Office & "\Message", "DisableReadingPaneCompose"))
        Assert.Equal(3, ValueOf(Connect, "LoadBehavior"))
    End Sub

    <Fact>
    Public Sub ALoadBehaviorOf3InEitherHiveRemovesTheConnectValues()
        ' When the per-user LoadBehavior is already 3, Main deletes the whole per-user Connect key
        ' instead of writing it.
        Registry.CurrentUser.CreateSubKey(Connect).SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
        StartupModule.Main(New String() {})
        Assert.Null(Registry.CurrentUser.OpenSubKey(Connect))

        Registry.CurrentUser.CreateSubKey(Connect).SetValue("LoadBehavior", 2, RegistryValueKind.DWord)
        ' A LoadBehavior of 3 in the machine's WOW6432Node key has the same effect, even though
        ' the per-user value is 2.
        Registry.LocalMachine.CreateSubKey(MachineConnect).SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
        StartupModule.Main(New String() {})
        Assert.Null(Registry.CurrentUser.OpenSubKey(Connect))
    End Sub

    <Fact>
    Public Sub RegistryChangesFalseLeavesTheResiliencyListsAlone()
        modRegistry.SetM2FRegValue(modRegistry.M2FRegType.MailToFile_SETTINGS, "RegistryChanges", "False")
        StartupModule.Main(New String() {})
        Assert.Null(ValueOf(Office & "\Resiliency\DoNotDisableAddinList", "MailToFile.Connect"))
        Assert.Null(ValueOf(Office & "\Message", "DisableReadingPaneCompose"))
        ' The add-in's DisabledItems entry is still removed with RegistryChanges set to "False";
        ' only the two writes checked above are skipped.
        Assert.Null(ValueOf(Office & "\Resiliency\DisabledItems", "1A2B"))
    End Sub
End Class
