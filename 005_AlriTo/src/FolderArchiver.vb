Imports Microsoft.Office.Interop

Public Class FolderArchiver

    Public Class ArchiveType
        Friend AT_OLFolder As Outlook.MAPIFolder
        Friend AT_OLSubFolder As Outlook.MAPIFolder
        Friend AT_SaveDir As String
    End Class
    Private WithEvents OLFolderItems As Outlook.Items
    Private m_OLFolderHandle As Integer
    Private m_ArchiveCollection As List(Of ArchiveType)


#Region "Eigen events"
    Private Sub Class_Terminate_Renamed()
        OLFolderItems = Nothing
        ' The Int16 counter overflows if there are more than 32767 entries.
        For L_Counter As Int16 = 0 To m_ArchiveCollection.Count - 1
            m_ArchiveCollection.Item(L_Counter).AT_OLFolder = Nothing
            m_ArchiveCollection.Item(L_Counter).AT_OLSubFolder = Nothing
        Next
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Used as a zero-based index into ArchiveCollection, so it must be below its Count.
    ''' </summary>
    Public Property OLFolderHandle As Integer
        Get
            Return m_OLFolderHandle
        End Get
        Set(value As Integer)
            m_OLFolderHandle = value
        End Set
    End Property

    Public Property ArchiveCollection As List(Of ArchiveType)
        Get
            Return m_ArchiveCollection
        End Get
        Set(value As List(Of ArchiveType))
            m_ArchiveCollection = value
        End Set
    End Property
#End Region

#Region "Init"
    Public Sub InitObjects()
        On Error GoTo L0:
        ' Holding the Items collection in the WithEvents field is what keeps ItemAdd firing.
        ' ArchiveCollection and OLFolderHandle must be set first; a bad index is only logged, and
        ' then no events arrive.
        OLFolderItems = m_ArchiveCollection.Item(m_OLFolderHandle).AT_OLFolder.Items
        Exit Sub

L0:
        PublicValues.Logger.ErrorR("FolderArchiver.InitObjects: " & Err.Description, Err.Number)
        Exit Sub
    End Sub
#End Region

#Region "Item toegevoegd"
    Private Sub OLFolderItems_ItemAdd(Item As Object) Handles OLFolderItems.ItemAdd
        Dim ML_M2FMail As M2F_Mail
        If Not PublicValues.x0661 Then
            'Moet doen aangeroepen worden (genormaal gedeelte is uitgezet)
            Exit Sub
        End If
        ' pItemAddRunning is True while an ItemAdd is being handled, so an item added during that time is
        ' skipped and not archived.
        If PublicValues.pItemAddRunning Then
            Exit Sub
        End If

        'Veiligheidskoptje voor X0660
        If PublicValues.x0660 Then
            PublicValues.LogMessage("OLFolderItems_ItemAdd wordt aangeroepen terwijl x0660 = True !!")
            PublicValues.pItemAddRunning = False
        Else
            PublicValues.pItemAddRunning = True
            PublicValues.LogMethod("OLFolderItems_ItemAdd")
            On Error GoTo L1:
            PublicValues.LogValue("Huidige Folder", Me.m_ArchiveCollection.Item(m_OLFolderHandle).AT_OLFolder.Name)
            ProcessOLItem(m_ArchiveCollection.Item(m_OLFolderHandle).AT_SaveDir, m_ArchiveCollection.Item(m_OLFolderHandle).AT_OLSubFolder, Item, ML_M2FMail)
            If PublicValues.x0662 Then
                PublicValues.LogMessage("Melding aan gebruiker NA AFLOOP VAN ITEMADD: " & LanReg.LAN.ResString(75, ILang.ResStringType.RSMsgBoxes))
                MsgBox(LanReg.LAN.ResString(75, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Information, "MailToFile")
                PublicValues.LogValue("x0661 (Knop geklikt (auto-arch. was WEL bezig)", PublicValues.x0661)
            End If
' Reached both after normal processing and through Resume L0, so the guard is always cleared and
' later items are handled again.
L0:
            On Error Resume Next
            PublicValues.pItemAddRunning = False
            PublicValues.LogMethod("OLFolderItems_ItemAdd", False)
        End If

        ' Keeps the normal path from falling into the error handler.
        Exit Sub
L1:
        PublicValues.Logger.ErrorR(Err.Description, Err.Number)
        Resume L0
    End Sub


#End Region

#Region "Private Functions And Subroutines"
    Private Sub ProcessOLItem(ByRef SaveDir As String, ByRef SubFolder As Outlook.Folder,
        Optional ByRef OLObject As Object = Nothing, Optional ByRef M2FObject As M2F_Mail = Nothing)
        Dim SL_M2F As M2F_Mail
        Dim SL_FCMetaData As mcInterface.FCMeta
        PublicValues.LogMethod("ProcessOLItem")


        'Controleer of het bestand al is gearchiveerd.
        'Dat is met name van belang in het geval van geneste archieven.
        'Bijvoorbeeld: getriggerd vanuit 'Postvak In', de mailbox van de gebruiker. De mail kan
        'ook naar een sub-folder verplaatst worden en dan nogmaals gearchiveerd worden
        'vanuit AddInCode.OutlookSubFolderHeader
        If SaveDir Like vbEmptyString Then
            PublicValues.LogMethod("ProcessOLItem (SaveDir Like vbEmptyString)", False)
            Exit Sub
        End If

        On Error GoTo L0:
        ' A passed Outlook item takes priority over a passed M2F_Mail.
        If Not OLObject Is Nothing Then
            On Error Resume Next
            PublicValues.LogValue("OLObject", OLObject)
            On Error GoTo L0:
            SL_M2F = New M2F_Mail
            SL_M2F.Make(OLObject)
        ElseIf Not M2FObject Is Nothing Then
            SL_M2F = M2FObject
        Else
            PublicValues.LogMethod("ProcessOLItem (OLObject AND M2FObject NOTHING!)", False)
            Exit Sub
        End If

        ' An item that already has an archive ID is neither saved again nor moved.
        If SL_M2F.SavedArchiveID <> SL_M2F.NoID Then
            'Al een Archive ID aanwezig?
            'Oke laten we werken
            SL_M2F = Nothing
            PublicValues.LogMethod("ProcessOLItem (Heeft al Archive ID!!)", False)
            Exit Sub
        End If




        '***********************************************
        'Bewaarfunctie (oproepen)
        '***********************************************
        SL_FCMetaData.ItemSending = False   'Niet van toepassing voor mail archivering
        SL_FCMetaData.FCCommon.SaveAtt = M2FMetaCollect.GetSaveAttValue()   'Software
        SL_FCMetaData.FCCommon.SaveInOL = Conversions.LongToBool(1) 'Archivering vanuit Outlook
        SL_FCMetaData.FCOutput.Path = SaveDir 'Het doelpad (Archivering!)
        SL_FCMetaData.FCCommon.OndwMail = SL_M2F.MySubject
        FCBewaar.Phase2(SL_FCMetaData, Nothing, SL_M2F, Nothing, False, True, False)

        If Not SubFolder Is Nothing Then
            ' The item is moved only when it is not already in the subfolder.
            If Not SL_M2F.oRDOMail.Parent Is SubFolder Then
                'Is bestand niet in Folder, dan verplaatsen (in dit geval ook anders gemerkte mappen)
                PublicValues.LogMessage("EMail.Move(SubFolder)")
                SL_M2F.Move(SubFolder)
            End If
        End If
        AddInCode.LogMailSaved(SL_M2F, "PI1")
        SL_M2F = Nothing

' Normal processing also falls through here. Err.Number is zero then, so LogMailSaved runs only once.
L0:
        If Err.Number Then
            PublicValues.Logger.ErrorR("ProcessOLItem: " & Err.Description, Err.Number)
            Err.Clear()
            AddInCode.LogMailSaved(SL_M2F, "PI2")
            SL_M2F = Nothing
        End If
        PublicValues.LogMethod("ProcessOLItem", False)
    End Sub

#End Region

End Class
