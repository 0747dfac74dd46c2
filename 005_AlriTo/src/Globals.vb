' Holds add-in wide singletons: the add-in instance, the Outlook tools factory, and ribbon and
' form-region collections that are built on first read. ThisAddIn and Factory are write-once, so a
' second assignment throws NotSupportedException. Ribbons depends on Factory having been set
' first, and FormRegions depends on ThisAddIn. The collection classes are typed wrappers over the
' Office tools base collections, and their Explorer or Inspector indexers narrow the result to one
' Outlook window.
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0")> _
Partial Friend NotInheritable Class Globals
    
    Private Shared _factory As Microsoft.Office.Tools.Outlook.Factory
    
    Private Shared _ThisRibbonCollection As ThisRibbonCollection
    
    Private Shared _ThisFormRegionCollection As ThisFormRegionCollection
    
    ''' <summary>
    ''' The private constructor prevents instances, so all access goes through the shared members.
    ''' </summary>
    Private Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The guard checks for Nothing, not for a first assignment, so assigning Nothing leaves the
    ''' property open to be set again; a second non-Nothing assignment throws.
    ''' </summary>
    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return Globals._ThisAddIn
        End Get
        Set
            If (Globals._ThisAddIn Is Nothing) Then
                Globals._ThisAddIn = value
            Else
                Throw New System.NotSupportedException
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Uses the same write-once rule as ThisAddIn, and Ribbons reads this value when it first
    ''' builds its collection.
    ''' </summary>
    Friend Shared Property Factory() As Microsoft.Office.Tools.Outlook.Factory
        Get
            Return Globals._factory
        End Get
        Set
            If (Globals._factory Is Nothing) Then
                Globals._factory = value
            Else
                Throw New System.NotSupportedException
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Built once from the factory's ribbon factory, then returned from the cached field on every
    ''' later read; Factory must already be set or the first read fails.
    ''' </summary>
    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If (Globals._ThisRibbonCollection Is Nothing) Then
                Globals._ThisRibbonCollection = New ThisRibbonCollection(Globals.Factory.GetRibbonFactory)
            End If
            Return Globals._ThisRibbonCollection
        End Get
    End Property
    
    ''' <summary>
    ''' Wraps the list returned by ThisAddIn.GetFormRegions() on first read, so ThisAddIn must be
    ''' assigned before this property is used.
    ''' </summary>
    Friend Shared ReadOnly Property FormRegions() As ThisFormRegionCollection
        Get
            If (Globals._ThisFormRegionCollection Is Nothing) Then
                Globals._ThisFormRegionCollection = New ThisFormRegionCollection(Globals.ThisAddIn.GetFormRegions)
            End If
            Return Globals._ThisFormRegionCollection
        End Get
    End Property
End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase
    
    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
    
    ''' <summary>
    ''' Returns the ribbons bound to one inspector window, taken from the base class context lookup
    ''' and typed as this same collection class.
    ''' </summary>
    Default Friend Overloads ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property
    
    Default Friend Overloads ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property
End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class ThisFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase
    
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub
    
    ''' <summary>
    ''' Each read asks the add-in again for the regions of this explorer window and wraps them as a
    ''' WindowFormRegionCollection, with nothing cached here.
    ''' </summary>
    Default Friend Overloads ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection)),WindowFormRegionCollection)
        End Get
    End Property
    
    Default Friend Overloads ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection)),WindowFormRegionCollection)
        End Get
    End Property
End Class

''' <summary>
''' Typed wrapper for the form regions of a single explorer or inspector window, as returned by the
''' indexers above.
''' </summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class WindowFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase
    
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub
End Class
