/*
 * Declares the small part of the Windows Shell automation interfaces that ShortcutShell walks
 * through. The path runs from Folder to Items, then to a FolderItem by name, and from there
 * through GetLink to a link object with Path, Description, WorkingDirectory, Arguments and Save.
 * TypeIdentifier marks these as embedded interop types, which the runtime matches to the shell's
 * own interfaces by the GUIDs given. The GUIDs, DispIds and marshalling must stay equal to the
 * shell's definitions, or calls bind to the wrong member or fail. Strings travel as BSTRs and
 * optional parameters as VARIANTs.
 */
namespace Shell32 {
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Folder as returned by Shell.NameSpace for a directory path; Title is its default member.
    /// </summary>
    [ComImport()]
    [DefaultMember("Title")]
    [Guid("BBCBDE60-C3FF-11CE-8350-444553540000")]
    [TypeIdentifier()]
    public interface Folder {
        
        [DispId(0)]
        string Title { [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        
        /// <summary>
        /// Returns the folder's item collection that ShortcutShell searches by file name.
        /// </summary>
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        FolderItems Items();
    }
    
    [ComImport()]
    [DefaultMember("Name")]
    [Guid("FAC32C80-CBE4-11CE-8350-444553540000")]
    [TypeIdentifier()]
    public interface FolderItem {
        
        [DispId(0)]
        string Name { 
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(0)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        
        /// <summary>
        /// Returns the item's link object as IDispatch; callers cast it to the link interface.
        /// </summary>
        [DispId(1610743813)]
        object GetLink { [DispId(1610743813)] [return: MarshalAs(UnmanagedType.IDispatch)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }
    
    /// <summary>
    /// Enumerable collection of a folder's items.
    /// </summary>
    [ComImport()]
    [Guid("744129E0-CBE5-11CE-8350-444553540000")]
    [TypeIdentifier()]
    public interface FolderItems : System.Collections.IEnumerable {
        
        /// <summary>
        /// The index is marshalled as a VARIANT, so either a position or a name string can be
        /// passed. ShortcutShell passes the .lnk file name.
        /// </summary>
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        FolderItem Item([In(), Optional(), MarshalAs(UnmanagedType.Struct)] object index);
    }
    
    /// <summary>
    /// Link object whose properties ShortcutShell sets before saving the shortcut.
    /// </summary>
    [ComImport()]
    [Guid("317EE249-F12E-11D2-B1E4-00C04F8EEB3E")]
    [TypeIdentifier()]
    public interface IShellLinkDual2 : IShellLinkDual {
        
        [DispId(1610743808)]
        string Path { 
            [DispId(1610743808)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1610743808)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        
        [DispId(1610743810)]
        string Description { 
            [DispId(1610743810)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1610743810)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        
        [DispId(1610743812)]
        string WorkingDirectory { 
            [DispId(1610743812)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1610743812)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        
        [DispId(1610743814)]
        string Arguments { 
            [DispId(1610743814)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1610743814)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        
        /// <summary>
        /// The target location is an optional VARIANT; ShortcutShell passes the full .lnk path.
        /// </summary>
        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Save([In(), Optional(), MarshalAs(UnmanagedType.Struct)] object vWhere);
    }
}
