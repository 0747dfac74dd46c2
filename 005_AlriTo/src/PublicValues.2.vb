''' <summary>
''' The rest of PublicValues: the session state that the save, ribbon and archive code set and read.
''' </summary>
Partial Module PublicValues
    Public Const M2F_MSG_TITLE As String = "MailToFile"

    ''' <summary>The ribbon that Office handed to RibbonM2F, and whether it has loaded.</summary>
    Public pRibbon As Microsoft.Office.Core.IRibbonUI
    Public pRibbonload As Boolean = False

    ' Many-to-file (a folder tree to disk) and its quiet run.
    Public ManyToFileMode As Boolean = False
    Public ManyToFileQuiet As Boolean = False
    Public BatchMode As Boolean = False
    Public SilentMode As Boolean = False
    Public UpdateCountersOnly As Boolean = False
    Public UpdateLegacyData As Boolean = False
    Public M2FFFLogFromScript As Boolean = False
    Public m_scBeingRunByMacro As Boolean = False

    ' Saving: the folder for attachments saved on their own, and what the last save left.
    ''' <summary>The temp folder that saves go through: pTmpSaveDir, set at startup from GetTmpSavedir.</summary>
    Public Property TmpSaveDir As String
        Get
            Return pTmpSaveDir
        End Get
        Set(ByVal value As String)
            pTmpSaveDir = value
        End Set
    End Property
    Public SkipAttachments As Boolean = False
    Public ProcessAllAttachments As Boolean = False
    Public LastSaveAsError As String = ""
    Public pm2fShowLog As Boolean = False
    Public pm2fNoFiles As Boolean = False
    ''' <summary>The .m2fxml index entries are written (the SaveXml setting, pSaveAsXml), so they go with the saved mail.</summary>
    Public ReadOnly Property pUseM2FXMLFile As Boolean
        Get
            Return pSaveAsXml
        End Get
    End Property
    Public pSplitDB As Boolean = False
    Public pManualSave As Boolean = False
    Public pPhase4Move As Boolean = False
    Public pIxtetro As Boolean = INIRegistryLib.M2FRegSetting("MarkNotArchivedEmail", False)
    Public LOGFINDMAIL As Boolean = False
    Public LegacyMode As Boolean = False
    Public ResaveMode As Boolean = False
    Public CentralDBOnly As Boolean = False
    Public InPhase4 As Boolean = False
    Public DBErrorStatusSet As Boolean = False
    Public UseXmlLookup As Boolean = True
    Public AccountChangedInPurgeMarked As Boolean = False
    Public pSubscribtionID As String = ""

    ''' <summary>Stores whose items could not be reached; they are not tried again this session.</summary>
    Public BlackListedStores As New List(Of String)

    ''' <summary>Values the info screen hands on by name (for example "DType").</summary>
    Public MailToFileValue As New Dictionary(Of String, String)

    ' Auto-archive: the options screen asks for a run, optionally of every rule again.
    Public RunRulesAgain As Boolean = False
    Public StartAutoArchive As Boolean = False

    ''' <summary>True while the licence read is the demo (trial) licence.</summary>
    Public Function IsTrialVersion() As Boolean
        Return M2FLib.MailToFileLicense(False) = Global.M2FRoutines.M2FLicense.TMailToFileLicense.TMailToFileDemo
    End Function

    ''' <summary>The bitness of the host process, "64" or "32".</summary>
    Public Function OL64bit() As String
        Return If(Environment.Is64BitProcess, "64", "32")
    End Function
End Module

Partial Module PublicValues
    ''' <summary>True only in the free version (MTF), which numbers no mails; this is not that version.</summary>
    Friend Const MTF As Boolean = False

    ''' <summary>Named captions; their texts are not in the string tables, so each reads as nothing.</summary>
    Friend NotInheritable Class Captions
        Friend Shared ReadOnly Property RecDocLibMess As String
            Get
                Return If(My.Resources.ResourceManager.GetString("RecDocLibMess"), "")
            End Get
        End Property
    End Class
End Module
