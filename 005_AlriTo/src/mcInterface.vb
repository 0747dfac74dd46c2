Public Class mcInterface

    Private Loaded As Boolean = True
    Private Logged As Boolean
    '============================================================================ MetaCommon
    Public Structure FCMetaCommon
        'Sub C.00  General make_corresp
        Public UseCorr As Boolean
        Public UseKlPr As Boolean
        Public UseFavs As Boolean
        Public UseFldr As Boolean
        Public UsePrev As Boolean
        Public SaveInOL As Boolean
        Public SaveAtt As Boolean
        Public SaveMail As Boolean
        Public SaveParent As Boolean
        Public SaveInOLParent As Boolean
        Public SaveAttParent As Boolean
        Public PrintMail As Boolean
        Public AttFolders As Boolean
        Public AttMailPath As String
        Public AttParentPath As String
        Public NameMailChange As Boolean
        Public NameMailNew As String
        Public NameParentChange As Boolean
        Public NameParentNew As String
        Public RemoveAttachments As Boolean
        Public PrintParent As Boolean
        Public ShowPrintOption As Boolean ' the filing dialog offers printing
        Public IsDemo As Boolean 'banner nodig?
        Public IsEasy As Boolean 'IsEasy
        '// Private Types C.xxx MailToFileCrateXXX
        Public RootCorr As String 'Pad en filter Doel correspondentie
        Public RootKlPr As String 'Doel klantprojecten
        Public RootFldr As String 'Doel in Mailfolders
        Public RootPrev As String 'Doel in Preview-folders
        Public MidDirKl As String
        Public MidDirCr As String
        Public MapCorr As String
        Public MapKlPr As String
        Public MapFldr As String
        Public SubCorr As String
        Public SubKlPr As String
        Public Sub2Corr As String
        Public Sub2KlPr As String
        Public OndwMail As String   '=FusioClauses.OndwMail
        Public OndwParent As String
        Public TitelMail As String
        Public FavDir As String 'naam van de Favorietenmap
        Public FavDefault As String
        Public InitRadio As Integer
        Public DBRef As String
    End Structure
    '============================================================================ MetaInput
    Public Structure FCMetaInput                       'parameters voor het aanroepen van functie frmInputBox

        Public UseSS As Boolean     'gebruikt de Scandome
        Public UseFull As Boolean
        Public UseEasy As Boolean
        Public UseSmart As Boolean
        Public UseSharepoint As Boolean
        Public UseFSDlg As Boolean
        Public ShowReFw As Boolean
        Public ShowAtt As Boolean   'depricated, obsolete
        Public OneMail As Boolean
        Public FormTitl As String   'zet de caption van de modal Form
        Public OwnrHandle As Integer    'de handle van het Windows-window dat het Modale form aanroept. Zodat het image dat is gemarkeerd, kan worden geretourneerd
        Public Nag As NagScreen  'AanmaningsScherm (van EventBased)
        Public TDelText As String
        Public TDelSubdir As Boolean   'depricated, obsolete
        Public TDelMinLen As Integer   'depricated, obsolete
    End Structure
    '============================================================================ MetaOutput
    Public Structure FCMetaOutput                       'Teruggegeven parameters na aanmaoken van mail
        Public Path As String
        Public FileName As String
        Public SourcePath As String
        Public DestinationPath As String
        Public Save As Boolean
        Public SaveParent As Boolean 'depricated, obsolete
        Public DontSave As Boolean      'depricated, obsolete
        Public Cancel As Boolean
        Public Logs As String
        Public SaveDateTime As Date
    End Structure
    Public Structure NagScreen
        Public Show As Boolean
        Public Line1 As String
        Public Line2 As String
        Public RegisterLbl As Boolean
    End Structure

    '============================================================================ FCMeta combined
    Public Structure FCMeta
        ''' <summary>
        ''' Holds the three parameter sets passed to and from the filing dialog. Because it is a
        ''' structure, assigning it or passing it ByVal copies all the nested fields.
        ''' </summary>
        Public ItemSending As Boolean
        Public FCInput As FCMetaInput
        Public FCCommon As FCMetaCommon
        Public FCOutput As FCMetaOutput

    End Structure
    ''' <summary>
    ''' Resets the dialog settings before a new filing run. Only the fields named below are touched.
    ''' Every other field of Meta keeps whatever the previous run left in it, such as RootFldr,
    ''' SaveAtt, AttMailPath, or the output Path and FileName. Meta is passed ByRef because FCMeta
    ''' is a structure, so a ByVal copy would be reset and then thrown away.
    ''' </summary>
    Public Sub EmptyFCMeta(ByRef Meta As FCMeta)
        With Meta.FCInput
            .ShowReFw = False
            .OneMail = False
        End With
        With Meta.FCCommon
            .MapCorr = ""
            .MapFldr = ""
            .MapKlPr = ""
            .RootCorr = ""
            .RootKlPr = ""
            .SaveInOL = False 'Options                        ' ===VervMaheInstellen / MaakSchijfEnOutlookMappen
            ' PrintMail, NameMailChange and PrintParent are read from the stored preferences
            ' rather than cleared, so a reset keeps the user's saved choice. False is passed along
            ' for the case where nothing is stored.
            .PrintMail = INIRegistryLib.M2FRegSetting("PrintMail", False)                           ' ===IO
            .NameMailChange = INIRegistryLib.M2FRegSetting("ChangeNames", False)                    ' ===IO
            .SaveInOLParent = False
            .PrintParent = INIRegistryLib.M2FRegSetting("PrintParent", False)                       ' ===IO
            .SaveParent = False
            .SubCorr = ""
            .OndwMail = ""                    '      TypLocatieSchijf   ' ===IO
            .OndwParent = ""
            .SubKlPr = ""
            .UseCorr = False
            .UseFldr = False
            .UseKlPr = False
        End With
        ' Only Cancel, DontSave and Save are cleared here, so Path, FileName, Logs and SaveDateTime
        ' may still hold the values of an earlier run.
        With Meta.FCOutput
            .Cancel = False
            .DontSave = False
            .Save = False
        End With
    End Sub
#Region "Event Based"

#End Region

End Class
