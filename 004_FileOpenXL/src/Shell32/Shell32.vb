' COM interop declarations for shell folder access, matched by GUID through `TypeIdentifier`. A
' `Folder` gives its `Title` and an `Items` collection, which can be enumerated or indexed to
' reach `FolderItem` entries with a `Name` and a `GetLink` object returned as `IDispatch`.
Imports FileOpenXL
Imports System.Collections
Imports System.Reflection
Imports System.Runtime.InteropServices
Namespace Global.Shell32

<ComImport, TypeIdentifier, DefaultMember("Title"), Guid("BBCBDE60-C3FF-11CE-8350-444553540000")>
Public Interface Folder
    <DispId(0)> ReadOnly Property Title As String

    <DispId(1610743812)>
    Function Items() As FolderItems

End Interface

<ComImport, Guid("FAC32C80-CBE4-11CE-8350-444553540000"), TypeIdentifier, DefaultMember("Name")>
Public Interface FolderItem
    <DispId(0)>
    Property Name As String
    <DispId(1610743813)>
    ReadOnly Property GetLink As <MarshalAs(UnmanagedType.IDispatch)> Object
End Interface

<ComImport, Guid("744129E0-CBE5-11CE-8350-444553540000"), TypeIdentifier>
Public Interface FolderItems
    Inherits IEnumerable

    ''' <summary>
    ''' The index is optional and is marshalled as a VARIANT.
    ''' </summary>
    <DispId(1610743811)>
    Function Item(<[In], [Optional], MarshalAs(UnmanagedType.[Struct])> ByVal index As Object) As FolderItem
End Interface
End Namespace
