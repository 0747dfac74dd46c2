' COM interop declarations for a component that reads and writes a file's document properties. The
' `_OleDocumentProperties` object is the entry point: it opens a file, exposes a
' `SummaryProperties` object with title, subject, author and comments, exposes a
' `CustomProperties` collection of named `CustomProperty` values, and saves or closes the file.
' All types carry `TypeIdentifier`, so they are matched to the component by GUID and called
' through the listed DispIds. `Option Strict Off` lets callers use these members late-bound.
Option Strict Off
Option Explicit On

Imports FileOpenXL
Namespace Global.DSOFile

''' <summary>
''' `DefaultMember("Name")` makes `Name`, at DispId 0, the default member, so using the object where
''' a value is expected yields its name.
''' </summary>
<Runtime.InteropServices.ComImport()>
<System.Reflection.DefaultMember("Name")>
<Runtime.InteropServices.Guid("58968145-CF01-4341-995F-2EE093F6ABA3")>
<Runtime.InteropServices.TypeIdentifier()>
Public Interface _OleDocumentProperties
    ''' <summary>
    ''' `Open` takes the file name as a BSTR; leaving out the optional arguments opens read-write
    ''' with options 0, which is `dsoOptionDefault`.
    ''' </summary>
    <Runtime.InteropServices.DispId(65537)>
    Sub Open(<Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> ByVal sFileName As String, <Runtime.InteropServices.[In]> Optional ByVal [ReadOnly] As Boolean = False, <Runtime.InteropServices.[In]> Optional ByVal Options As DSOFile.dsoFileOpenOptions = 0)
    <Runtime.InteropServices.DispId(65538)>
    Sub Close(<Runtime.InteropServices.[In]> Optional ByVal SaveBeforeClose As Boolean = False)
    <Runtime.InteropServices.DispId(65541)>
    Sub Save()
    <Runtime.InteropServices.DispId(65542)>
    ReadOnly Property SummaryProperties As DSOFile.SummaryProperties
    <Runtime.InteropServices.DispId(65543)>
    ReadOnly Property CustomProperties As DSOFile.CustomProperties
    <Runtime.InteropServices.DispId(0)>
    ReadOnly Property Name As String
End Interface
''' <summary>
''' Each option is a distinct bit, so options combine with `Or`; for example,
''' `dsoOptionOnlyOpenOLEFiles Or dsoOptionOpenReadOnlyIfNoWriteAccess` gives 3.
''' </summary>
<Runtime.InteropServices.TypeIdentifier("58968145-cf00-4341-995f-2ee093f6aba3", "DSOFile.dsoFileOpenOptions")>
Public Enum dsoFileOpenOptions
    dsoOptionDefault = 0
    dsoOptionOnlyOpenOLEFiles = 1
    dsoOptionOpenReadOnlyIfNoWriteAccess = 2
    dsoOptionDontAutoCreate = 4
    dsoOptionUseMBCStringsForNewSets = 8
End Enum
<Runtime.InteropServices.ComImport()>
<Runtime.InteropServices.Guid("58968145-CF04-4341-995F-2EE093F6ABA3")>
<Runtime.InteropServices.TypeIdentifier()>
Public Interface CustomProperties
    Inherits System.Collections.IEnumerable
    <Runtime.InteropServices.DispId(196609)>
    ReadOnly Property Count As Integer
    ''' <summary>
    ''' `Add` passes `Value` by reference as a VARIANT (`UnmanagedType.Struct`), so any boxed value
    ''' can be handed over as `Object`.
    ''' </summary>
    <Runtime.InteropServices.DispId(196610)>
    Function Add(<Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> ByVal sPropName As String, <Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByRef Value As Object) As DSOFile.CustomProperty
    ''' <summary>
    ''' `Item` at DispId 0 is the default property, so `props(x)` and `props.Item(x)` are the same
    ''' call; the index travels as a VARIANT.
    ''' </summary>
    <Runtime.InteropServices.DispId(0)>
    Default ReadOnly Property Item(<Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal Index As Object) As DSOFile.CustomProperty

End Interface
<Runtime.InteropServices.ComImport()>
<Runtime.InteropServices.Guid("58968145-CF02-4341-995F-2EE093F6ABA3")>
<Runtime.InteropServices.TypeIdentifier()>
Public Interface SummaryProperties
    ''' <summary>
    ''' Only four summary fields are declared, at DispIds 131073 to 131075 and 131077; 131076 is
    ''' skipped, so these numbers must not be renumbered in sequence.
    ''' </summary>
    <Runtime.InteropServices.DispId(131073)>
    Property Title As String
    <Runtime.InteropServices.DispId(131074)>
    Property Subject As String
    <Runtime.InteropServices.DispId(131075)>
    Property Author As String
    <Runtime.InteropServices.DispId(131077)>
    Property Comments As String
End Interface
<Runtime.InteropServices.ComImport()>
<Runtime.InteropServices.Guid("58968145-CF03-4341-995F-2EE093F6ABA3")>
<System.Reflection.DefaultMember("Value")>
<Runtime.InteropServices.TypeIdentifier()>
Public Interface CustomProperty
    <Runtime.InteropServices.DispId(262145)>
    ReadOnly Property Name As String
    ''' <summary>
    ''' The value is exposed as a `get_Value`/`set_Value` method pair sharing DispId 0 rather than
    ''' as a VB `Property`, and `DefaultMember("Value")` makes it the default member.
    ''' </summary>
    <Runtime.InteropServices.DispId(0)>
    Function get_Value() As Object
    <Runtime.InteropServices.DispId(0)>
    Sub set_Value(<Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByRef pvValue As Object)
End Interface

End Namespace
