''' <summary>
''' The names under which the add-in compares M2FLib.MailToFileLicense, the licence number that
''' M2FRoutines.M2FLicense (003) reads, or -1 when no licence could be read. Every name stands for
''' one of 003's numbers (M2FRoutines.M2FLicense.TMailToFileLicense); a name with no counterpart
''' there gets a negative number that no licence returns.
''' </summary>
Namespace M2FRoutines
    Public Module M2FLicense
        Public Enum TMailToFileLicense
            NotSet = -1
            _Full = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileFull
            _Demo = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDemo
            _EasyWare = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileEasyWare
            _DocMan = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDocMan
            CEasy = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileEasy
            _SaveAs = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileSaveAs
            _Relatie = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileRelatie
            _Vriend = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileVriend
        End Enum
    End Module
End Namespace

Namespace Global.MailToFileProps
    ''' <summary>The licence levels of the filing dialog (see M2FMetaCollect).</summary>
    Public Enum M2FKeyLevels
        M2F_No_kl = -1
        M2F_Trial_kl = -3
        M2F_Sharepoint_kl = -4
        M2F_Demo_kl = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDemo
        M2F_Easy_kl = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileEasy
        M2F_Smart_kl = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileSaveAs
        M2F_Full_kl = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileFull
    End Enum
End Namespace

''' <summary>The licences for which an opened mail's parent mail is looked up.</summary>
Public Enum eMailToFileLicense
    Mail2Pro = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileFull
    MailToFileXL = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileEasyWare
    Mail2FileTrial = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDemo
    Mail2FileMSI = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDocMan
End Enum

''' <summary>The licence states in which the re-index job only shows the reminder (Reclame).</summary>
Public Enum LicenseType
    NotRegistered = -1
    UnRegistered = -2
    Reminder3x = -3
    ReminderTrial = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDemo
End Enum

Partial Module PublicValues
    ''' <summary>The licences that set how many mails one drop on the drag-and-drop window files.</summary>
    Public Enum M2FLicenseStatus
        x0417 = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileFull
        x0829 = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDemo
        x0932 = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileSaveAs
        x0933 = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileEasy
    End Enum
End Module
