' An example host for the add-in of 005_AlriTo. Outlook, the program that loads the add-in, can't
' be had here: this program does Outlook's part and no more, on the Outlook stand-in of stubs/.
' It fills the Inbox from the .eml files of the folder named on its command line, opens a main
' window on it, loads ThisAddIn as Outlook does (Initialize, the ribbon object, GetCustomUI for the
' explorer and the read inspector, Startup, the ribbon's onLoad) and shows one button per control of
' the ribbon XML. Labels, visibility and enabling come from the XML's callbacks; a click calls the
' control's onAction. Where a label reads empty (the string tables' texts were left out), the button
' shows the control's id instead: that is this host's choice.
Imports System.IO
Imports System.Xml.Linq
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Module Program
    Public App As Outlook.Application
    Public AddIn As AlriTo.ThisAddIn
    Public Ribbon As IRibbonExtensibility
    Public ExplorerXml As XDocument
    Public InspectorXml As XDocument
    Public ReadOnly RibbonUI As New RibbonUI()

    Sub Main(ByVal Args() As String)
        If Args.Length = 0 OrElse Not Directory.Exists(Args(0)) Then
            Console.Error.WriteLine("Usage: OutlookHost.exe <folder of .eml files>")
            Environment.Exit(2)
        End If
        Application.EnableVisualStyles()
        Start(Args(0))
        Application.Run(New HostWindow(App.ActiveExplorer(), Nothing))
    End Sub

    ''' <summary>Outlook's start: the Inbox filled from the folder's .eml files, a main window on it, the add-in loaded.</summary>
    Public Sub Start(ByVal EmlFolder As String)
        App = New Outlook.Application()
        Dim Inbox As Outlook.MAPIFolder = App.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        For Each EmlFile As String In Directory.GetFiles(EmlFolder, "*.eml")
            Inbox.AddFromEml(EmlFile)
        Next
        App.Explorers.Add(Inbox)

        AddIn = New AlriTo.ThisAddIn(New Microsoft.Office.Tools.Outlook.HostFactory(), New Services())
        AddIn.RaiseInitialize()
        Ribbon = AddIn.RibbonExtensibility()
        ExplorerXml = XDocument.Parse(Ribbon.GetCustomUI("Microsoft.Outlook.Explorer"))
        InspectorXml = XDocument.Parse(Ribbon.GetCustomUI("Microsoft.Outlook.Mail.Read"))
        AddIn.RaiseStartup()
        Dim OnLoad As XAttribute = ExplorerXml.Root.Attribute("onLoad")
        If OnLoad IsNot Nothing Then CallByName(Ribbon, OnLoad.Value, CallType.Method, RibbonUI)
    End Sub

    ''' <summary>Outlook's end: the main window closes, then the add-in's Shutdown.</summary>
    Public Sub Shutdown()
        Dim Explorer As Outlook.ExplorerWindow = TryCast(App.ActiveExplorer(), Outlook.ExplorerWindow)
        If Explorer IsNot Nothing Then Explorer.Close()
        AddIn.RaiseShutdown()
    End Sub

    ''' <summary>The controls of a ribbon XML that get a button: its buttons and menus.</summary>
    Public Function RibbonControls(ByVal Xml As XDocument) As List(Of XElement)
        Return Xml.Descendants().Where(Function(e) e.Name.LocalName = "button" OrElse e.Name.LocalName = "menu").ToList()
    End Function

    ''' <summary>The control's callback named by the attribute, called with the control; Nothing when it names none.</summary>
    Public Function Callback(ByVal Control As XElement, ByVal AttributeName As String, ByVal Context As Object) As Object
        Dim Name As XAttribute = Control.Attribute(AttributeName)
        If Name Is Nothing Then Return Nothing
        Return CallByName(Ribbon, Name.Value, CallType.Method, New RibbonControl(Control.Attribute("id").Value, Context))
    End Function

    ''' <summary>Hands the add-in Outlook's Application.</summary>
    Private Class Services
        Implements IServiceProvider
        Public Function GetService(ByVal ServiceType As Type) As Object Implements IServiceProvider.GetService
            If ServiceType Is GetType(Outlook.Application) Then Return App
            Return Nothing
        End Function
    End Class
End Module

''' <summary>A main window (explorer: the current folder's items) or a mail's window (inspector), with the ribbon's buttons.</summary>
Public Class HostWindow
    Inherits Form

    Private ReadOnly m_Explorer As Outlook.ExplorerWindow
    Private ReadOnly m_Inspector As Outlook.InspectorWindow
    Private ReadOnly m_Bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Private ReadOnly m_Folders As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Private ReadOnly m_List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False}
    Private ReadOnly m_To As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly m_Subject As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly m_Body As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Private ReadOnly m_Buttons As New Dictionary(Of Button, XElement)
    ''' <summary>The items of the folder shown: the list follows them.</summary>
    Private WithEvents m_Items As Outlook.Items
    Private m_Filling As Boolean
    ''' <summary>The mail selected alone (shown in Outlook's reading pane).</summary>
    Private m_Reading As Object

    Public Sub New(ByVal Explorer As Outlook.Explorer, ByVal Inspector As Outlook.Inspector)
        m_Explorer = TryCast(Explorer, Outlook.ExplorerWindow)
        m_Inspector = TryCast(Inspector, Outlook.InspectorWindow)
        Size = New Drawing.Size(1000, 600)
        If m_Explorer IsNot Nothing Then
            m_List.Columns.Add("Subject", 400) : m_List.Columns.Add("From", 250) : m_List.Columns.Add("Received", 150)
            AddHandler m_List.SelectedIndexChanged, AddressOf ListSelectionChanged
            ' Outlook hands a drag of the selected mails on as text: their subjects.
            AddHandler m_List.ItemDrag, Sub() m_List.DoDragDrop(String.Join(vbCrLf, m_List.SelectedItems.Cast(Of ListViewItem).Select(Function(r) r.Text)), DragDropEffects.Copy Or DragDropEffects.Move)
            Controls.Add(m_List)
            AddHostButton("Open", AddressOf OpenClick)
            AddHostButton("New mail", AddressOf NewMailClick)
            AddHostButton("Close Outlook", Sub() Close())
            m_Bar.Controls.Add(m_Folders)
            ListFolders()
            AddHandler m_Folders.DropDown, AddressOf ListFolders
            AddHandler m_Folders.SelectedIndexChanged, AddressOf FolderChanged
            AddRibbonButtons(ExplorerXml)
            ShowItems()
        Else
            Dim Item As Object = m_Inspector.CurrentItem
            Controls.Add(m_Body)
            If Item.Sent Then
                m_Body.ReadOnly = True
                m_Body.Text = "From: " & Item.SenderName & " <" & Item.SenderEmailAddress & ">" & vbCrLf & "To: " & Item.To & vbCrLf &
                    "Subject: " & Item.Subject & vbCrLf & vbCrLf & Item.Body
                AddRibbonButtons(InspectorXml)
            Else
                Controls.Add(m_Subject) : Controls.Add(New Label With {.Text = "Subject:", .Dock = DockStyle.Top, .AutoSize = True})
                Controls.Add(m_To) : Controls.Add(New Label With {.Text = "To:", .Dock = DockStyle.Top, .AutoSize = True})
                AddHostButton("Send", AddressOf SendClick)
            End If
            Text = m_Inspector.Caption
            ' The window closes with its inspector, also when the add-in closes that.
            AddHandler m_Inspector.Closing, AddressOf InspectorClosed
        End If
        Controls.Add(m_Bar)
        AddHandler Shown, AddressOf WindowActivated
        AddHandler Activated, AddressOf WindowActivated
    End Sub

    Private Sub AddHostButton(ByVal Label As String, ByVal Click As EventHandler)
        Dim B As New Button With {.Text = Label, .AutoSize = True}
        AddHandler B.Click, Click
        m_Bar.Controls.Add(B)
    End Sub

    Private Sub AddRibbonButtons(ByVal Xml As XDocument)
        For Each Control As XElement In RibbonControls(Xml)
            Dim B As New Button With {.AutoSize = True}
            m_Buttons(B) = Control
            AddHandler B.Click, AddressOf RibbonClick
            m_Bar.Controls.Add(B)
        Next
        UpdateRibbonButtons()
    End Sub

    ''' <summary>Asks the callbacks for each button's label, visibility and enabling (and its image, which is not shown).</summary>
    Private Sub UpdateRibbonButtons()
        For Each Pair As KeyValuePair(Of Button, XElement) In m_Buttons
            Dim Label As String = CStr(Callback(Pair.Value, "getLabel", Context()))
            If String.IsNullOrEmpty(Label) Then Label = Pair.Value.Attribute("id").Value
            Pair.Key.Text = Label
            Pair.Key.Visible = CBool(If(Callback(Pair.Value, "getVisible", Context()), True))
            Pair.Key.Enabled = CBool(If(Callback(Pair.Value, "getEnabled", Context()), True))
            Try
                Callback(Pair.Value, "getImage", Context())
            Catch ex As NotImplementedException
                ' Mono's AxHost.GetIPictureDispFromPicture throws: the button goes without image.
            End Try
        Next
    End Sub

    Private Function Context() As Object
        Return If(CType(m_Explorer, Object), m_Inspector)
    End Function

    Private Sub RibbonClick(ByVal sender As Object, ByVal e As EventArgs)
        If m_Inspector IsNot Nothing Then m_Inspector.RaiseActivate()
        Callback(m_Buttons(CType(sender, Button)), "onAction", Context())
        ShowItems()
        UpdateRibbonButtons()
    End Sub

    Private Sub WindowActivated(ByVal sender As Object, ByVal e As EventArgs)
        If m_Explorer IsNot Nothing Then m_Explorer.RaiseActivate() : ShowItems() Else m_Inspector.RaiseActivate()
        UpdateRibbonButtons()
    End Sub

    Private Sub ShowItems() Handles m_Items.ItemAdd, m_Items.ItemRemove
        If m_Explorer Is Nothing Then Return
        Text = m_Explorer.Caption
        m_Items = m_Explorer.CurrentFolder.Items
        m_Filling = True
        m_List.Items.Clear()
        For Each Item As Object In m_Items
            Dim Row As New ListViewItem(New String() {Item.Subject, Item.SenderName, If(Item.Sent, Item.ReceivedTime.ToString(), "")}) With {.Tag = Item}
            m_List.Items.Add(Row).Selected = m_Explorer.Selection.Contains(Item)
        Next
        m_Filling = False
        ' Mails that left the folder leave the selection.
        If m_List.SelectedItems.Count <> m_Explorer.Selection.Count Then ListSelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub FolderChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_Explorer.CurrentFolder = CType(m_Folders.SelectedItem, Outlook.MAPIFolder)
        ShowItems()
    End Sub

    Private Sub ListSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_Filling Then Return
        m_Explorer.ClearSelection()
        For Each Row As ListViewItem In m_List.SelectedItems
            m_Explorer.AddToSelection(Row.Tag)
        Next
        ' As Outlook does, the mail read in the list is marked read when the selection leaves it.
        Dim Read As Object = m_Reading
        If Read IsNot Nothing AndAlso sender Is m_List AndAlso Not m_Explorer.Selection.Contains(Read) Then BeginInvoke(New MethodInvoker(Sub() Read.UnRead = False))
        m_Reading = If(m_List.SelectedItems.Count = 1, m_List.SelectedItems(0).Tag, Nothing)
    End Sub

    Private Sub OpenClick(ByVal sender As Object, ByVal e As EventArgs)
        If m_List.SelectedItems.Count = 0 Then Return
        Dim Item As Object = m_List.SelectedItems(0).Tag
        Item.Display()
        Call New HostWindow(Nothing, App.ActiveInspector()).Show()
        ' The opened mail is marked read, as Outlook does.
        Item.UnRead = False
    End Sub

    Private Sub NewMailClick(ByVal sender As Object, ByVal e As EventArgs)
        App.CreateItem(Outlook.OlItemType.olMailItem).Display()
        Call New HostWindow(Nothing, App.ActiveInspector()).Show()
    End Sub

    ''' <summary>Sends the new mail: ItemSend, then it goes where Outlook puts it (its sent-mail folder).</summary>
    Private Sub SendClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As Object = m_Inspector.CurrentItem
        Item.To = m_To.Text : Item.Subject = m_Subject.Text : Item.Body = m_Body.Text
        Item.Send()
        If App.Inspectors.OfType(Of Outlook.InspectorWindow)().Contains(m_Inspector) Then Return
        Close()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        If m_Explorer IsNot Nothing Then
            Shutdown()
        ElseIf App.Inspectors.OfType(Of Outlook.InspectorWindow)().Contains(m_Inspector) Then
            RemoveHandler m_Inspector.Closing, AddressOf InspectorClosed
            m_Inspector.Close(Outlook.OlInspectorClose.olDiscard)
        End If
    End Sub

    Private Sub InspectorClosed()
        Close()
    End Sub

    Private Sub ListFolders()
        m_Folders.Items.Clear()
        m_Folders.Items.AddRange(AllFolders(App.Session.DefaultStore.GetRootFolder()).ToArray())
        m_Folders.SelectedItem = m_Explorer.CurrentFolder
    End Sub

    Private Shared Iterator Function AllFolders(ByVal Folder As Outlook.MAPIFolder) As IEnumerable(Of Outlook.MAPIFolder)
        For Each Child As Outlook.MAPIFolder In Folder.Folders
            Yield Child
            For Each Grandchild As Outlook.MAPIFolder In AllFolders(Child)
                Yield Grandchild
            Next
        Next
    End Function
End Class
