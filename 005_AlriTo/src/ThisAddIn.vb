Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in class that Outlook loads, and the add-in object (Globals.ThisAddIn, reached as
''' PublicValues.AddIn): the Outlook Application that the host hands in, the explorer and inspector
''' wrappers, and the Outlook folders and item collections that the add-in keeps. Startup runs
''' AddInCode.OnStartup and shutdown OnShutdown; Outlook's events are joined here to their handlers.
''' </summary>
Partial Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Friend WithEvents Application As Outlook.Application
    Private ReadOnly m_ActiveIExplorers As New List(Of ExplorerWrapper)
    Private ReadOnly m_ActiveIInspectors As New List(Of InspectorWrapper)
    Private WithEvents m_Explorers As Outlook.Explorers
    Private WithEvents m_Inspectors As Outlook.Inspectors
    Private m_MailTempFolder As Outlook.MAPIFolder
    Private WithEvents m_MailToArchiveItems As Outlook.Items
    Private WithEvents m_SentItems As Outlook.Items

    Public Sub New(ByVal Factory As Microsoft.Office.Tools.Outlook.Factory, ByVal ServiceProvider As IServiceProvider)
        MyBase.New(Factory, ServiceProvider, "AddIn", "ThisAddIn")
        Globals.Factory = Factory
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Application = GetHostItem(Of Outlook.Application)(GetType(Outlook.Application), "Application")
        Globals.ThisAddIn = Me
    End Sub

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Startup
        PublicValues.StartLogging()
        AddInCode.OnStartup()
    End Sub

    Private Sub ThisAddIn_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
        AddInCode.OnShutdown()
    End Sub

    Protected Overrides Function CreateRibbonExtensibilityObject() As Object
        Return New RibbonM2F()
    End Function

    ''' <summary>The result of OnItemSend is the send's cancel flag.</summary>
    Private Sub Application_ItemSend(ByVal Item As Object, ByRef Cancel As Boolean) Handles Application.ItemSend
        Cancel = AddInCode.OnItemSend(Item)
    End Sub

    Private Sub m_Inspectors_NewInspector(ByVal Inspector As Outlook.Inspector) Handles m_Inspectors.NewInspector
        AddInCode.AddInspector(Inspector, InspectorControl.PreviousActiveOLWindow(), Application.Explorers.Count)
    End Sub

    Private Sub m_Explorers_NewExplorer(ByVal Explorer As Outlook.Explorer) Handles m_Explorers.NewExplorer
        AddInCode.AddExplorer(Explorer)
    End Sub

    Private Sub m_MailToArchiveItems_ItemAdd(ByVal Item As Object) Handles m_MailToArchiveItems.ItemAdd
        AddInCode.OnArchiveItemAdd(Item)
    End Sub

    Private Sub m_MailToArchiveItems_ItemRemove() Handles m_MailToArchiveItems.ItemRemove
        AddInCode.OnArchiveItemRemove()
    End Sub

    ''' <summary>DirectSend: the sent mails land in Sent Items, not in the temp folder.</summary>
    Private Sub m_SentItems_ItemAdd(ByVal Item As Object) Handles m_SentItems.ItemAdd
        AddInCode.OnArchiveItemAdd(Item)
    End Sub

    ''' <summary>The folder that ManyToFile must find empty before it starts.</summary>
    Friend x0388 As Outlook.MAPIFolder

    ''' <summary>Outlook's open explorers.</summary>
    Friend ReadOnly Property OLExplorers As Outlook.Explorers
        Get
            Return GetOLExplorers(False)
        End Get
    End Property

    Friend Function GetOLActiveIExplorers(ByVal Refresh As Boolean) As List(Of ExplorerWrapper)
        Return m_ActiveIExplorers
    End Function

    Friend Function GetOLActiveIInspectors(ByVal Refresh As Boolean) As List(Of InspectorWrapper)
        Return m_ActiveIInspectors
    End Function

    ''' <summary>Outlook's explorers, read once; Reset drops the kept collection.</summary>
    Friend Function GetOLExplorers(ByVal Reset As Boolean) As Outlook.Explorers
        If Reset Then m_Explorers = Nothing : Return Nothing
        If m_Explorers Is Nothing AndAlso Application IsNot Nothing Then m_Explorers = Application.Explorers
        Return m_Explorers
    End Function

    ''' <summary>Outlook's inspectors, read once; Reset drops the kept collection, Renew reads it again.</summary>
    Friend Function GetOLInspectors(ByVal Reset As Boolean, Optional ByVal Renew As Boolean = False) As Outlook.Inspectors
        If Reset Or Renew Then m_Inspectors = Nothing
        If Reset Then Return Nothing
        If m_Inspectors Is Nothing AndAlso Application IsNot Nothing Then m_Inspectors = Application.Inspectors
        Return m_Inspectors
    End Function

    ''' <summary>The temp folder of mails being sent; a folder given is kept, Reset drops it.</summary>
    Friend Function GetOLMailTempFolder(Optional ByVal Reset As Boolean = False, Optional ByVal Folder As Outlook.MAPIFolder = Nothing) As Outlook.MAPIFolder
        If Reset Then m_MailTempFolder = Nothing : Return Nothing
        If Folder IsNot Nothing Then m_MailTempFolder = Folder
        Return m_MailTempFolder
    End Function

    ''' <summary>The items of the temp folder; the collection given is kept, Reset drops it.</summary>
    Friend Function GetOLMailToArchiveItems(Optional ByVal Reset As Boolean = False, Optional ByVal Items As Outlook.Items = Nothing) As Outlook.Items
        If Reset Then m_MailToArchiveItems = Nothing : Return Nothing
        If Items IsNot Nothing Then m_MailToArchiveItems = Items
        Return m_MailToArchiveItems
    End Function

    ''' <summary>The items of the Sent Items folder; the collection given is kept, Reset drops it.</summary>
    Friend Function GetOLSentItems(Optional ByVal Reset As Boolean = False, Optional ByVal Items As Outlook.Items = Nothing) As Outlook.Items
        If Reset Then m_SentItems = Nothing : Return Nothing
        If Items IsNot Nothing Then m_SentItems = Items
        Return m_SentItems
    End Function

    ''' <summary>The index in GetOLActiveIExplorers of the wrapper of Outlook's active explorer, or -1.</summary>
    Friend Function GetActiveExplorer() As Integer
        If Application Is Nothing OrElse Application.ActiveExplorer Is Nothing Then Return -1
        For i As Integer = 0 To m_ActiveIExplorers.Count - 1
            If m_ActiveIExplorers(i) IsNot Nothing AndAlso m_ActiveIExplorers(i).ThisExplorer Is Application.ActiveExplorer Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The viewer program that files beside the add-in (004).</summary>
    Friend Function FileOpenExe() As String
        Return "FileOpenXL.exe"
    End Function

    Friend Function GetFormRegions(Optional ByVal Window As Object = Nothing, Optional ByVal CollectionType As System.Type = Nothing) As IList(Of Microsoft.Office.Tools.Outlook.IFormRegion)
        Return New List(Of Microsoft.Office.Tools.Outlook.IFormRegion)
    End Function
End Class

Partial Friend NotInheritable Class Globals
    Private Shared _ThisAddIn As ThisAddIn
End Class

Partial Module PublicValues
    ''' <summary>The add-in object.</summary>
    Friend ReadOnly Property AddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property
End Module
