Imports InstallFinalizer
Imports Microsoft.Win32
Imports Xunit

Public Class InstallFinalizerTests
    Private Function WriteIni(ByVal Text As String) As String
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        IO.File.WriteAllText(sFile, Text)
        Return sFile
    End Function

    <Fact>
    Public Sub Dummy()
        Assert.Equal("a", modRegistry.GetDir("a", False))
    End Sub
End Class
