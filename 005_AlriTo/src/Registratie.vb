''' <summary>
''' Keeps the registration (name and code) from before the registration dialog, so that a
''' cancelled or failed registration can put it back.
''' </summary>
Module Registratie
    Private m_SavedRCode As String = ""
    Private m_SavedINaam As String = ""

    Friend Sub RegSaveValues()
        m_SavedRCode = M2FLib.RegRCode()
        m_SavedINaam = M2FLib.RegINaam()
    End Sub

    ''' <summary>Writes the kept registration back and reads the licence again.</summary>
    Friend Sub RegRestoreValues()
        Try
            LanReg.REG.Restore(m_SavedRCode, m_SavedINaam)
            M2FLib.MailToFileLicense(True)
        Catch ex As Exception
            LogError(ex.Message, "RegRestoreValues")
        End Try
    End Sub
End Module
