' Stand-in for the Office shared library (Microsoft.Office.Core: ribbon interfaces, command bars,
' language settings, COM add-ins), the VSTO runtime types that an Outlook add-in is built on
' (Microsoft.Office.Tools.Outlook / .Ribbon: the add-in base class, Factory, the form-region and
' ribbon collections) and stdole's IPictureDisp. The host that loads the add-in (a plain stand-in
' for Outlook) calls the add-in base's Raise* and RibbonExtensibility members, as Office would.
Imports System.Reflection

Namespace Microsoft.Office.Core
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
        ReadOnly Property Tag As String
    End Interface

    Public Interface IRibbonUI
        Sub Invalidate()
        Sub InvalidateControl(ByVal ControlID As String)
        Sub ActivateTabMso(ByVal ControlID As String)
    End Interface

    ''' <summary>A ribbon control as the host hands it to the add-in's callbacks.</summary>
    Public Class RibbonControl
        Implements IRibbonControl
        Public Sub New(ByVal Id As String, Optional ByVal Context As Object = Nothing, Optional ByVal Tag As String = "")
            Me.Id = Id
            Me.Context = Context
            Me.Tag = Tag
        End Sub
        Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
        Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
    End Class

    ''' <summary>The host's ribbon: it records which controls the add-in asked to refresh.</summary>
    Public Class RibbonUI
        Implements IRibbonUI
        Public ReadOnly Invalidated As New List(Of String)
        Public Property ActiveTab As String = ""
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            Invalidated.Add("*")
        End Sub
        Public Sub InvalidateControl(ByVal ControlID As String) Implements IRibbonUI.InvalidateControl
            Invalidated.Add(ControlID)
        End Sub
        Public Sub ActivateTabMso(ByVal ControlID As String) Implements IRibbonUI.ActivateTabMso
            ActiveTab = ControlID
        End Sub
    End Class

    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
    End Enum

    Public Enum MsoAppLanguageID
        msoLanguageIDInstall = 1
        msoLanguageIDUI = 2
        msoLanguageIDHelp = 3
    End Enum

    Public Delegate Sub _CommandBarButtonEvents_ClickEventHandler(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    Public Class CommandBarButton
        Public Event Click As _CommandBarButtonEvents_ClickEventHandler
        Public Property Caption As String = ""
        Public Property Tag As String = ""
        Public Property TooltipText As String = ""
        Public Property Style As MsoButtonStyle
        Public Property BeginGroup As Boolean
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        ''' <summary>A click on the button: Click, with CancelDefault as the handlers leave it.</summary>
        Public Function Execute() As Boolean
            Dim CancelDefault As Boolean = False
            RaiseEvent Click(Me, CancelDefault)
            Return CancelDefault
        End Function
    End Class

    ''' <summary>The command bars of a window: none besides the ribbon here, but present.</summary>
    Public Class CommandBars
        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>Office's language settings: the language of this machine's user interface.</summary>
    Public Class LanguageSettings
        Default Public ReadOnly Property LanguageID(ByVal Id As MsoAppLanguageID) As Integer
            Get
                Return Globalization.CultureInfo.CurrentUICulture.LCID
            End Get
        End Property
    End Class

    ''' <summary>The COM add-ins loaded in the host: none besides the one being run.</summary>
    Public Class COMAddIns
        Implements Collections.IEnumerable
        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As COMAddIn
            Get
                Throw New IndexOutOfRangeException()
            End Get
        End Property
        Public Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return New List(Of Object)().GetEnumerator()
        End Function
    End Class

    Public Class COMAddIn
        Public ReadOnly Property Description As String = ""
        Public ReadOnly Property ProgId As String = ""
        Public Property Connect As Boolean
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Interface RibbonFactory
    End Interface

    ''' <summary>The designer ribbons of a window (the add-in has none: its ribbon is XML).</summary>
    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly m_Factory As RibbonFactory
        Protected Sub New(ByVal Factory As RibbonFactory)
            m_Factory = Factory
        End Sub
        Protected Function GetRibbonContextCollection(Of T As RibbonCollectionBase)(ByVal Context As Object) As T
            Return CType(Activator.CreateInstance(GetType(T), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {m_Factory}, Nothing), T)
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Outlook
    Public Interface Factory
        Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory
    End Interface

    ''' <summary>The factory that the host hands to the add-in.</summary>
    Public Class HostFactory
        Implements Factory, Microsoft.Office.Tools.Ribbon.RibbonFactory
        Public Function GetRibbonFactory() As Microsoft.Office.Tools.Ribbon.RibbonFactory Implements Factory.GetRibbonFactory
            Return Me
        End Function
    End Class

    Public Interface IFormRegion
    End Interface

    Public MustInherit Class FormRegionCollectionBase
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of IFormRegion)
        Protected Sub New(ByVal List As IList(Of IFormRegion))
            MyBase.New(If(List, New List(Of IFormRegion)))
        End Sub
    End Class

    ''' <summary>The base of an Outlook add-in. The host raises Startup and Shutdown and asks for the
    ''' ribbon's callbacks object, as Office does.</summary>
    Public MustInherit Class OutlookAddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New()
        End Sub

        Private ReadOnly m_ServiceProvider As IServiceProvider

        Protected Sub New(ByVal Factory As Factory, ByVal ServiceProvider As IServiceProvider, ByVal PrimaryCookie As String, ByVal Identifier As String)
            m_ServiceProvider = ServiceProvider
        End Sub

        ''' <summary>The host's object of this type (its Application), from the service provider that the host handed in.</summary>
        Protected Function GetHostItem(Of T)(ByVal Type As Type, ByVal Cookie As String) As T
            Return CType(m_ServiceProvider.GetService(Type), T)
        End Function

        ''' <summary>Run once by the host after it made the add-in, before it asks for the ribbon and raises Startup.</summary>
        Protected Overridable Sub Initialize()
        End Sub

        Public Sub RaiseInitialize()
            Initialize()
        End Sub

        ''' <summary>The object whose GetCustomUI gives the ribbon XML; Nothing for no ribbon.</summary>
        Protected Overridable Function CreateRibbonExtensibilityObject() As Object
            Return Nothing
        End Function

        Public Function RibbonExtensibility() As Microsoft.Office.Core.IRibbonExtensibility
            Return TryCast(CreateRibbonExtensibilityObject(), Microsoft.Office.Core.IRibbonExtensibility)
        End Function

        Public Sub RaiseStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Sub RaiseShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace stdole
    Public Interface IPictureDisp
        ReadOnly Property Handle As Integer
        ReadOnly Property Width As Integer
        ReadOnly Property Height As Integer
    End Interface
End Namespace
