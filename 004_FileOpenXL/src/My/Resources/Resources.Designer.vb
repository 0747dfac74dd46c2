Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FileOpenXL.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property About As String
            Get
                Return ResourceManager.GetString("About", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ActionWith As String
            Get
                Return ResourceManager.GetString("ActionWith", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdequatePermissions As String
            Get
                Return ResourceManager.GetString("AdequatePermissions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AlreadyExists As String
            Get
                Return ResourceManager.GetString("AlreadyExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AlreadySearching As String
            Get
                Return ResourceManager.GetString("AlreadySearching", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Attachments As String
            Get
                Return ResourceManager.GetString("Attachments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BusyExporting As String
            Get
                Return ResourceManager.GetString("BusyExporting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CancelNoMsg As String
            Get
                Return ResourceManager.GetString("CancelNoMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CannotRead As String
            Get
                Return ResourceManager.GetString("CannotRead", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CaptionRefresh As String
            Get
                Return ResourceManager.GetString("CaptionRefresh", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CloseReopen As String
            Get
                Return ResourceManager.GetString("CloseReopen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColAttachments As String
            Get
                Return ResourceManager.GetString("ColAttachments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColBy As String
            Get
                Return ResourceManager.GetString("ColBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColDate As String
            Get
                Return ResourceManager.GetString("ColDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColDBRef As String
            Get
                Return ResourceManager.GetString("ColDBRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColFromTo As String
            Get
                Return ResourceManager.GetString("ColFromTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColIn As String
            Get
                Return ResourceManager.GetString("ColIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColInOut As String
            Get
                Return ResourceManager.GetString("ColInOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColOut As String
            Get
                Return ResourceManager.GetString("ColOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColSubject As String
            Get
                Return ResourceManager.GetString("ColSubject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ColYes As String
            Get
                Return ResourceManager.GetString("ColYes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Company As String
            Get
                Return ResourceManager.GetString("Company", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectionError As String
            Get
                Return ResourceManager.GetString("ConnectionError", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        ''' </summary>
        Friend ReadOnly Property copy_to_clipboard_icon_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy_to_clipboard_icon_8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CorrectingFolder As String
            Get
                Return ResourceManager.GetString("CorrectingFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Country As String
            Get
                Return ResourceManager.GetString("Country", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteFiles1 As String
            Get
                Return ResourceManager.GetString("DeleteFiles1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteFiles2 As String
            Get
                Return ResourceManager.GetString("DeleteFiles2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Deleting As String
            Get
                Return ResourceManager.GetString("Deleting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DirNotFound As String
            Get
                Return ResourceManager.GetString("DirNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayHTML As String
            Get
                Return ResourceManager.GetString("DisplayHTML", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayPlainText As String
            Get
                Return ResourceManager.GetString("DisplayPlainText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DriveNotFound As String
            Get
                Return ResourceManager.GetString("DriveNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EditCopy As String
            Get
                Return ResourceManager.GetString("EditCopy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EditMove As String
            Get
                Return ResourceManager.GetString("EditMove", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        ''' </summary>
        Friend ReadOnly Property Email_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Email_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EnterDir As String
            Get
                Return ResourceManager.GetString("EnterDir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnterWords As String
            Get
                Return ResourceManager.GetString("EnterWords", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorMsg As String
            Get
                Return ResourceManager.GetString("ErrorMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorOccurred As String
            Get
                Return ResourceManager.GetString("ErrorOccurred", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorReadingMsg As String
            Get
                Return ResourceManager.GetString("ErrorReadingMsg", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        ''' </summary>
        Friend ReadOnly Property Excel_2013() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Excel_2013", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Export As String
            Get
                Return ResourceManager.GetString("Export", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileNotFound As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileOpened As String
            Get
                Return ResourceManager.GetString("FileOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileOpenedRetry As String
            Get
                Return ResourceManager.GetString("FileOpenedRetry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesCopied As String
            Get
                Return ResourceManager.GetString("FilesCopied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesCopiedToClipboard As String
            Get
                Return ResourceManager.GetString("FilesCopiedToClipboard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesDeleted As String
            Get
                Return ResourceManager.GetString("FilesDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesMoved As String
            Get
                Return ResourceManager.GetString("FilesMoved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesNotDeleted As String
            Get
                Return ResourceManager.GetString("FilesNotDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesNotFound As String
            Get
                Return ResourceManager.GetString("FilesNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilesPrinted As String
            Get
                Return ResourceManager.GetString("FilesPrinted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Find As String
            Get
                Return ResourceManager.GetString("Find", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindAtt2 As String
            Get
                Return ResourceManager.GetString("FindAtt2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindAtt3 As String
            Get
                Return ResourceManager.GetString("FindAtt3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindCaption As String
            Get
                Return ResourceManager.GetString("FindCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindCond1 As String
            Get
                Return ResourceManager.GetString("FindCond1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindCond2 As String
            Get
                Return ResourceManager.GetString("FindCond2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindCond3 As String
            Get
                Return ResourceManager.GetString("FindCond3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindIn0 As String
            Get
                Return ResourceManager.GetString("FindIn0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindIn1 As String
            Get
                Return ResourceManager.GetString("FindIn1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindIn2 As String
            Get
                Return ResourceManager.GetString("FindIn2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindIn3 As String
            Get
                Return ResourceManager.GetString("FindIn3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindInvalidAtt As String
            Get
                Return ResourceManager.GetString("FindInvalidAtt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindInvalidLoc As String
            Get
                Return ResourceManager.GetString("FindInvalidLoc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindInvalidSentRcvd As String
            Get
                Return ResourceManager.GetString("FindInvalidSentRcvd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindSR1 As String
            Get
                Return ResourceManager.GetString("FindSR1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindSR2 As String
            Get
                Return ResourceManager.GetString("FindSR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FindSR3 As String
            Get
                Return ResourceManager.GetString("FindSR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Found As String
            Get
                Return ResourceManager.GetString("Found", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HelpDesk As String
            Get
                Return ResourceManager.GetString("HelpDesk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IBPrompt As String
            Get
                Return ResourceManager.GetString("IBPrompt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IBTitle As String
            Get
                Return ResourceManager.GetString("IBTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallExcel As String
            Get
                Return ResourceManager.GetString("InstallExcel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Interrupted As String
            Get
                Return ResourceManager.GetString("Interrupted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Language As String
            Get
                Return ResourceManager.GetString("Language", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property License As String
            Get
                Return ResourceManager.GetString("License", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Manually As String
            Get
                Return ResourceManager.GetString("Manually", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MappingNotFound As String
            Get
                Return ResourceManager.GetString("MappingNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Moving As String
            Get
                Return ResourceManager.GetString("Moving", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgAttYes As String
            Get
                Return ResourceManager.GetString("MsgAttYes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgFrom As String
            Get
                Return ResourceManager.GetString("MsgFrom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgInUse As String
            Get
                Return ResourceManager.GetString("MsgInUse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgRcvd As String
            Get
                Return ResourceManager.GetString("MsgRcvd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgSent As String
            Get
                Return ResourceManager.GetString("MsgSent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgTo As String
            Get
                Return ResourceManager.GetString("MsgTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MsgUnknown As String
            Get
                Return ResourceManager.GetString("MsgUnknown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NetworkBack As String
            Get
                Return ResourceManager.GetString("NetworkBack", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NetworkGone As String
            Get
                Return ResourceManager.GetString("NetworkGone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPrinters As String
            Get
                Return ResourceManager.GetString("NoPrinters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoSubject As String
            Get
                Return ResourceManager.GetString("NoSubject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotExported As String
            Get
                Return ResourceManager.GetString("NotExported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotFound As String
            Get
                Return ResourceManager.GetString("NotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotSuccessful As String
            Get
                Return ResourceManager.GetString("NotSuccessful", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OneMoment As String
            Get
                Return ResourceManager.GetString("OneMoment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Open As String
            Get
                Return ResourceManager.GetString("Open", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenContainingFolder As String
            Get
                Return ResourceManager.GetString("OpenContainingFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenContainingFolders As String
            Get
                Return ResourceManager.GetString("OpenContainingFolders", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenMsgFile As String
            Get
                Return ResourceManager.GetString("OpenMsgFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenMsgFiles As String
            Get
                Return ResourceManager.GetString("OpenMsgFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OtherFolder As String
            Get
                Return ResourceManager.GetString("OtherFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Print As String
            Get
                Return ResourceManager.GetString("Print", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        ''' </summary>
        Friend ReadOnly Property printer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("printer", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Reading As String
            Get
                Return ResourceManager.GetString("Reading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingFolder As String
            Get
                Return ResourceManager.GetString("ReadingFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingFromDisk As String
            Get
                Return ResourceManager.GetString("ReadingFromDisk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ready As String
            Get
                Return ResourceManager.GetString("Ready", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Refresh As String
            Get
                Return ResourceManager.GetString("Refresh", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        ''' </summary>
        Friend ReadOnly Property refresh_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refreshing As String
            Get
                Return ResourceManager.GetString("Refreshing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Reload As String
            Get
                Return ResourceManager.GetString("Reload", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Reload2 As String
            Get
                Return ResourceManager.GetString("Reload2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RemoveFromList As String
            Get
                Return ResourceManager.GetString("RemoveFromList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Resources_de() As String
            Get
                Return ResourceManager.GetString("Resources_de", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Searching As String
            Get
                Return ResourceManager.GetString("Searching", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchResults As String
            Get
                Return ResourceManager.GetString("SearchResults", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SeeLogfile As String
            Get
                Return ResourceManager.GetString("SeeLogfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Selected As String
            Get
                Return ResourceManager.GetString("Selected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedEmails As String
            Get
                Return ResourceManager.GetString("SelectedEmails", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFolder As String
            Get
                Return ResourceManager.GetString("SelectFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Shortcut As String
            Get
                Return ResourceManager.GetString("Shortcut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowRows As String
            Get
                Return ResourceManager.GetString("ShowRows", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SubjectRenamed As String
            Get
                Return ResourceManager.GetString("SubjectRenamed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TextNotFound As String
            Get
                Return ResourceManager.GetString("TextNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TryRefresh As String
            Get
                Return ResourceManager.GetString("TryRefresh", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Version As String
            Get
                Return ResourceManager.GetString("Version", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WaitWithSearching As String
            Get
                Return ResourceManager.GetString("WaitWithSearching", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WindowText As String
            Get
                Return ResourceManager.GetString("WindowText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property XmlError As String
            Get
                Return ResourceManager.GetString("XmlError", resourceCulture)
            End Get
        End Property

    End Module

End Namespace
