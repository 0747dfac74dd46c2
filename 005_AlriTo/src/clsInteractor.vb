' Drives a dialog form in which the user picks the folder that a mail item, and for replies or
' forwards also its parent item, is written to, together with per-item options such as saving
' attachments, printing and renaming. The host sets captions, folder roots and layout flags
' through the write-only properties, calls LoadMRUList and ResetTheScreen, shows the form, and
' after it closes reads the outcome from PathSave, DontSave, Cancel and the val properties. Five
' radio buttons offer the candidate locations: two roots browsed through three cascading combo
' boxes each, a favorites tree of shortcuts, a fixed root and the previous folder. Each radio or
' combo change runs FillPath, which builds the path of the checked button and writes it into
' cboSaveIn. Changes to cboSaveIn in turn move the attachment folders along and may append a
' configured subfolder. Caught errors are mostly appended to m_LastError, which LastError exposes
' to the host.
Option Explicit On

Imports System.IO
Imports M2FRoutines.LogEngine
Imports M2FRoutines.Structures
Imports M2FRoutines


Public Class clsInteractor


    ''' <summary>
    ''' Name of the gzip-compressed XML file that LoadCompressedXml looks for directly inside a
    ''' combo's root folder when m_SaveAsXml is True. When the file is missing or unreadable,
    ''' LoadCombo falls back to scanning the folder itself.
    ''' </summary>
    Private Const XmlDir_Filename As String = "mailtofiledir.xml.gz"

    'Breite links vom Haupt-Screen:
    Private m_Margin As Integer = 40
    ''' <summary>
    ''' These layout defaults only hold until New runs. The constructor replaces most of them with
    ''' the positions and sizes the designer gave the controls, and the layout setters (UseFull,
    ''' UseEasy, UseSmart, UseSharepoint, Sending) move controls relative to those captured values.
    ''' </summary>
    Private m_InitialEasyScreenHeight As Integer = 282
    Private m_InitialSmartScreenHeight As Integer = 442
    Private m_InitialSharepointScreenHeight As Integer = 364
    Private m_InitialCancelBtnX As Integer = 241
    Private m_InitialCancelBtnY As Integer = 201
    Private m_InitialPrintMailChkY As Integer = 177
    ''' <summary>
    ''' Vertical distance from chkRemoveAtts down to chkName, measured again in New and in the
    ''' UseFull setter.
    ''' </summary>
    Private m_RemoveAttsDiff As Integer = 23
    Private m_InitialGrpFoldersY As Integer = 2
    Private m_InitialGrpSaveY As Integer = 321
    Private m_ReplyFwdSubjectWidth As Integer = 314
    Private m_InitialGrpLineY As Integer = 143

    ''' <summary>
    ''' Collects ";Method: message" fragments from caught exceptions instead of letting them reach
    ''' the host. ResetTheScreen and LoadMRUList reset it to empty; most other methods only append
    ''' to it.
    ''' </summary>
    Private m_LastError As String
    ''' <summary>
    ''' Host-supplied error text. The first FillPath call of the form puts a fixed default message
    ''' here if the host left it empty.
    ''' </summary>
    Private m_ExternalErrorMsg As String

    ''' <summary>
    ''' Layout mode flags. Their setters move and hide controls when set to True; setting one back
    ''' to False only stores the flag, and UseFull is the setter that restores the designer layout.
    ''' </summary>
    Private m_UseFull As Boolean
    Private m_UseEasy As Boolean
    Private m_UseSmart As Boolean = False
    Private m_UseSharepoint As Boolean = False
    Private m_IsEasy As Boolean
    ''' <summary>
    ''' Together with m_UseEasy this blocks saving the parent item in
    ''' chkSubjectParent_CheckedChanged and starts chkSubject unticked for replies and forwards in
    ''' ResetTheScreen.
    ''' </summary>
    Private m_IsDemo As Boolean

    ''' <summary>
    ''' Recently used folders read by LoadMRUList. cboSaveIn_DropDown measures the entry at each
    ''' item index of cboSaveIn to size the drop-down list.
    ''' </summary>
    Private m_MRUList As List(Of String)
    ''' <summary>
    ''' Separator between the entries of the stored MRU list; LoadMRUList overwrites it with its
    ''' argument before reading.
    ''' </summary>
    Private m_MRUListSeparator As String = "|"
    Private m_UseKlPr As Boolean
    Private m_UseCorr As Boolean
    Private m_UseFldr As Boolean
    Private m_PathSave As String
    Private m_SaveMail As Boolean
    Private m_SaveParent As Boolean
    ''' <summary>
    ''' Outcome flags the host reads after the form closes. Save leaves both False, Don't save sets
    ''' m_DontSave, and Cancel sets m_Cancel.
    ''' </summary>
    Private m_DontSave As Boolean
    Private m_Cancel As Boolean
    Private m_ReplyForward As Boolean
    Private m_rdbDirectory1Text As String
    Private m_rdbDirectory2Text As String
    Private m_rdbDirectory3Text As String
    Private m_rdbFavoritesText As String
    Private m_rdbPrevious1Text As String
    Private m_rdbPrevious2Text As String
    Private m_ShortenFactor As Integer = 4 'Determines how much the paths will be shortened
    ''' <summary>
    ''' Which radio button ResetTheScreen checks: 1 Directory1, 2 Directory2, 3 Favorites, 4
    ''' Directory3, 5 Previous. Any other value leaves every radio button unchecked.
    ''' </summary>
    Private m_InitialSelection As Integer
    ''' <summary>
    ''' Stays -1 unless ResetTheScreen had to turn a selection of 1 or 2 into 4, because those
    ''' buttons are hidden in the smart and UseSharepoint layouts. The host reads the changed value
    ''' through UpdateInitialSelection.
    ''' </summary>
    Private m_UpdateInitialSelection As Integer = -1
    Private m_AttachmentFolders As Boolean = False
    ''' <summary>
    ''' Caption prefix for the attachment-folder tooltips. The setter stores it with a trailing
    ''' space so a path can be glued straight onto it.
    ''' </summary>
    Private m_AttachmentsWillBeSavedIn As String = ""
    Private m_RemoveAtts As Boolean = False
    Private m_Sending As Boolean = True
    Private m_OneMail As Boolean = True
    Private m_SaveAsXml As Boolean = True

    ''' <summary>
    ''' Root folders of the five locations. The Corr set feeds Directory2 and its combos, the KlPr
    ''' set feeds Directory1, Fldr is the fixed Directory3 folder, Favs holds the favorites
    ''' shortcuts and Previous is the last folder used. Most uses pass them through
    ''' M2FLib.ResolvePath first.
    ''' </summary>
    Private m_FolderCorrRoot As String = ""
    Private m_FolderCorrSub As String = ""
    Private m_FolderCorrSub2 As String = ""
    Private m_FolderCorr As String = ""
    Private m_FolderKlPrRoot As String = ""
    Private m_FolderKlPrSub As String = ""
    Private m_FolderKlPrSub2 As String = ""
    Private m_FolderKlPr As String = ""
    Private m_FolderFldrRoot As String = ""
    Private m_FolderFavs As String = ""
    Private m_CacheFavs As String = ""
    Private m_FolderPrevious As String = ""
    ''' <summary>
    ''' Path FillPath produced during ResetTheScreen. clsInteractor_Activated writes it back into
    ''' cboSaveIn when the form first becomes active.
    ''' </summary>
    Private m_SavePath As String = ""
    ''' <summary>
    ''' True after ResetTheScreen until the first Activated event has reapplied m_SavePath, so that
    ''' reapplication happens once per reset.
    ''' </summary>
    Private m_SetInitialPath As Boolean = True

    ''' <summary>
    ''' Attachment target folders. The plain pair follows every change of cboSaveIn. The Def pair is
    ''' only set when the user picks a folder with an attachment browse button, and SaveAttPath and
    ''' SaveAttPathParent return the Def value whenever it is not empty.
    ''' </summary>
    Private m_SaveAttPath As String = ""
    Private m_SaveAttPathParent As String = ""
    Private m_SaveAttPathDef As String = ""
    Private m_SaveAttPathParentDef As String = ""

    ''' <summary>
    ''' Title cleanup settings used by ReadDirectories. m_TitleDeleteText is cut out of the subject
    ''' text, and m_TitleDeleteSubdir removes the subject word that matched a folder name. Either
    ''' one switches on folder matching in LoadCombo.
    ''' </summary>
    Private m_TitleDeleteText As String
    Private m_TitleDeleteSubdir As Boolean
    Private m_TitleDeleteInitState As Boolean

    ''' <summary>
    ''' Widest caption a radio button may take inside grpFolders. It is computed in New and applied
    ''' as MaximumSize in ResetTheScreen, so long paths stay within the group box.
    ''' </summary>
    Private m_RadioButtonMaxLen As Integer

    Private m_BrowseFolderCaption As String = "Select a directory..."
    Private m_ErrorMsgTypePath As String
    Private m_ErrorMsgPathTooLong As String
    Private m_ErrorDirIsFile As String
    Private m_CannotProcess As String
    Private m_ErrorMsgSaveParent As String
    Private m_WillBePathMsg As String = InteropForms.m_WillBePathMsgDefault
    Private m_NoPermissionText As String

    ''' <summary>
    ''' Breadcrumb of step letters that ResetTheScreen appends as it progresses. It goes into the
    ''' log and, on failure, into m_LastError so the failing step can be located. Several methods
    ''' keep a local f with the same role.
    ''' </summary>
    Private f As String = ""

    ''' <summary>
    ''' When True the rename controls are kept disabled wherever the handlers check it, because the
    ''' same name would be offered for several items at once.
    ''' </summary>
    Private m_MultiSelect As Boolean
    ''' <summary>
    ''' Trace of the Directory1 combo interactions, readable through Flow. cboDir1Folder_TextChanged
    ''' starts it afresh and the other Directory1 handlers append markers to it.
    ''' </summary>
    Private m_Flow As String = ""

    Const m_Exclude As String = "/:*?""<>|"
    Private m_DriveNotFound As String
    Private m_ServerDirNotFound As String

    Private m_NameNotEmpty As String = "Name cannot be empty"

    ''' <summary>
    ''' Folder names last loaded into cboDir1Folder and cboDir2Folder. GetSubjectDir searches them
    ''' for a folder named like a subject word.
    ''' </summary>
    Private m_Combo1 As New List(Of String)
    Private m_Combo2 As New List(Of String)

    Private m_IsFullLic As Boolean
    Private m_ShortCutButton As Boolean = False
    Private m_ShortcutPrompt As String = "Enter shortcut name:"
    Private m_ShortcutDelete As String = "Delete shortcut"
    Private m_ShortcutCaption As String = "Create shortcut"

    ''' <summary>
    ''' Shortcut dialog, created on first use by btnShortcut_Click and reused by later clicks.
    ''' Interactor_FormClosing closes it and drops the reference.
    ''' </summary>
    Private m_fsc As frmShortcuts = Nothing

    ''' <summary>
    ''' Designer positions of the folder-group controls, captured in New. UseSmart and UseSharepoint
    ''' shift them by the gap between Favorites and Directory1, and UseFull puts them back.
    ''' </summary>
    Private m_InitialrdbFavoritesY As Integer = 171
    Private m_InitialgbxFavoritesY As Integer = 189
    Private m_InitialrdbDirectory3Y As Integer = 249
    Private m_InitialrdbPrevious As Integer = 283
    Private m_InitialgrpFoldersHeight As Integer = 311
    Private m_InitialrdbDirectory1Y As Integer = 15
    Private m_InitialgbxDirectory1Y As Integer = 45
    Private m_InitialrdbDirectory2Y As Integer = 93
    Private m_InitialgbxDirectory2Y As Integer = 111

    ''' <summary>
    ''' URL, list name and folder parts of an https path, filled by
    ''' SharepointManager.DisassembleSPLink in btnSave_Click.
    ''' </summary>
    Private m_SPUrl As String = ""
    Private m_SPListname As String = ""
    Private m_SPFolders As String = ""
    Private m_FavPath As String = ""

    ''' <summary>
    ''' Heights handed in by the host. m_InitialScreenHeight is the form height that the layout
    ''' setters subtract their shifts from.
    ''' </summary>
    Private m_InitialGrpSaveHeight As Integer
    Private m_InitialScreenHeight As Integer
    ''' <summary>
    ''' Guard and results of RemoveIxtetroFromScreen. Until it runs the difference is 0; once the
    ''' flag is True the difference stays fixed and later layout setters reuse it.
    ''' </summary>
    Private m_IxtetroRemoved As Boolean = False
    Private m_IxtetroDifference As Integer = 0
    Private m_ExtraMargin As Integer = 5

    ''' <summary>
    ''' Names last handed in through NameMailNew and NameParentNew. With pIxtetro, btnSave_Click
    ''' restores them when a rename box is ticked but its text was cleared.
    ''' </summary>
    Private m_NameMailInitial As String = ""
    Private m_NameParentInitial As String = ""
    ''' <summary>
    ''' Subfolder name read once from the settings when the form is built. SuggestedSubdir
    ''' preselects it in the folder combos, and cboSaveIn_TextChanged appends it to the save path
    ''' when such a folder exists. An empty value switches both off.
    ''' </summary>
    Private m_SubdirSuggestion As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SubdirSuggestion", "")
    ''' <summary>
    ''' Shared result slot. LoadCombo and the Enter handlers leave the index of the suggested
    ''' subfolder here, or -1 when there is none, so callers must read it before the next load
    ''' overwrites it.
    ''' </summary>
    Private m_SubdirIndex As Integer = -1
    ''' <summary>
    ''' m_SkipSuggested is set just before cboSaveIn_TextChanged writes the suggested path itself.
    ''' The TextChanged event this raises then returns at once instead of applying the suggestion
    ''' again.
    ''' </summary>
    Private m_SuggestedPath As String = ""
    Private m_SkipSuggested As Boolean = False

    ''' <summary>
    ''' Comparer for descending order, used by LoadCombo when the sort-descending flags apply.
    ''' </summary>
    Private m_lstComparer As ListComparer = New ListComparer

    ''' <summary>
    ''' Builds the form, draws the separator line and records the designer layout into the m_Initial
    ''' fields that the layout setters later restore.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' A bitmap one pixel wide and as tall as pbxLine, with every pixel in the system
        ' ControlText colour, gives pbxLine a thin vertical line that follows the system colours.
        Dim LineImage As New Bitmap(1, pbxLine.Height)
        For Y As Integer = 0 To LineImage.Height - 1
            LineImage.SetPixel(0, Y, SystemColors.ControlText)
        Next Y
        pbxLine.Image = LineImage

        m_Margin = 40
        ' Easy height is the save group plus the fixed margin. A save group 242 pixels tall gives
        ' 242 + 40 = 282.
        m_InitialEasyScreenHeight = grpSave.Height + m_Margin
        m_InitialCancelBtnX = btnCancel.Location.X
        m_InitialCancelBtnY = btnCancel.Location.Y
        m_InitialPrintMailChkY = chkName.Location.Y
        m_RemoveAttsDiff = chkName.Location.Y - chkRemoveAtts.Location.Y
        m_InitialGrpFoldersY = grpFolders.Location.Y
        m_InitialGrpSaveY = grpSave.Location.Y
        m_ReplyFwdSubjectWidth = txtSubject.Width
        ' Radio caption width is the group width minus twice the offset of rdbDirectory1 from
        ' grpFolders. For example, a width of 400 with rdbDirectory1.X 12 and grpFolders.X 6 gives
        ' 400 - 2 * 6 = 388.
        m_RadioButtonMaxLen = grpFolders.Width - 2 * (rdbDirectory1.Location.X - grpFolders.Location.X)
        m_InitialrdbFavoritesY = rdbFavorites.Location.Y
        m_InitialgbxFavoritesY = gbxDirectoryFavorites.Location.Y
        m_InitialrdbDirectory3Y = rdbDirectory3.Location.Y
        m_InitialrdbPrevious = rdbPrevious.Location.Y
        m_InitialgrpFoldersHeight = grpFolders.Height
        m_InitialrdbDirectory1Y = rdbDirectory1.Location.Y
        m_InitialgbxDirectory1Y = gbxDirectory1.Location.Y
        m_InitialrdbDirectory2Y = rdbDirectory2.Location.Y
        m_InitialgbxDirectory2Y = gbxDirectory2.Location.Y
        m_InitialrdbDirectory1Y = rdbDirectory1.Location.Y
        m_InitialgbxDirectory1Y = gbxDirectory1.Location.Y
        m_InitialrdbDirectory2Y = rdbDirectory2.Location.Y
        m_InitialgbxDirectory2Y = gbxDirectory2.Location.Y
    End Sub

    ''' <summary>
    ''' Nothing is kept on this form; the value goes straight to M2FLib.SimpleFldBrowser.
    ''' </summary>
    Public WriteOnly Property SimpleFolderBrowser() As Boolean
        Set(ByVal Value As Boolean)
            M2FLib.SimpleFldBrowser = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty value does not prove that nothing failed, because several handlers only send their
    ''' errors to the log.
    ''' </summary>
    Public ReadOnly Property LastError() As String
        Get
            Return m_LastError
        End Get
    End Property

    Public WriteOnly Property ExternalErrorMsg As String
        Set(ByVal Value As String)
            m_ExternalErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes m_Flow, the trace of Directory1 combo activity collected while the form was open.
    ''' </summary>
    Public ReadOnly Property Flow() As String
        Get
            Return m_Flow
        End Get
    End Property

    Public WriteOnly Property DriveNotFound() As String
        Set(ByVal Value As String)
            m_DriveNotFound = Value
        End Set
    End Property

    Public WriteOnly Property ServerDirNotFound() As String
        Set(ByVal Value As String)
            m_ServerDirNotFound = Value
        End Set
    End Property

    Public WriteOnly Property NameNotEmpty() As String
        Set(ByVal Value As String)
            m_NameNotEmpty = Value
        End Set
    End Property

    ''' <summary>
    ''' Clears the subject, name and path texts, the items and texts of all nine folder combos, both
    ''' rename check boxes and all four attachment paths. The radio selection and the folder roots
    ''' stay as they are.
    ''' </summary>
    Public Sub ResetValues()
        'ACHTUNG, 'handling folder-datasets not included here.
        On Error Resume Next
        Me.cboSaveIn.Text = ""
        Me.txtSubject.Text = ""
        Me.txtSubjectParent.Text = ""
        Me.txtName.Text = ""
        Me.txtNameParent.Text = ""
        Me.cboDir1Sub2.Items.Clear()
        Me.cboDir1Sub1.Items.Clear()
        Me.cboDir1Folder.Items.Clear()
        Me.cboDir2Sub2.Items.Clear()
        Me.cboDir2Sub1.Items.Clear()
        Me.cboDir2Folder.Items.Clear()
        Me.cboFavsSub2.Items.Clear()
        Me.cboFavsSub1.Items.Clear()
        Me.cboFavsFolder.Items.Clear()
        Me.cboDir1Sub2.Text = ""
        Me.cboDir1Sub1.Text = ""
        Me.cboDir1Folder.Text = ""
        Me.cboDir2Sub2.Text = ""
        Me.cboDir2Sub1.Text = ""
        Me.cboDir2Folder.Text = ""
        Me.cboFavsSub2.Text = ""
        Me.cboFavsSub1.Text = ""
        Me.cboFavsFolder.Text = ""
        Me.chkName.Checked = False
        Me.chkNameParent.Checked = False
        m_SaveAttPath = ""
        m_SaveAttPathParent = ""
        m_SaveAttPathDef = ""
        m_SaveAttPathParentDef = ""
        ' On Error Resume Next skipped any failing statement and carried on. Err now holds only
        ' the most recent failure, and that one error is appended to m_LastError.
        If Err.Number <> 0 Then
            m_LastError &= ";ResetValues: " & Err.Description
        End If
    End Sub

    ''' <summary>
    ''' Prepares the folder part of the screen before it is shown and returns False if any step
    ''' threw. The order matters: ClearScreen unchecks everything, then the combos, favorites and
    ''' previous caption are loaded and a radio button is checked. FillPath then builds the initial
    ''' path from that state, and the result is copied to the attachment paths and cboSaveIn.
    ''' </summary>
    Public Function ResetTheScreen() As Boolean 'this is the befor-screen
        ' Reset so that LastError reflects only this call and what follows it.
        m_LastError = ""
        Dim Subdir As String
        Me.f = "a"

        Try
            ' LogMethod with True marks entry; the Finally block logs the exit together with the
            ' breadcrumb.
            PublicValues.LogMethod("ResetTheScreen", True)
            ClearScreen()
            Me.f &= "b"
            ' Subdir holds the separator the resolved Directory3 root uses, so its caption ends
            ' with the same kind of slash as the root.
            Subdir = M2FLib.GetSlashChar(M2FLib.ResolvePath(m_FolderFldrRoot))
            ' The caption is the label text, a space, and the root shortened by m_ShortenFactor.
            ' CheckPathName doubles any & so it is shown rather than taken as a mnemonic.
            Me.rdbDirectory3.Text = M2FLib.GoodPath(Me.m_rdbDirectory3Text & " " & CheckPathName(StringManipulations.GetShortenedPath(M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderFldrRoot), True, Subdir), m_ShortenFactor)), True, Subdir)
            Me.f &= "c"
            If Me.m_UseEasy Then 'Smart uses favorites, not Folder:
                ' In the easy layout only the Directory3 root is offered, so it goes straight into
                ' cboSaveIn and its radio button is checked; none of the combos are loaded.
                Me.cboSaveIn.Text = M2FLib.ResolvePath(m_FolderFldrRoot)
                Me.rdbDirectory3.Checked = True
            Else
                Dim LoadIndex1 As Integer
                Dim LoadIndex2 As Integer
                Dim Subject As String
                Me.f &= "d1"

                If Not m_UseSmart Then
                    'Reset width of Radiobuttons if necessary:
                    Me.rdbDirectory1.MaximumSize = New System.Drawing.Size(m_RadioButtonMaxLen, Me.rdbDirectory1.Size.Height)
                    Me.rdbDirectory2.MaximumSize = New System.Drawing.Size(m_RadioButtonMaxLen, Me.rdbDirectory2.Size.Height)
                    Me.rdbDirectory3.MaximumSize = New System.Drawing.Size(m_RadioButtonMaxLen, Me.rdbDirectory3.Size.Height)
                End If
                ' Favorites and Previous stay visible in every non-easy layout, so their caption
                ' width is capped whatever m_UseSmart is.
                Me.rdbFavorites.MaximumSize = New System.Drawing.Size(m_RadioButtonMaxLen, Me.rdbFavorites.Size.Height)
                Me.rdbPrevious.MaximumSize = New System.Drawing.Size(m_RadioButtonMaxLen, Me.rdbPrevious.Size.Height)
                Me.f &= "d2"
                Subject = ""

                ' The two cascading roots are loaded only when their radio buttons are visible,
                ' that is, outside the smart layout.
                If Not m_UseSmart Then
                    ' LoadCombo fills cboDir1Folder, returns the names and leaves the suggested
                    ' index in m_SubdirIndex. The index is copied out at once because the next
                    ' LoadCombo overwrites it. With title adjustment LoadCombo can also shorten
                    ' txtSubject, which the following GetSubjectDir then sees.
                    m_Combo1 = LoadCombo(cboDir1Folder, m_FolderKlPrRoot, False, m_FolderKlPr)
                    LoadIndex1 = m_SubdirIndex
                    ' A folder whose name shares exactly one word with the subject replaces the
                    ' combo text; an empty result keeps what LoadCombo set.
                    Subject = GetSubjectDir(m_Combo1, Me.txtSubject.Text) 'Determine subject dirname most fitting pattern
                    If Subject <> "" Then Me.cboDir1Folder.Text = Subject

                    Me.f &= "e"
                    m_Combo2 = LoadCombo(cboDir2Folder, m_FolderCorrRoot, False, m_FolderCorr)
                    LoadIndex2 = m_SubdirIndex
                    Subject = GetSubjectDir(m_Combo2, Me.txtSubject.Text) 'Determine subject dirname most fitting pattern
                    If Subject <> "" Then Me.cboDir2Folder.Text = Subject
                    ' The suggested subfolder is applied last, so it wins over the subject match.
                    ' Changing SelectedIndex also raises SelectedIndexChanged, which clears the
                    ' Sub1 combo.
                    If LoadIndex1 >= 0 Then
                        Me.cboDir1Folder.SelectedIndex = LoadIndex1
                    End If
                    If LoadIndex2 >= 0 Then
                        Me.cboDir2Folder.SelectedIndex = LoadIndex2
                    End If
                End If
                Me.f &= "f"
                ' Favorites are loaded in every layout except easy, from the resolved favorites
                ' root.
                M2FLib.LoadFavorites(Me.cboFavsFolder, M2FLib.ResolvePath(m_FolderFavs), True, M2FLib.FavType.FavTypeBoth)
                Me.f &= "g"
                ' LoadPrevious unchecks rdbPrevious and sets its caption from the previous folder.
                Me.LoadPrevious()
                Me.f &= "h"
                ' Directory1 and Directory2 are hidden in the smart and UseSharepoint layouts, so
                ' a stored choice of either becomes Directory3 (4), and UpdateInitialSelection
                ' reports the change.
                If (m_UseSmart Or m_UseSharepoint) And (
                m_InitialSelection = 1 Or m_InitialSelection = 2) Then 'Favs only:
                    m_InitialSelection = 4 'Select directory3
                    m_UpdateInitialSelection = 4
                End If
                PublicValues.LogValue("InitialSelection", m_InitialSelection.ToString)
                ' Checking a radio button raises its CheckedChanged handler, which enables the
                ' matching combos and runs FillPath.
                Select Case m_InitialSelection
                    Case 1
                        Me.rdbDirectory1.Checked = True
                    Case 2
                        Me.rdbDirectory2.Checked = True
                    Case 3
                        Me.rdbFavorites.Checked = True
                    Case 4
                        Me.rdbDirectory3.Checked = True
                    Case 5
                        Me.rdbPrevious.Checked = True
                End Select

            End If

            Me.f &= "i"

            ' With one item the caret goes to the start of the subject and chkSubject follows
            ' m_SaveMail. With several items the subject box is disabled and the caret goes to the
            ' start of the path box instead.
            If m_OneMail Then
                txtSubject.SelectionStart = 0
                txtSubject.SelectionLength = 0
                Me.chkSubject.Checked = m_SaveMail
            Else
                cboSaveIn.SelectionStart = 0
                cboSaveIn.SelectionLength = 0
                Me.txtSubject.Enabled = False
            End If
            ' For replies and forwards chkSubject follows m_SaveMail, except in a demo with the
            ' easy layout, where saving the mail starts unticked.
            If m_ReplyForward Then
                If m_IsDemo And m_UseEasy Then
                    Me.chkSubject.Checked = False
                Else
                    Me.chkSubject.Checked = m_SaveMail
                End If
            End If
            Me.f &= "j"
            ' FillPath writes the path of the checked radio button into cboSaveIn and returns it.
            ' The value is kept in m_SavePath so Activated can restore it later.
            m_SavePath = FillPath() 'Should always fill all fields initially
            Me.f &= "k"
            If m_UseEasy And m_IsFullLic Then
                Me.cboSaveIn.Text = M2FLib.GoodPath(m_FolderPrevious, True, "\")
            End If
            ' Both attachment folders start at the current save folder. Clearing the Def values
            ' drops any folder picked earlier with an attachment browse button.
            m_SaveAttPath = Me.cboSaveIn.Text
            m_SaveAttPathParent = Me.cboSaveIn.Text
            m_SaveAttPathDef = ""
            m_SaveAttPathParentDef = ""

            PublicValues.Logger.Value("m_OneMail", m_OneMail.ToString)
            PublicValues.Logger.Value("Me.chkSubject.Checked", Me.chkSubject.Checked.ToString)
            PublicValues.Logger.Value("m_SaveMail", m_SaveMail.ToString)

            ' Each tooltip is the caption prefix from AttachmentsWillBeSavedInCaption, its
            ' trailing space, and then the folder.
            Me.InteractorTooltips.SetToolTip(Me.btnSaveAttDir, m_AttachmentsWillBeSavedIn & m_SaveAttPath)
            Me.InteractorTooltips.SetToolTip(Me.btnSaveAttDirParent, m_AttachmentsWillBeSavedIn & m_SaveAttPathParent)

            PublicValues.LogValue("Initial SavePath", m_SavePath)
            PublicValues.LogValue("Me.cboSaveIn.Text [A]", Me.cboSaveIn.Text)

            ' Written again after the logging. m_SetInitialPath then makes clsInteractor_Activated
            ' put m_SavePath back once when the form is first activated, replacing whatever the
            ' combo held in between.
            Me.cboSaveIn.Text = m_SavePath
            Me.m_SetInitialPath = True

            PublicValues.LogValue("Me.cboSaveIn.Text [B]", Me.cboSaveIn.Text)
            ResetTheScreen = True
        Catch ex As Exception
            ' The message carries the breadcrumb, so an exception thrown after the Corr combo
            ' started loading is reported as "(abcd1d2e)".
            m_LastError &= ";ResetTheScreen (" & f & "): " & ex.Message
            ResetTheScreen = False
        Finally
            PublicValues.LogMethod("ResetTheScreen (" & f & ")", False)
        End Try
    End Function

    'Not called when Outlook-item is open:
    Public WriteOnly Property MultiSelect() As Boolean
        Set(ByVal Value As Boolean)
            m_MultiSelect = Value
            'Ixtetro functionality is deterministic, avoid userchanges:
            If PublicValues.pIxtetro Then
                Me.chkName.Enabled = Not m_MultiSelect
            End If
            ' The parent rename box only matters for replies and forwards, so only then is it tied
            ' to MultiSelect.
            If PublicValues.pIxtetro And m_ReplyForward Then
                Me.chkNameParent.Enabled = Not m_MultiSelect
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the folder from DirList that a single subject word points to. It returns "" when no
    ''' word matches or when the deciding word matches more than once.
    ''' </summary>
    Private Function GetSubjectDir(ByVal DirList As List(Of String), ByVal Subject As String) As String
        Dim ItemArray() As String
        Dim Word As String
        Dim CandidateIndex As Integer
        Dim Counter As Integer
        Dim WordList() As String

        Try
            If DirList Is Nothing Or Subject = "" Then Return ""
            ' The words come from StringManipulations.ReplaceInvalidWordASCII and are tried
            ' longest first, with ties in alphabetical order, so the longest matching word
            ' decides.
            WordList = StringManipulations.ReplaceInvalidWordASCII(Subject).OrderByDescending(Function(x As String) x.Length).ThenBy(Function(x As String) x).ToArray
            CandidateIndex = -1
            ' Counter is not reset for each word; it counts hits over all words tried so far.
            Counter = 0 'Determine how many items contained Word:

            For Each Word In WordList
                For Index As Integer = 0 To DirList.Count - 1
                    ItemArray = StringManipulations.ReplaceInvalidWordASCII(DirList(Index))
                    For Each Part As String In ItemArray
                        ' Each folder name is split the same way, and a part equal to the word,
                        ' ignoring case, counts as a hit.
                        If StrComp(Part, Word, CompareMethod.Text) = 0 Then
                            Counter += 1
                            CandidateIndex = Index
                        End If
                    Next Part
                    ' A second hit makes the match ambiguous and ends the search with "". For
                    ' example, the subject "Offer for Harbour" with folders "Harbour Works" and
                    ' "Harbour Old" gives two hits on "Harbour" and returns "".
                    If Counter >= 2 Then Return ""
                Next Index

                ' After a word whose hits total exactly one, that folder is returned. With folders
                ' "Harbour Works" and "Dock", the subject "Offer for Harbour" returns "Harbour
                ' Works".
                If Counter = 1 Then
                    Return DirList(CandidateIndex)
                End If
            Next Word
            Return ""
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetSubjectDir")
            Return ""
        End Try

    End Function

    Public WriteOnly Property InitialSelection() As Integer
        Set(ByVal Value As Integer)
            m_InitialSelection = Value
        End Set
    End Property

    Public ReadOnly Property UpdateInitialSelection As Integer
        Get
            Return m_UpdateInitialSelection
        End Get
    End Property

    Public WriteOnly Property ErrorMsgTypePath() As String
        Set(Value As String)
            m_ErrorMsgTypePath = Value
        End Set
    End Property

    Public WriteOnly Property ErrorMsgPathTooLong() As String
        Set(Value As String)
            m_ErrorMsgPathTooLong = Value
        End Set
    End Property

    Public WriteOnly Property ErrorDirIsFile() As String
        Set(Value As String)
            m_ErrorDirIsFile = Value
        End Set
    End Property

    Public WriteOnly Property CannotProcess() As String
        Set(Value As String)
            m_CannotProcess = Value
        End Set
    End Property

    Public WriteOnly Property ErrorMsgSaveParent() As String
        Set(Value As String)
            m_ErrorMsgSaveParent = Value
        End Set
    End Property

    Public WriteOnly Property WillBePathMsg As String
        Set(ByVal Value As String)
            m_WillBePathMsg = Value
        End Set
    End Property

    Public WriteOnly Property NoPermissionText() As String
        Set(Value As String)
            m_NoPermissionText = Value
        End Set
    End Property

    Public WriteOnly Property AttachmentsWillBeSavedInCaption() As String
        Set(Value As String)
            m_AttachmentsWillBeSavedIn = Value & " "
        End Set
    End Property

    Public WriteOnly Property InitialGrpSaveHeight() As Integer
        Set(Value As Integer)
            m_InitialGrpSaveHeight = Value
        End Set
    End Property

    Public WriteOnly Property InitialScreenHeight() As Integer
        Set(Value As Integer)
            m_InitialScreenHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting True restores every designer position and height captured in New and shows all
    ''' folder controls, undoing the smart and UseSharepoint shifts. The form height is recomputed
    ''' whatever the value.
    ''' </summary>
    Public Property UseFull() As Boolean
        Get
            Return m_UseFull
        End Get
        Set(value As Boolean)
            m_UseFull = value
            If m_UseFull Then
                m_RemoveAttsDiff = Me.chkName.Location.Y - Me.chkRemoveAtts.Location.Y
                Me.grpFolders.Location = New Point(Me.grpFolders.Location.X, m_InitialGrpFoldersY)
                Me.grpSave.Location = New Point(Me.grpSave.Location.X, m_InitialGrpSaveY)
                Me.rdbFavorites.Location = New Point(Me.rdbFavorites.Location.X, m_InitialrdbFavoritesY)
                Me.gbxDirectoryFavorites.Location = New Point(Me.gbxDirectoryFavorites.Location.X, m_InitialgbxFavoritesY)
                Me.rdbDirectory3.Location = New Point(Me.rdbDirectory3.Location.X, m_InitialrdbDirectory3Y)
                Me.rdbPrevious.Location = New Point(Me.rdbPrevious.Location.X, m_InitialrdbPrevious)
                Me.grpFolders.Height = m_InitialgrpFoldersHeight
                Me.rdbDirectory1.Visible = True
                Me.gbxDirectory1.Visible = True
                Me.rdbDirectory2.Visible = True
                Me.gbxDirectory2.Visible = True
                Me.rdbFavorites.Visible = True
                Me.grpFolders.Visible = True
                Me.gbxDirectoryFavorites.Visible = True
            End If
            ' Without pIxtetro, the name and remove-attachment controls are taken off and the
            ' height shrinks by m_IxtetroDifference.
            If Not PublicValues.pIxtetro Then RemoveIxtetroFromScreen()
            ' m_IxtetroDifference is 0 unless RemoveIxtetroFromScreen has run, so with pIxtetro
            ' the full height from the host is used.
            Me.Height = m_InitialScreenHeight - m_IxtetroDifference
        End Set
    End Property

    Public Property UseEasy() As Boolean
        Get
            Return m_UseEasy
        End Get
        Set(value As Boolean)
            Dim Diff As Integer

            m_UseEasy = value
            If m_UseEasy Then
                ' The save group takes the place of the hidden folder group, so the form loses the
                ' distance between their tops. With the field defaults that is 321 - 2 = 319
                ' pixels.
                Diff = m_InitialGrpSaveY - m_InitialGrpFoldersY
                Me.grpSave.Location = Me.grpFolders.Location
                Me.grpFolders.Visible = False
                If Not PublicValues.pIxtetro Then RemoveIxtetroFromScreen()
                Me.Height = m_InitialScreenHeight - Diff - m_IxtetroDifference
            End If

        End Set
    End Property

    Public Property UseSmart() As Boolean
        Get
            Return m_UseSmart
        End Get
        Set(value As Boolean)
            Dim Diff As Integer

            m_UseSmart = value
            If m_UseSmart Then
                ' Favorites moves into the slot of the hidden Directory1, and everything below
                ' moves up by the same amount. With the field defaults Diff = 171 - 15 = 156, so
                ' Directory3 goes to 249 - 156 = 93 and Previous to 283 - 156 = 127.
                Diff = m_InitialrdbFavoritesY - m_InitialrdbDirectory1Y
                Me.rdbFavorites.Location = New Point(Me.rdbFavorites.Location.X, m_InitialrdbDirectory1Y)
                Me.gbxDirectoryFavorites.Location = New Point(Me.gbxDirectoryFavorites.Location.X, m_InitialgbxDirectory1Y)
                Me.rdbDirectory3.Location = New Point(Me.rdbDirectory3.Location.X, m_InitialrdbDirectory3Y - Diff)
                Me.rdbPrevious.Location = New Point(Me.rdbPrevious.Location.X, m_InitialrdbPrevious - Diff)
                Me.rdbDirectory1.Visible = False
                Me.gbxDirectory1.Visible = False
                Me.rdbDirectory2.Visible = False
                Me.gbxDirectory2.Visible = False
                Me.rdbFavorites.Visible = True
                Me.gbxDirectoryFavorites.Visible = True
                Me.grpFolders.Visible = True
                ' The folder group, the save group and the form shrink by the same Diff. With the
                ' defaults, grpFolders goes from 311 to 155 high and grpSave moves from 321 to
                ' 165.
                Me.grpFolders.Height = m_InitialgrpFoldersHeight - Diff
                Me.grpSave.Location = New Point(Me.grpSave.Location.X, m_InitialGrpSaveY - Diff)
                If Not PublicValues.pIxtetro Then RemoveIxtetroFromScreen()
                Me.Height = m_InitialScreenHeight - Diff - m_IxtetroDifference
            End If
        End Set
    End Property

    ''' <summary>
    ''' Produces the same layout as UseSmart: Directory1 and Directory2 are hidden and Favorites
    ''' takes their place.
    ''' </summary>
    Public Property UseSharepoint() As Boolean
        Get
            Return m_UseSharepoint
        End Get
        Set(value As Boolean)
            Dim Diff As Integer

            m_UseSharepoint = value
            If m_UseSharepoint Then
                Diff = m_InitialrdbFavoritesY - m_InitialrdbDirectory1Y
                Me.rdbFavorites.Location = New Point(Me.rdbFavorites.Location.X, m_InitialrdbDirectory1Y)
                Me.gbxDirectoryFavorites.Location = New Point(Me.gbxDirectoryFavorites.Location.X, m_InitialgbxDirectory1Y)
                Me.rdbDirectory3.Location = New Point(Me.rdbDirectory3.Location.X, m_InitialrdbDirectory3Y - Diff)
                Me.rdbPrevious.Location = New Point(Me.rdbPrevious.Location.X, m_InitialrdbPrevious - Diff)
                Me.rdbDirectory1.Visible = False
                Me.gbxDirectory1.Visible = False
                Me.rdbDirectory2.Visible = False
                Me.gbxDirectory2.Visible = False
                Me.rdbFavorites.Visible = True
                Me.gbxDirectoryFavorites.Visible = True
                Me.grpFolders.Visible = True
                Me.grpFolders.Height = m_InitialgrpFoldersHeight - Diff
                Me.grpSave.Location = New Point(Me.grpSave.Location.X, m_InitialGrpSaveY - Diff)
                If Not PublicValues.pIxtetro Then RemoveIxtetroFromScreen()
                Me.Height = m_InitialScreenHeight - Diff - m_IxtetroDifference
            End If
        End Set
    End Property


    Public Property IsEasy() As Boolean
        Get
            Return m_IsEasy
        End Get
        Set(value As Boolean)
            m_IsEasy = value
        End Set
    End Property

    Public Property IsDemo() As Boolean
        Get
            Return m_IsDemo
        End Get
        Set(value As Boolean)
            m_IsDemo = value
        End Set
    End Property

    Public WriteOnly Property UseKlPr() As Boolean
        Set(value As Boolean)
            m_UseKlPr = value
        End Set
    End Property

    Public WriteOnly Property UseCorr() As Boolean
        Set(value As Boolean)
            m_UseCorr = value
        End Set
    End Property

    Public WriteOnly Property UseFldr() As Boolean
        Set(value As Boolean)
            m_UseFldr = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by btnSave_Click just before it closes the form. Cancel and Don't save do not clear
    ''' it.
    ''' </summary>
    Public ReadOnly Property PathSave() As String
        Get
            Return m_PathSave
        End Get
    End Property

    Public ReadOnly Property DontSave() As Boolean
        Get
            Return (m_DontSave)
        End Get
    End Property

    Public ReadOnly Property Cancel() As Boolean
        Get
            Cancel = m_Cancel
        End Get
    End Property

    Public Property ReplyForward() As Boolean
        Get
            ReplyForward = m_ReplyForward
        End Get
        Set(value As Boolean)

            m_ReplyForward = value
            If Not m_ReplyForward Then
                'Save to file mandatory when not sending:
                Me.chkSubject.Checked = True
                Me.chkSubjectParent.Checked = False
            End If
            ' The parent controls are shown only for replies and forwards, and the parent
            ' attachment-folder button also needs AttachmentFolders.
            Me.chkSubject.Visible = m_ReplyForward
            Me.chkSubjectParent.Visible = m_ReplyForward
            Me.txtSubjectParent.Visible = m_ReplyForward
            Me.chkSaveInOLParent.Visible = m_ReplyForward
            Me.chkSaveAttParent.Visible = m_ReplyForward
            Me.btnSaveAttDirParent.Visible = m_ReplyForward And m_AttachmentFolders

            ' The parent remove-attachments and rename controls stay hidden in every case.
            Me.chkRemoveAttsParent.Visible = False

            Me.txtNameParent.Visible = False
            Me.chkNameParent.Visible = False

            Me.chkPrintMailParent.Visible = m_ReplyForward
            Me.lblSubject.Visible = m_ReplyForward
            Me.pbxLine.Visible = m_ReplyForward
            If m_ReplyForward Then
                ' With a parent section the subject box keeps its designer width; otherwise it
                ' stretches to the right edge of btnShortcut.
                Me.txtSubject.Width = m_ReplyFwdSubjectWidth
                ' Called directly so the parent controls take the enabled state of
                ' chkSubjectParent even when its value did not change and no event fired.
                chkSubjectParent_CheckedChanged(Nothing, Nothing)
            Else
                Me.txtSubject.Width = (btnShortcut.Location.X + btnShortcut.Width) - txtSubject.Location.X
            End If
        End Set
    End Property

    Public Property ShortCutButton() As Boolean
        Get
            Return m_ShortCutButton
        End Get
        Set(value As Boolean)
            m_ShortCutButton = value
            Me.btnShortcut.Visible = m_ShortCutButton
            ' With the shortcut button shown, the browse button sits 8 pixels to its left; without
            ' it, the browse button ends at the shortcut button's right edge. cboSaveIn then fills
            ' the space up to the browse button.
            If m_ShortCutButton Then
                Me.btnSaveInBrowse.Location = New Point(btnShortcut.Location.X - Me.btnSaveInBrowse.Width - 8, Me.btnSaveInBrowse.Location.Y)
            Else
                btnSaveInBrowse.Location = New Point(btnShortcut.Location.X + btnShortcut.Width - Me.btnSaveInBrowse.Width, Me.btnSaveInBrowse.Location.Y)
            End If
            cboSaveIn.Width = btnSaveInBrowse.Location.X - cboSaveIn.Location.X
        End Set
    End Property

    Public WriteOnly Property ShortcutToolTip() As String
        Set(ByVal Value As String)
            Me.InteractorTooltips.SetToolTip(Me.btnShortcut, Value)
        End Set
    End Property

    Public WriteOnly Property ShortcutPrompt() As String
        Set(ByVal Value As String)
            m_ShortcutPrompt = Value
        End Set
    End Property

    Public WriteOnly Property ShortcutDelete() As String
        Set(ByVal Value As String)
            m_ShortcutDelete = Value
        End Set
    End Property

    Public WriteOnly Property ShortcutCaption() As String
        Set(ByVal Value As String)
            m_ShortcutCaption = Value
        End Set
    End Property

    Public WriteOnly Property AttachmentFolders() As Boolean
        Set(Value As Boolean)
            m_AttachmentFolders = Value
            btnSaveAttDir.Visible = m_AttachmentFolders
            ' This setter and ReplyForward both compute the parent button's visibility from the
            ' same two flags, so setting them in either order gives the same result.
            btnSaveAttDirParent.Visible = m_AttachmentFolders And m_ReplyForward
        End Set
    End Property

    Public Property NameMailNew() As String
        Get
            Return Me.txtName.Text
        End Get
        Set(Value As String)
            ' The value last set is remembered for btnSave_Click, which falls back to it when the
            ' rename box is ticked but empty.
            m_NameMailInitial = Value
            Me.txtName.Text = Value
        End Set
    End Property

    Public Property NameParentNew() As String
        Get
            Return Me.txtNameParent.Text
        End Get
        Set(Value As String)
            m_NameParentInitial = Value
            Me.txtNameParent.Text = Value
        End Set
    End Property

    Public Property Sending() As Boolean
        Get
            Return m_Sending
        End Get
        Set(Value As Boolean)
            m_Sending = Value
            ' While sending, Cancel returns to its designer X and Escape triggers Don't save.
            ' Otherwise Don't save is hidden, Cancel takes its place and Escape cancels.
            If m_Sending Then
                btnCancel.Location = New Point(m_InitialCancelBtnX, btnCancel.Location.Y)
                Me.CancelButton = btnDontSave
            Else
                btnCancel.Location = btnDontSave.Location
                Me.CancelButton = btnCancel
            End If
            Me.btnDontSave.Visible = m_Sending
        End Set
    End Property

    Public Property OneMail() As Boolean
        Get
            Return m_OneMail
        End Get
        Set(ByVal Value As Boolean)
            m_OneMail = Value
            ' The chkSubject handler is run directly so the enabled states match the check box.
            ' Focus then goes to the subject for one item and to the path box for several.
            chkSubject_CheckedChanged(Nothing, Nothing)
            If m_OneMail Then
                txtSubject.Select()
            Else
                cboSaveIn.Select()
            End If
        End Set
    End Property

    Public WriteOnly Property SaveAsXml() As Boolean
        Set(ByVal value As Boolean)
            m_SaveAsXml = value
        End Set
    End Property

    Public Sub LoadMRUList(ByVal Separator As String)
        'Setup Combo based on MRUFolderRegistry:
        m_LastError = ""
        m_MRUListSeparator = Separator
        Try
            With Me.cboSaveIn
                ' The list is read from the user settings as one string split at
                ' m_MRUListSeparator.
                m_MRUList = List.RegToList(INIRegistryLib.M2FRegType.MailToFile_USER_SETTINGS, "MRUFolderList", m_MRUListSeparator, "")
                ' The list is sorted only when the "MRUSort" setting reads "true" in any letter
                ' case.
                If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "MRUSort", "").ToLower = "true" Then
                    m_MRUList.Sort()
                End If
                .Items.Clear()
                For index As Integer = 0 To m_MRUList.Count - 1
                    ' Blank entries are not added to the combo but remain in m_MRUList.
                    If m_MRUList(index).Trim <> "" Then
                        .Items.Add(m_MRUList(index))
                    End If
                Next index
            End With
        Catch ex As Exception
            m_LastError = "Set MRUList: " & ex.Message
        End Try

    End Sub

    Public WriteOnly Property MRUListSeparator As String
        Set(value As String)
            m_MRUListSeparator = value
        End Set

    End Property

    Public Property CacheFavs() As String
        Get
            Return m_CacheFavs
        End Get
        Set(Value As String)
            m_CacheFavs = Value
        End Set
    End Property

    Public WriteOnly Property FolderCorr() As String
        Set(Value As String)
            m_FolderCorr = Value
        End Set
    End Property

    Public WriteOnly Property FolderCorrRoot() As String
        Set(Value As String)
            m_FolderCorrRoot = Value
        End Set
    End Property

    Public WriteOnly Property FolderCorrSub() As String
        Set(Value As String)
            m_FolderCorrSub = Value
        End Set
    End Property

    Public WriteOnly Property FolderCorrSub2() As String
        Set(Value As String)
            m_FolderCorrSub2 = Value
        End Set
    End Property

    Public WriteOnly Property FolderKlPr() As String
        Set(Value As String)
            m_FolderKlPr = Value
        End Set
    End Property

    Public WriteOnly Property FolderKlPrRoot() As String
        Set(Value As String)
            m_FolderKlPrRoot = Value
        End Set
    End Property

    Public WriteOnly Property FolderKlPrSub() As String
        Set(Value As String)
            m_FolderKlPrSub = Value
        End Set
    End Property

    Public WriteOnly Property FolderKlPrSub2() As String
        Set(Value As String)
            m_FolderKlPrSub2 = Value
        End Set
    End Property

    Public WriteOnly Property FolderFldrRoot() As String
        Set(Value As String)
            m_FolderFldrRoot = Value
        End Set
    End Property

    Public WriteOnly Property FolderFavs() As String
        Set(Value As String)
            m_FolderFavs = Value
        End Set
    End Property

    Public WriteOnly Property FolderPrevRoot() As String
        Set(Value As String)
            Try
                m_FolderPrevious = Value
            Catch ex As Exception
                m_LastError &= "; Set previous: " & ex.Message
            End Try
        End Set
    End Property

    Public WriteOnly Property IsFullLicense() As Boolean
        Set(ByVal Value As Boolean)
            m_IsFullLic = Value
        End Set
    End Property

    Public WriteOnly Property TitleDeleteText() As String
        Set(Value As String)
            m_TitleDeleteText = Value
        End Set
    End Property

    Public WriteOnly Property TitleDeleteSubdir() As Boolean
        Set(Value As Boolean)
            m_TitleDeleteSubdir = Value
        End Set
    End Property

    Public WriteOnly Property FormTitle() As String
        Set(Value As String)
            ' The title is shown with one leading space.
            Me.Text = Space(1) & Value
        End Set
    End Property

    Public ReadOnly Property valRadioButtonDir1() As Boolean
        Get
            Return Me.rdbDirectory1.Checked
        End Get
    End Property

    Public ReadOnly Property valRadioButtonDir2() As Boolean
        Get
            Return Me.rdbDirectory2.Checked
        End Get
    End Property

    Public ReadOnly Property valRadioButtonDir3() As Boolean
        Get
            Return Me.rdbDirectory3.Checked
        End Get
    End Property

    Public ReadOnly Property valRadioButtonFavs() As Boolean
        Get
            Return Me.rdbFavorites.Checked
        End Get
    End Property

    Public ReadOnly Property valRadioButtonPrev() As Boolean
        Get
            Return Me.rdbPrevious.Checked
        End Get
    End Property

    Public WriteOnly Property lblDir1RadioButton() As String
        Set(Value As String)
            m_rdbDirectory1Text = Value
            ' The raw value is replaced by its M2FLib.ResolvePath form. FillPath later puts this
            ' text in front of the Directory1 path.
            m_rdbDirectory1Text = M2FLib.ResolvePath(Value)
            Me.rdbDirectory1.Text = m_rdbDirectory1Text
        End Set
    End Property

    Public WriteOnly Property lblDir2RadioButton() As String
        Set(Value As String)
            ' Unlike the Directory1 and Directory3 labels, this one is stored without ResolvePath.
            m_rdbDirectory2Text = Value
            Me.rdbDirectory2.Text = m_rdbDirectory2Text
        End Set
    End Property

    Public WriteOnly Property lblDir3RadioButton() As String
        Set(Value As String)
            m_rdbDirectory3Text = Value
            m_rdbDirectory3Text = M2FLib.ResolvePath(Value)
            Me.rdbDirectory3.Text = m_rdbDirectory3Text
        End Set
    End Property

    Public WriteOnly Property lblFavsRadioButton() As String
        Set(Value As String)
            m_rdbFavoritesText = Value
            Me.rdbFavorites.Text = m_rdbFavoritesText
        End Set
    End Property

    Public WriteOnly Property lblPrev1RadioButton() As String
        Set(Value As String)
            m_rdbPrevious1Text = Value
            m_rdbPrevious1Text = M2FLib.ResolvePath(Value)
            ' The Previous caption joins both label parts with one space and trims, so an empty
            ' part leaves no stray space; "Previous" and "" give "Previous".
            Me.rdbPrevious.Text = CStr(m_rdbPrevious1Text & Space(1) & m_rdbPrevious2Text).Trim
        End Set
    End Property

    Public WriteOnly Property lblPrev2RadioButton() As String
        Set(Value As String)
            m_rdbPrevious2Text = Value
            m_rdbPrevious2Text = M2FLib.ResolvePath(Value)
            Me.rdbPrevious.Text = CStr(m_rdbPrevious1Text & Space(1) & m_rdbPrevious2Text).Trim
        End Set
    End Property

    Public WriteOnly Property ShortenFactor() As Integer
        Set(Value As Integer)
            m_ShortenFactor = Value
        End Set
    End Property

    Public WriteOnly Property BrowseFolderCaption() As String
        Set(value As String)
            m_BrowseFolderCaption = value
        End Set
    End Property

    Public WriteOnly Property lblDirSaveIn() As String
        Set(Value As String)
            Me.lblSaveIn.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblSubjectText() As String
        Set(Value As String)
            Me.lblSubject.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblChkSubjectMail() As String
        Set(Value As String)
            Me.chkSubject.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblChkSubjectParent() As String
        Set(Value As String)
            Me.chkSubjectParent.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblSaveInOl() As String
        Set(Value As String)
            Me.chkSaveInOL.Text = Value
        End Set
    End Property
    Public WriteOnly Property lblSaveInOlParent() As String
        Set(Value As String)
            Me.chkSaveInOLParent.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblSaveInOlTooltip() As String
        Set(Value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkSaveInOL, Value)
        End Set
    End Property

    Public WriteOnly Property lblSaveInOlParentTooltip() As String
        Set(Value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkSaveInOLParent, Value)
        End Set
    End Property

    Public WriteOnly Property lblSaveAtt() As String
        Set(Value As String)
            Me.chkSaveAtt.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblSaveAttParent() As String
        Set(Value As String)
            Me.chkSaveAttParent.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblSaveAttTooltip() As String
        Set(Value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkSaveAtt, Value)
        End Set
    End Property

    Public WriteOnly Property lblSaveAttParentTooltip() As String
        Set(Value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkSaveAttParent, Value)
        End Set
    End Property

    Public WriteOnly Property lblRemoveAtts() As String
        Set(Value As String)
            Me.chkRemoveAtts.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblRemoveAttsParent() As String
        Set(Value As String)
            Me.chkRemoveAttsParent.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblRemoveAttsTooltip As String
        Set(value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkRemoveAtts, value)
        End Set
    End Property

    Public WriteOnly Property lblRemoveAttsParentTooltip As String
        Set(value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkRemoveAttsParent, value)
        End Set
    End Property

    Public WriteOnly Property lblName() As String
        Set(Value As String)
            Me.chkName.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblNameParent() As String
        Set(Value As String)
            Me.chkNameParent.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblNameTooltip() As String
        Set(value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkName, value)
        End Set
    End Property

    Public WriteOnly Property lblNameParentTooltip() As String
        Set(value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkNameParent, value)
        End Set
    End Property

    Public WriteOnly Property lblPrintMail() As String
        Set(Value As String)
            Me.chkPrintMail.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblPrintMailParent() As String
        Set(Value As String)
            Me.chkPrintMailParent.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblPrintMailTooltip() As String
        Set(value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkPrintMail, value)
        End Set
    End Property
    Public WriteOnly Property lblPrintMailParentTooltip() As String
        Set(value As String)
            Me.InteractorTooltips.SetToolTip(Me.chkPrintMailParent, value)
        End Set
    End Property

    Public WriteOnly Property lblBtnSave() As String
        Set(Value As String)
            Me.btnSave.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblBtnDontSave() As String
        Set(Value As String)
            Me.btnDontSave.Text = Value
        End Set
    End Property

    Public WriteOnly Property lblBtnCancel() As String
        Set(Value As String)
            Me.btnCancel.Text = Value
        End Set
    End Property

    Public Property valSaveMail() As Boolean
        Get
            valSaveMail = m_SaveMail
        End Get
        Set(Value As Boolean)
            ' Changing Checked raises chkSubject_CheckedChanged, which also stores m_SaveMail and
            ' updates the enabled states of the mail's options.
            Me.chkSubject.Checked = Value
            m_SaveMail = Value
            If Value Then
                Me.chkSubject.Checked = True
            End If
        End Set
    End Property

    Public Property valSaveParent() As Boolean
        Get
            valSaveParent = m_SaveParent
        End Get
        Set(Value As Boolean)
            Me.chkSubjectParent.Checked = Value
            ' The handler is called directly because CheckedChanged fires only when the value
            ' actually changes. It stores m_SaveParent and may refuse the parent in the demo easy
            ' mode.
            chkSubjectParent_CheckedChanged(Nothing, Nothing)
        End Set
    End Property

    Public Property valSubjectText() As String
        Get
            valSubjectText = Me.txtSubject.Text
        End Get
        Set(Value As String)
            Me.txtSubject.Text = Value
        End Set
    End Property

    Public Property valSubjectParentText() As String
        Get
            valSubjectParentText = Me.txtSubjectParent.Text
        End Get
        Set(Value As String)
            Me.txtSubjectParent.Text = Value
        End Set
    End Property

    Public Property valSaveInOL() As Boolean
        Get
            valSaveInOL = Me.chkSaveInOL.Checked
        End Get
        Set(Value As Boolean)
            Me.chkSaveInOL.Checked = Value
        End Set
    End Property

    Public Property valSaveInOLParent() As Boolean
        Get
            valSaveInOLParent = Me.chkSaveInOLParent.Checked
        End Get
        Set(Value As Boolean)
            Me.chkSaveInOLParent.Checked = Value
        End Set
    End Property

    Public Property valSaveAtt() As Boolean
        Get
            valSaveAtt = Me.chkSaveAtt.Checked
        End Get
        Set(Value As Boolean)
            Me.chkSaveAtt.Checked = Value
        End Set
    End Property

    Public Property valSaveAttParent() As Boolean
        Get
            valSaveAttParent = Me.chkSaveAttParent.Checked
        End Get
        Set(Value As Boolean)
            Me.chkSaveAttParent.Checked = Value
        End Set
    End Property

    Public Property valSaveAttPathVisible() As Boolean
        Get
            valSaveAttPathVisible = Me.btnSaveAttDir.Visible
        End Get
        Set(Value As Boolean)
            Me.btnSaveAttDir.Visible = Value
        End Set
    End Property

    Public Property valSaveAttPathParentVisible() As Boolean
        Get
            valSaveAttPathParentVisible = Me.btnSaveAttDirParent.Visible
        End Get
        Set(Value As Boolean)
            Me.btnSaveAttDirParent.Visible = Value
        End Set
    End Property

    Public ReadOnly Property SaveAttPath() As String
        Get
            ' A folder picked with the attachment browse button wins over the one that follows
            ' cboSaveIn.
            If m_SaveAttPathDef = "" Then
                Return m_SaveAttPath
            Else
                Return m_SaveAttPathDef
            End If
        End Get
    End Property

    Public ReadOnly Property SaveAttPathParent() As String
        Get
            If m_SaveAttPathParentDef = "" Then
                Return m_SaveAttPathParent
            Else
                Return m_SaveAttPathParentDef
            End If
        End Get
    End Property

    ''' <summary>
    ''' Enables each attachment-folder button only while its save-attachments box is ticked, and
    ''' only when attachment folders are in use. The parent button also needs ReplyForward.
    ''' </summary>
    Public Sub SetAttButtons()
        Try
            If m_AttachmentFolders Then
                Me.btnSaveAttDir.Enabled = Me.chkSaveAtt.Checked
            End If

            If m_AttachmentFolders And m_ReplyForward Then
                Me.btnSaveAttDirParent.Enabled = Me.chkSaveAttParent.Checked
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "SetAttButtons")
        End Try
    End Sub

    Public Property valNameChange() As Boolean
        Get
            valNameChange = Me.chkName.Checked
        End Get
        Set(Value As Boolean)
            Me.chkName.Checked = Value
        End Set
    End Property

    Public Property valNameChangeParent() As Boolean
        Get
            valNameChangeParent = Me.chkNameParent.Checked
        End Get
        Set(Value As Boolean)
            Me.chkNameParent.Checked = Value
        End Set
    End Property

    Public Property valRemoveAtts() As Boolean
        Get
            valRemoveAtts = Me.chkRemoveAtts.Checked
        End Get
        Set(Value As Boolean)
            Me.chkRemoveAtts.Checked = Value
        End Set
    End Property

    Public Property valRemoveAttsParent() As Boolean
        Get
            Return chkRemoveAttsParent.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkRemoveAttsParent.Checked = Value
        End Set
    End Property

    Public ReadOnly Property RemoveAttsParentVisible() As Boolean
        Get
            Return chkRemoveAttsParent.Visible
        End Get
    End Property

    Public Property valPrintMail() As Boolean
        Get
            valPrintMail = Me.chkPrintMail.Checked
        End Get
        Set(Value As Boolean)
            Me.chkPrintMail.Checked = Value
        End Set
    End Property

    Public Property valPrintMailParent() As Boolean
        Get
            valPrintMailParent = Me.chkPrintMailParent.Checked
        End Get
        Set(Value As Boolean)
            Me.chkPrintMailParent.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Handles both CheckedChanged and Click of all five radio buttons, so one user click can run
    ''' it several times: once for the button that gets unchecked, once for the one that gets
    ''' checked, and once for the click. Each run reaches the same result for the same state.
    ''' </summary>
    Private Sub rdbRadioButtons_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles rdbPrevious.CheckedChanged, _
    rdbDirectory1.CheckedChanged, rdbDirectory2.CheckedChanged, _
    rdbDirectory3.CheckedChanged, rdbFavorites.CheckedChanged, _
    rdbPrevious.Click, rdbDirectory1.Click, _
    rdbDirectory2.Click, rdbDirectory3.Click, _
    rdbFavorites.Click

        Dim f As String = "a"
        Try
            PublicValues.LogMethod("rdbRadioButtons_CheckedChanged", True)

            ' Only the combos belonging to the checked button are enabled; Directory3 and Previous
            ' have no combos.
            Me.cboDir1Folder.Enabled = Me.rdbDirectory1.Checked()
            Me.cboDir1Sub1.Enabled = Me.rdbDirectory1.Checked()
            Me.cboDir1Sub2.Enabled = Me.rdbDirectory1.Checked()
            Me.cboDir2Folder.Enabled = Me.rdbDirectory2.Checked()
            Me.cboDir2Sub1.Enabled = Me.rdbDirectory2.Checked()
            Me.cboDir2Sub2.Enabled = Me.rdbDirectory2.Checked()
            Me.cboFavsFolder.Enabled = Me.rdbFavorites.Checked()
            Me.cboFavsSub1.Enabled = Me.rdbFavorites.Checked()
            Me.cboFavsSub2.Enabled = Me.rdbFavorites.Checked()
            f &= "b"
            ' Focus goes to the first combo of the checked group, if that group has one.
            If Me.rdbDirectory1.Checked Then
                Me.cboDir1Folder.Focus()
            ElseIf Me.rdbDirectory2.Checked Then
                Me.cboDir2Folder.Focus()
            ElseIf Me.rdbFavorites.Checked Then
                Me.cboFavsFolder.Focus()
            End If
            f &= "c"
            ' Favorites are reread only when Favorites is the checked button.
            FillPath(rdbFavorites.Checked)
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
        Finally
            PublicValues.LogMethod("rdbRadioButtons_CheckedChanged (" & f & ")", False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes with neither a save nor a don't-save decision; m_LastError is cleared as well.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnCancel.Click
        m_SaveMail = False
        m_SaveParent = False
        m_DontSave = False
        m_Cancel = True
        m_LastError = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks cboSaveIn in a fixed order and closes the form only when every check passes. Each
    ''' failed check shows a message, puts focus on the path box and leaves the form open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles btnSave.Click

        Dim PartName As String
        Dim DriveList As List(Of String)

        Try
            ' FixPathname strips characters that cannot appear in a path, keeping the drive or
            ' first segment as typed. The cleaned text is written back so the user sees it.
            Me.cboSaveIn.Text = FixPathname(Me.cboSaveIn.Text)

            If Me.cboSaveIn.Text = "" Then
                MsgBox(m_ErrorMsgTypePath, MsgBoxStyle.Exclamation, "MailToFile")
                Me.cboSaveIn.Focus()
                Exit Sub
            End If
            ' Paths longer than 195 characters after M2FLib.GoodPath normalization are refused.
            If M2FLib.GoodPath(cboSaveIn.Text, True, "\").Length > 195 Then
                MsgBox(m_ErrorMsgPathTooLong, MsgBoxStyle.Critical, "MailToFile")
                Me.cboSaveIn.Focus()
                Exit Sub
            End If

            ' Every drive or server the path refers to must pass LocalNetwork.CheckDrives.
            DriveList = LocalNetwork.DriveList(Me.cboSaveIn.Text, "", "", "", "")
            If LocalNetwork.CheckDrives(DriveList) = False Then
                MsgBox(LanReg.LAN.ResString(101, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                Me.cboSaveIn.Focus()
                Exit Sub
            End If
            ' Paths inside the local application data folder are refused. The length test first
            ' skips paths too short to lie inside it.
            If Me.cboSaveIn.Text.Length >= Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData).Length AndAlso M2FLib.GoodPath(cboSaveIn.Text, False, "\").StartsWith(M2FLib.GoodPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), False, "\")) Then
                MsgBox(LanReg.LAN.ResString(254, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                Me.cboSaveIn.Focus()
                Exit Sub
            End If
            ' With pIxtetro, a ticked name box with an empty name falls back to the name first
            ' handed in through NameMailNew or NameParentNew.
            If PublicValues.pIxtetro Then
                If Me.chkName.Checked And Me.txtName.Text = "" Then
                    Me.txtName.Text = m_NameMailInitial
                End If
                If m_ReplyForward AndAlso Me.chkNameParent.Checked And Me.txtNameParent.Text = "" Then
                    Me.txtNameParent.Text = m_NameParentInitial
                End If
            End If
            ' A file with exactly this name blocks saving, since the path has to name a folder.
            If File.Exists(Me.cboSaveIn.Text) Then
                MsgBox(Me.cboSaveIn.Text & vbCrLf & m_ErrorDirIsFile, MsgBoxStyle.Exclamation, "MailToFile")
                Me.cboSaveIn.Focus()
                Exit Sub
            End If

            ' For a reply or forward the two check boxes decide what gets saved; a plain mail is
            ' always saved on its own.
            If m_ReplyForward Then
                m_SaveMail = Me.chkSubject.Checked
                m_SaveParent = Me.chkSubjectParent.Checked
            Else
                m_SaveMail = True
                m_SaveParent = False
            End If

            ' When no attachment folder is set yet, attachments go to the save folder.
            If m_SaveAttPath = "" Then m_SaveAttPath = Me.cboSaveIn.Text
            PartName = ""

            ' Text beginning with "https" is treated as a link to a remote list. The "SPID" and
            ' "SPSec" settings must both be present, and the link must yield a list name.
            If Me.cboSaveIn.Text.StartsWith("https") Then
                If INIRegistryLib.GetM2FINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SPID", "") = "" Or INIRegistryLib.GetM2FINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "SPSec", "") = "" Then
                    MsgBox("Sharepoint encryption keys not found", MsgBoxStyle.Exclamation, "MailToFile")
                    Exit Sub
                End If
                SharepointManager.DisassembleSPLink(Me.cboSaveIn.Text, m_SPUrl, m_SPListname, m_SPFolders)
                If m_SPListname = "" Then
                    MsgBox(LanReg.LAN.ResString(241, ILang.ResStringType.RSCaptions, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                    Me.cboFavsSub1.Focus()
                    Exit Sub
                End If
                ' For such links no folder check is made; the link itself becomes PathSave.
                m_PathSave = Me.cboSaveIn.Text
                m_DontSave = False
                m_Cancel = False
                Me.Close()
            Else
                ' WillBePathNET decides whether the text is usable as a folder. On success the
                ' path is accepted and the form closes; otherwise any detail returned in PartName
                ' is recorded and the form stays open.
                If InteropForms.WillBePathNET(Me.cboSaveIn.Text, "", PartName) Then
                    m_PathSave = Me.cboSaveIn.Text
                    m_DontSave = False
                    m_Cancel = False
                    Me.Close()
                Else
                    If PartName <> "" Then
                        m_LastError &= "; WillBePathNET: " & PartName & "(f=" & f & ")"
                    End If
                    Me.cboSaveIn.Focus()
                End If
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnSave_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Closes with m_DontSave set and nothing marked for saving.
    ''' </summary>
    Private Sub btnDontSave_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnDontSave.Click
        m_SaveMail = False
        m_SaveParent = False
        m_DontSave = True
        m_Cancel = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ties the mail's options to chkSubject, stores the choice in m_SaveMail, and then refreshes
    ''' the Save button.
    ''' </summary>
    Private Sub chkSubject_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkSubject.CheckedChanged
        Dim Enabled As Boolean = chkSubject.Checked
        m_SaveMail = Enabled
        txtSubject.Enabled = Enabled
        chkSaveInOL.Enabled = Enabled
        chkSaveAtt.Enabled = Enabled
        chkPrintMail.Enabled = Enabled
        ' The attachment-folder button needs both chkSubject and chkSaveAtt, and is only touched
        ' while visible.
        If btnSaveAttDir.Visible Then btnSaveAttDir.Enabled = Enabled And chkSaveAtt.Checked

        If chkName.Visible Then
            chkName.Enabled = Enabled And Not m_MultiSelect
        End If
        If txtName.Visible Then txtName.Enabled = Enabled And chkName.Checked And Not m_MultiSelect
        ' This final assignment leaves chkName enabled exactly when chkSubject is ticked.
        chkName.Enabled = Enabled

        Me.SaveButtonEnableDisable()
    End Sub

    Private Sub chkSubjectParent_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkSubjectParent.CheckedChanged
        Dim Enabled As Boolean = chkSubjectParent.Checked
        m_SaveParent = Enabled
        ' In a demo with the easy layout the parent cannot be saved. The message is shown and the
        ' box unticked, which raises this handler again with Enabled False; that inner run
        ' disables the parent controls before this run exits.
        If Enabled And m_IsDemo And m_UseEasy Then
            MsgBox(m_ErrorMsgSaveParent, MsgBoxStyle.Exclamation, "MailToFile")
            Me.chkSubjectParent.Checked = False
            Exit Sub
        End If
        Me.txtSubjectParent.Enabled = Enabled
        Me.chkSaveInOLParent.Enabled = Enabled
        Me.chkSaveAttParent.Enabled = Enabled
        Me.chkPrintMailParent.Enabled = Enabled
        Me.btnSaveAttDirParent.Enabled = Enabled And chkSaveAttParent.Checked

        Me.chkNameParent.Enabled = Enabled And Not m_MultiSelect
        Me.txtNameParent.Enabled = Enabled And chkNameParent.Checked And Not m_MultiSelect
        ' As for the mail, the final assignment leaves chkNameParent enabled exactly when
        ' chkSubjectParent is ticked.
        Me.chkNameParent.Enabled = Enabled

        SaveButtonEnableDisable()
    End Sub

    ''' <summary>
    ''' A reply with both boxes unticked disables Save. A plain mail keeps Save enabled; the
    ''' ReplyForward setter forces chkSubject on there in any case.
    ''' </summary>
    Private Sub SaveButtonEnableDisable()
        If m_ReplyForward Then
            Me.btnSave.Enabled = Me.chkSubject.Checked Or Me.chkSubjectParent.Checked()
        Else
            Me.btnSave.Enabled = True
        End If
    End Sub

    Private Sub chkName_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkName.CheckedChanged
        Me.txtName.Enabled = Me.chkName.Checked
    End Sub

    Private Sub chkNameParent_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkNameParent.CheckedChanged
        Me.txtNameParent.Enabled = Me.chkNameParent.Checked
    End Sub

    ''' <summary>
    ''' Fills cbo with the names of the folders directly under RootFolder and returns them as a new
    ''' list; in this form the callers are cboDir1Folder and cboDir2Folder. The combo text ends up
    ''' as the selected folder, and m_SubdirIndex holds the index of the suggested subfolder or -1.
    ''' </summary>
    Private Function LoadCombo(ByVal cbo As ComboBox, ByVal RootFolder As String, _
    Optional ByVal AddEmptyItem As Boolean = False, _
    Optional ByVal SelectedFolder As String = "") As List(Of String)
        'Either belonging to "Directory1", "Correspondents" or "Favs"
        Dim FolderList As List(Of String)
        Dim Folders As New List(Of String)
        Try
            cbo.Items.Clear()
            ' Reset first so that every early return leaves -1 behind.
            m_SubdirIndex = -1 'Default value, change only if subdirectory found

            ' An empty root yields an empty combo and an empty list.
            If RootFolder = "" Then
                Return Folders
            End If
            ' Matching folders against the subject is only wanted when one of the title cleanup
            ' settings is active.
            Dim TitleAdjust As Boolean = m_TitleDeleteSubdir Or m_TitleDeleteText <> ""
            Dim RootFolderResolved As String = M2FLib.ResolvePath(RootFolder)
            Dim SelectedFolderResolved As String = M2FLib.ResolvePath(SelectedFolder)
            ' With m_SaveAsXml the names come from the compressed cache in the root when it can be
            ' read, otherwise from the directory itself. Title matching is not done on this path.
            If m_SaveAsXml Then
                Dim RootFolderSlashed As String = M2FLib.GoodPath(RootFolderResolved, True, "\")
                ' A missing root is logged and yields an empty list.
                If Not FileSystemManipulation.DriveExists(RootFolderResolved) Then
                    PublicValues.LogError("Root folder does not exist: " & RootFolderResolved, -726)
                    Return Folders
                End If
                Dim Ds As DataSet = LoadCompressedXml(RootFolderSlashed & XmlDir_Filename)
                If Ds Is Nothing Then
                    FolderList = ReadDirectories(RootFolderResolved)
                Else
                    FolderList = ReadDataset(Ds)
                    If FolderList Is Nothing Then
                        FolderList = ReadDirectories(RootFolderResolved)
                    End If
                End If
            Else
                ' Without the cache, ReadDirectories also matches the subject and may change
                ' SelectedFolderResolved. That variable is passed by reference and becomes the
                ' combo text below.
                FolderList = ReadDirectories(RootFolderResolved, TitleAdjust, SelectedFolderResolved)
            End If

            ' An optional blank first entry is added to the combo but not to the returned list.
            If AddEmptyItem Then cbo.Items.Add("")
            ' Nothing means reading failed: the empty list is returned and the root is recorded
            ' with the error.
            If FolderList Is Nothing Then
                m_LastError &= ";LoadCombo FileList Is empty!"
                If RootFolderResolved <> "" Then m_LastError &= " (rootfld=" & RootFolderResolved & ")"
                Return Folders
            End If

            Dim BoolDescend As Boolean = False
            If FolderList.Count > 1 Then
                ' In VB And binds tighter than Or, so this reads as (Directory1 combo and
                ' pSortDescend11) or (Directory2 combo and pSortDescend21).
                If cbo.Name = "cboDir1Folder" And PublicValues.pSortDescend11 Or cbo.Name = "cboDir2Folder" And PublicValues.pSortDescend21 Then
                    BoolDescend = True
                End If

                ' Descending order uses ListComparer; otherwise the default ascending string sort
                ' applies.
                If BoolDescend Then
                    FolderList.Sort(m_lstComparer)
                Else
                    FolderList.Sort()
                End If

            End If

            With cbo
                For index As Integer = 0 To FolderList.Count - 1
                    .Items.Add(FolderList(index))
                    Folders.Add(FolderList(index))
                Next index
                ' The combo text becomes the resolved selected folder, which may be the one
                ' ReadDirectories found in the subject.
                .Text = SelectedFolderResolved.ToString
            End With

            ' This must come after the items are added, since SuggestedSubdir searches cbo.Items.
            m_SubdirIndex = SuggestedSubdir(cbo)
            Return Folders
        Catch ex As Exception
            m_LastError &= ";LoadCombo (" & RootFolder & "): " & ex.Message
            Return Folders
        End Try
    End Function

    ''' <summary>
    ''' Returns the names of the folders directly under SubdirName, relative to it, or Nothing on
    ''' error. With TitleAdjust, the first folder named like a subject word becomes SelectedFolder
    ''' and may be cut out of the subject. The title delete text is removed afterwards in every
    ''' case.
    ''' </summary>
    Private Function ReadDirectories(ByVal SubdirName As String, Optional ByVal TitleAdjust As Boolean = False, Optional ByRef SelectedFolder As String = "") As List(Of String)
        'geben alle direkt in Rootverz von cboKlPr-folder befindl. Verz. aus
        Dim Directories() As String
        Dim RootFolderSlashed As String
        Dim Subdir As String
        Dim SubjectFound As Boolean
        Dim Subject As String
        Dim Subject2 As String

        Try

            Dim Folders As New List(Of String)

            ' Used only to cut the root prefix off each full folder path returned below.
            RootFolderSlashed = M2FLib.GoodPath(SubdirName, True, "\")
            SubjectFound = False

            Subject = Me.txtSubject.Text
            Subject2 = ""
            ' The parent subject is only edited for replies and forwards.
            If m_ReplyForward Then
                Subject2 = Me.txtSubjectParent.Text
            End If

            Directories = System.IO.Directory.GetDirectories(SubdirName, "*.*", IO.SearchOption.TopDirectoryOnly)
            For Each Directory As String In Directories
                Subdir = Directory
                ' The prefix is cut by length only, so Subdir is whatever follows the first
                ' RootFolderSlashed.Length characters of the full path.
                Subdir = Subdir.Substring(RootFolderSlashed.Length)

                ' Only the first match counts; SubjectFound stops any further matching.
                If TitleAdjust And Not SubjectFound Then
                    ' A subject shorter than pTitleMinLength switches matching off at once by
                    ' marking it as found.
                    If Subject.Length >= PublicValues.pTitleMinLength Then
                        If MyContains(Subject, Subdir) Then
                            ' The folder name must also be at least pTitleMinLength long. With a
                            ' minimum of 4, the subject "Re Harbour plan" and the folder "harbour"
                            ' match, so SelectedFolder becomes "harbour"; with m_TitleDeleteSubdir
                            ' the subject becomes "Re plan".
                            If Subdir.Length >= PublicValues.pTitleMinLength Then
                                SelectedFolder = Subdir
                                If m_TitleDeleteSubdir Then
                                    Subject = RemoveFromSubject(Subject, Subdir)
                                End If
                                SubjectFound = True
                                ' The same word is removed from the parent subject when there is
                                ' one.
                                If Subject2 <> "" Then
                                    If m_TitleDeleteSubdir Then
                                        Subject2 = RemoveFromSubject(Subject2, Subdir)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        SubjectFound = True
                    End If

                End If

                ' Every folder is listed whether or not it matched.
                Folders.Add(Subdir)
            Next Directory

            ' The delete text is removed even when TitleAdjust is False, and the double spaces it
            ' leaves become single ones.
            If m_TitleDeleteText <> "" Then
                Subject = Subject.Replace(m_TitleDeleteText, "").Replace("  ", " ")
            End If
            ' The text boxes are written only when something changed, so an unchanged subject
            ' raises no TextChanged event.
            If Subject <> Me.txtSubject.Text Then Me.txtSubject.Text = Subject
            If m_ReplyForward Then
                If Subject2 <> Me.txtSubjectParent.Text Then Me.txtSubjectParent.Text = Subject2
            End If

            Return Folders
        Catch ex As Exception
            m_LastError &= "; ReadDirectories: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes the first column of every row of the first table as folder names. A DataSet without
    ''' tables gives Nothing, so LoadCombo falls back to reading the directory.
    ''' </summary>
    Private Function ReadDataset(ByVal dsIn As DataSet) As List(Of String)
        Dim oRow As DataRow
        Dim FolderList As New List(Of String)
        Try
            If dsIn.Tables.Count = 0 Then
                Return Nothing
            End If
            For Each oRow In dsIn.Tables(0).Rows
                FolderList.Add(oRow.Item(0))
            Next
            Return FolderList
        Catch ex As Exception
            m_LastError &= "; ReadDataset: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unchecks rdbPrevious and rebuilds its caption: the first label part plus the previous folder
    ''' with &amp; doubled, or both label parts when there is no previous folder.
    ''' </summary>
    Private Sub LoadPrevious()
        Dim f As String = "a"
        Try
            With Me.rdbPrevious
                .Checked = False
                f &= "b"
                If m_FolderPrevious Is Nothing OrElse m_FolderPrevious = "" Then
                    f &= "c"
                    .Text = m_rdbPrevious1Text & Space(1) & m_rdbPrevious2Text
                Else
                    f &= "d"
                    ' The folder is shown with the kind of slash that the label text contains.
                    Dim slash As String = M2FLib.GetSlashChar(m_rdbPrevious1Text)
                    .Text = m_rdbPrevious1Text & Space(1) & CheckPathName(M2FLib.GoodPath(m_FolderPrevious, True, slash))
                End If
                f &= "e"
            End With

        Catch ex As Exception
            m_LastError &= "; LoadPrevious: (" & f & ") " & ex.Message
            ' Records whether the radio button itself was missing, which would explain a failure
            ' inside the With block.
            m_LastError &= "; The value of 'Me.rdbPrevious Is Nothing' is: " & CBool(Me.rdbPrevious Is Nothing).ToString
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing without an error entry when the file does not exist, and Nothing with an
    ''' entry when it cannot be decompressed or parsed.
    ''' </summary>
    Private Function LoadCompressedXml( _
ByVal XmlFile As String) As DataSet
        'Lädt eine gz-komprimierte XML-Datei in ein DataSet und gibt dieses zurück
        '(enthält nur Verzeichnisnamen):
        Dim FI As System.IO.FileInfo = Nothing
        Dim DS As DataSet = Nothing
        Try
            FI = New System.IO.FileInfo(XmlFile)
            If Not FI.Exists Then Return Nothing
            DS = New DataSet()
            Using FS As System.IO.FileStream = FI.OpenRead()
                Using GzFS As New System.IO.Compression.GZipStream(FS, System.IO.Compression.CompressionMode.Decompress)
                    ' InferSchema builds tables and columns from the XML itself, so no schema file
                    ' is needed.
                    DS.ReadXml(GzFS, XmlReadMode.InferSchema)
                End Using
            End Using
            Return DS
        Catch ex As Exception
            m_LastError &= ";LoadCompressedXml: " & ex.Message
            Return Nothing
        Finally
            ' Clearing the locals does not affect the returned DataSet, because Return already
            ' handed over the reference.
            FI = Nothing
            DS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unchecking a radio button that was checked raises its CheckedChanged handler, which runs
    ''' FillPath with the new state.
    ''' </summary>
    Private Sub ClearScreen()
        Try
            Me.cboSaveIn.Text = ""
            Me.rdbDirectory1.Checked = False
            Me.rdbDirectory2.Checked = False
            Me.rdbDirectory3.Checked = False
            Me.rdbFavorites.Checked = False
            Me.rdbPrevious.Checked = False

        Catch ex As Exception
            m_LastError &= "; ClearScreen: " & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' The easy layout and CheckFldr both force Directory3. Otherwise m_InitialSelection picks the
    ''' button, and Previous (5) is only checked while it is enabled.
    ''' </summary>
    Private Sub SetInitialSelection(ByVal CheckFldr As Boolean)
        'Determine initial focus while loading screen (executed once at beginning):

        If m_UseEasy Then
            Me.rdbDirectory3.Checked = True
            Exit Sub
        End If
        If CheckFldr Then
            Me.rdbDirectory3.Checked = True
            Exit Sub
        End If

        Select Case m_InitialSelection

            Case 1
                Me.rdbDirectory1.Checked = True
            Case 2
                Me.rdbDirectory2.Checked = True
            Case 3
                Me.rdbFavorites.Checked = True
            Case 4
                Me.rdbDirectory3.Checked = True
            Case 5
                If Me.rdbPrevious.Enabled Then Me.rdbPrevious.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the captions of the radio buttons from the current combo values, takes the path of
    ''' the checked one, writes it into cboSaveIn and returns it. It returns "" when no button is
    ''' checked or on error. Writing cboSaveIn raises cboSaveIn_TextChanged, which moves the
    ''' attachment folders along.
    ''' </summary>
    Private Function FillPath(Optional ByVal RereadFavs As Boolean = False) As String

        'Rereadfavs: Select history setting initially only:
        'Only save "Favorites", because all others are trivial to save but
        'strongly configured

        Dim SaveRadio As String = ""
        Dim DisplayPath As String = ""
        Dim Slash As String
        Dim f As String = "a"

        Try
            'These prevents this procedure from doing two loops:
            Static NoLoop As Boolean = False

            PublicValues.LogMethod("FillPath", True)
            ' NoLoop is a Static local, so it keeps its value between calls on this form; the
            ' default error message is therefore filled in only on the first call.
            If Not NoLoop Then
                f &= "b"
                NoLoop = True
                If m_ExternalErrorMsg = "" Then
                    m_ExternalErrorMsg = "Error has occurred. Please contact Helpdesk."
                End If
            End If
            f &= "c"
            ' The Directory1 path is the resolved root followed by the folder, Sub1 and Sub2,
            ' skipping empty parts.
            DisplayPath = GetPath(M2FLib.ResolvePath(m_FolderKlPrRoot), Me.cboDir1Folder.Text, Me.cboDir1Sub1.Text, Me.cboDir1Sub2.Text)
            Me.rdbDirectory1.Text = M2FLib.GoodPath(m_rdbDirectory1Text & " " & CheckPathName(StringManipulations.GetShortenedPath(DisplayPath, m_ShortenFactor)), True, "\")
            ' Only one radio button is checked at a time, so at most one of these assignments sets
            ' SaveRadio.
            If Me.rdbDirectory1.Checked Then SaveRadio = DisplayPath
            f &= "d"
            DisplayPath = GetPath(M2FLib.ResolvePath(m_FolderCorrRoot), Me.cboDir2Folder.Text, Me.cboDir2Sub1.Text, Me.cboDir2Sub2.Text)
            Me.rdbDirectory2.Text = M2FLib.GoodPath(m_rdbDirectory2Text & " " & CheckPathName(StringManipulations.GetShortenedPath(DisplayPath, m_ShortenFactor)), True, "\")
            If Me.rdbDirectory2.Checked Then SaveRadio = DisplayPath
            f &= "e"

            ' The favorites path comes from M2FLib.GetFavoritePath with RereadFavs passed through;
            ' an empty result leaves only the label as caption.
            DisplayPath = M2FLib.GetFavoritePath(M2FLib.ResolvePath(m_FolderFavs), Me.cboFavsFolder.Text, _
            Me.cboFavsSub1.Text, Me.cboFavsSub2.Text, RereadFavs)
            If DisplayPath <> "" Then
                Me.rdbFavorites.Text = m_rdbFavoritesText & Space(1) & CheckPathName(StringManipulations.GetShortenedPath(DisplayPath, m_ShortenFactor))
            Else
                Me.rdbFavorites.Text = m_rdbFavoritesText
            End If
            If Me.rdbFavorites.Checked Then SaveRadio = DisplayPath

            f &= "f"
            ' Directory3 has no combos: its path is the resolved root, ending with the kind of
            ' slash that root uses.
            Slash = M2FLib.GetSlashChar(M2FLib.ResolvePath(m_FolderFldrRoot))
            DisplayPath = M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderFldrRoot), True, Slash)
            If Me.rdbDirectory3.Checked Then SaveRadio = DisplayPath

            PublicValues.LogValue("rdbPrevious.Checked", Me.rdbPrevious.Checked.ToString)
            f &= "g"
            Slash = M2FLib.GetSlashChar(m_FolderPrevious)
            DisplayPath = M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderPrevious), True, Slash)
            ' Without a previous folder the caption shows both label parts, and Previous
            ' contributes no path even when checked, which leaves SaveRadio empty.
            If DisplayPath = "" Then
                Me.rdbPrevious.Text = m_rdbPrevious1Text & Space(1) & m_rdbPrevious2Text
            Else
                f &= "h"
                Me.rdbPrevious.Text = m_rdbPrevious1Text & Space(1) & CheckPathName(M2FLib.GoodPath(StringManipulations.GetShortenedPath(DisplayPath, m_ShortenFactor), True, Slash))
                If Me.rdbPrevious.Checked Then SaveRadio = DisplayPath
            End If
            f &= "i"

            PublicValues.LogValue("DisplayPath", SaveRadio)
            Me.cboSaveIn.Text = SaveRadio
            FillPath = SaveRadio
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            m_LastError &= ";FillPath: " & ex.Message & "//" & If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, "")
            FillPath = ""
        Finally
            PublicValues.LogMethod("FillPath (" & f & ")", False)
        End Try
    End Function

    ''' <summary>
    ''' Joins the root and up to three folder levels, each trimmed and passed through
    ''' M2FLib.GoodPath. Empty levels are skipped, so a root with only MainDir gives the root
    ''' followed by MainDir. On error "" is returned and the error recorded.
    ''' </summary>
    Private Function GetPath(ByVal RootDir As String, _
    Optional ByVal MainDir As String = "", _
    Optional ByVal SubDir As String = "", _
    Optional ByVal Sub2Dir As String = "") As String

        Try
            Dim Result As String

            Result = M2FLib.GoodPath(RootDir.Trim, True, "\")

            If MainDir <> "" Then
                Result &= M2FLib.GoodPath(MainDir.Trim, True, "\")
            End If

            If SubDir <> "" Then
                Result &= M2FLib.GoodPath(SubDir.Trim, True, "\")
            End If

            If Sub2Dir <> "" Then
                Result &= M2FLib.GoodPath(Sub2Dir.Trim, True, "\")
            End If

            Return Result
        Catch ex As Exception
            m_LastError &= "; GetPath(" & RootDir.ToString & "): " & ex.Message
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Opens the folder browser at a starting folder derived from cboSaveIn and writes the chosen
    ''' folder back. Closing the browser without a choice leaves the text unchanged.
    ''' </summary>
    Private Sub btnSaveInBrowse_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnSaveInBrowse.Click
        Dim Title As String
        Dim InitialPath As String
        Dim Part2 As String
        Dim CurrentText As String
        Dim f As String = ""
        Dim DriveList As List(Of String)

        Try

            InitialPath = ""
            Part2 = ""
            CurrentText = Me.cboSaveIn.Text.Trim
            PublicValues.LogValue("btnSaveInBrowse_Click", True)

            ' Empty text starts the browser at the desktop.
            If CurrentText = "" Then
                InitialPath = My.Computer.FileSystem.SpecialDirectories.Desktop
            Else
                ' Unreachable drives stop the browse with a message, as in btnSave_Click.
                DriveList = LocalNetwork.DriveList(CurrentText, "", "", "", "")
                If LocalNetwork.CheckDrives(DriveList) = False Then
                    MsgBox(LanReg.LAN.ResString(101, ILang.ResStringType.RSMsgBoxes, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
                    Me.cboSaveIn.Focus()
                    Exit Sub
                End If
                f = ""
                ' A usable path becomes the starting folder. Otherwise the browser starts at
                ' whatever WillBePathNET returned in Part2, and any detail it put in f is recorded
                ' with the form's breadcrumb Me.f.
                If InteropForms.WillBePathNET(CurrentText, Part2, f) Then
                    InitialPath = CurrentText
                Else
                    If f <> "" Then
                        m_LastError &= "; WillBePathNET: " & f & "(f=" & Me.f & ")"
                    End If
                    InitialPath = Part2
                End If
            End If
            Title = m_BrowseFolderCaption
            Dim SelectedDir As String = M2FLib.BrowseFolder(Me, Me.FolderBrowserDialog1, InitialPath, Title)
            If SelectedDir <> "" Then
                Me.cboSaveIn.Text = SelectedDir
            End If


        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
        Finally
            PublicValues.LogValue("btnSaveInBrowse_Click", False)
        End Try
    End Sub

    Private Sub btnSaveAttDir_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnSaveAttDir.Click
        Dim Title As String
        Dim part1 As String = ""
        Dim part2 As String = ""

        ' The browser starts from the folder picked earlier, else from the current attachment
        ' folder, else from the save folder.
        If m_SaveAttPathDef <> "" Then
            m_SaveAttPath = m_SaveAttPathDef
        End If
        If m_SaveAttPath = "" Then
            m_SaveAttPath = Me.cboSaveIn.Text()
        End If
        ' If WillBePathNET rejects the starting folder, no browser opens.
        If m_SaveAttPath <> "" Then
            If Not InteropForms.WillBePathNET(m_SaveAttPath, part1, part2) Then Exit Sub
        End If

        Title = m_BrowseFolderCaption
        Dim SelectedDir As String = M2FLib.BrowseFolder(Me, Me.FolderBrowserDialog1, M2FLib.GoodPath(m_SaveAttPath, True, "\"), Title)
        If SelectedDir <> "" Then
            m_SaveAttPath = SelectedDir
            ' Storing the pick in m_SaveAttPathDef makes SaveAttPath return it and stops
            ' cboSaveIn_TextChanged from changing this tooltip; ResetTheScreen clears it again.
            m_SaveAttPathDef = m_SaveAttPath
            Me.InteractorTooltips.SetToolTip(Me.btnSaveAttDir, m_AttachmentsWillBeSavedIn & m_SaveAttPath)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as btnSaveAttDir_Click, for the parent item's attachment folder and its Def value.
    ''' </summary>
    Private Sub btnSaveAttDirParent_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnSaveAttDirParent.Click
        Dim Title As String
        Dim part1 As String = ""
        Dim part2 As String = ""

        If m_SaveAttPathParentDef <> "" Then
            m_SaveAttPathParent = m_SaveAttPathParentDef
        End If
        If m_SaveAttPathParent = "" Then
            m_SaveAttPathParent = Me.cboSaveIn.Text()
        End If
        If m_SaveAttPathParent <> "" Then
            If Not InteropForms.WillBePathNET(m_SaveAttPathParent, part1, part2) Then Exit Sub
        End If
        Title = m_BrowseFolderCaption
        Dim SelectedDir As String = M2FLib.BrowseFolder(Me, Me.FolderBrowserDialog1, M2FLib.GoodPath(m_SaveAttPathParent, True, "\"), Title)
        If SelectedDir <> "" Then
            m_SaveAttPathParent = SelectedDir
            m_SaveAttPathParentDef = m_SaveAttPathParent
            Me.InteractorTooltips.SetToolTip(Me.btnSaveAttDirParent, m_AttachmentsWillBeSavedIn & m_SaveAttPathParent)
        End If

    End Sub

    Private Sub cboDir1Folder_SelectedIndexChanged(ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles cboDir1Folder.SelectedIndexChanged
        'Choose new directory, then delete all subdirectory ComboBoxes to prevent from writing inconsistent strings:

        Me.cboDir1Sub1.IntegralHeight = False
        ' Clearing Sub1's text, when it was not already empty, raises cboDir1Sub1_Changed, which
        ' runs FillPath and empties Sub2 as well.
        Me.cboDir1Sub1.Items.Clear()
        Me.cboDir1Sub1.Text = ""
        Me.cboDir1Sub1.IntegralHeight = True
    End Sub

    ''' <summary>
    ''' Before a key is handled, the combo text is copied from the selected item when there is one;
    ''' the empty branch covers the case with no selection.
    ''' </summary>
    Private Sub cboDir1Folder_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cboDir1Folder.PreviewKeyDown
        If Me.cboDir1Folder.SelectedItem Is Nothing Then
        Else
            Me.cboDir1Folder.Text = Me.cboDir1Folder.SelectedItem.ToString
        End If
    End Sub

    Private Sub cboDir2Folder_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cboDir2Folder.PreviewKeyDown
        If Me.cboDir2Folder.SelectedItem Is Nothing Then
        Else
            Me.cboDir2Folder.Text = Me.cboDir2Folder.SelectedItem.ToString
        End If
    End Sub

    Private Sub cboFavsFolder_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles cboFavsFolder.PreviewKeyDown
        If Me.cboFavsFolder.SelectedItem Is Nothing Then
        Else
            Me.cboFavsFolder.Text = Me.cboFavsFolder.SelectedItem.ToString
        End If
    End Sub

    ''' <summary>
    ''' Runs for both typing and picking in Sub1. FillPath updates the path, Sub2 is emptied, and
    ''' cboDir1Sub2_Enter is called directly to refill Sub2 for the new Sub1, which it does only
    ''' because the list is now empty. Errors are swallowed.
    ''' </summary>
    Private Sub cboDir1Sub1_Changed(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir1Sub1.TextChanged, _
    cboDir1Sub1.SelectedIndexChanged


        Try
            FillPath()

            Me.cboDir1Sub2.IntegralHeight = False
            Me.cboDir1Sub2.Items.Clear()
            Me.cboDir1Sub2.Text = ""
            Me.cboDir1Sub2.IntegralHeight = True

            cboDir1Sub2_Enter(Nothing, Nothing)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Emptying Sub1 here raises cboDir2Sub1_Changed when its text changes, which rebuilds the path
    ''' and empties Sub2.
    ''' </summary>
    Private Sub cboDir2Folder_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir2Folder.SelectedIndexChanged

        Me.cboDir2Sub1.IntegralHeight = False
        Me.cboDir2Sub1.Items.Clear()
        Me.cboDir2Sub1.Text = ""
        Me.cboDir2Sub1.IntegralHeight = True
    End Sub

    ''' <summary>
    ''' Same cascade as for Directory1: rebuild the path, empty Sub2 and refill it at once through
    ''' cboDir2Sub2_Enter.
    ''' </summary>
    Private Sub cboDir2Sub1_Changed(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir2Sub1.TextChanged, _
    cboDir2Sub1.SelectedIndexChanged

        Try
            FillPath()

            Me.cboDir2Sub2.IntegralHeight = False
            Me.cboDir2Sub2.Items.Clear()
            Me.cboDir2Sub2.Text = ""
            Me.cboDir2Sub2.IntegralHeight = True

            cboDir2Sub2_Enter(Nothing, Nothing)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The favorites path is rebuilt with a reread, and Sub2 is emptied; Sub2 is refilled only when
    ''' the user enters it.
    ''' </summary>
    Private Sub cboFavsSub1_Changed(ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles cboFavsSub1.TextChanged,
    cboFavsSub1.SelectedIndexChanged

        Try
            FillPath(True)
            Me.cboFavsSub2.IntegralHeight = False
            Me.cboFavsSub2.Items.Clear()
            Me.cboFavsSub2.Text = ""
            Me.cboFavsSub2.IntegralHeight = True
        Catch ex As Exception

        End Try



    End Sub

    ''' <summary>
    ''' m_Flow is overwritten, not appended to, so each folder change starts a new trace that holds
    ''' the resulting save path.
    ''' </summary>
    Private Sub cboDir1Folder_TextChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir1Folder.TextChanged
        Try
            FillPath()
            Me.m_Flow = "<Dir1Folder>(" & Me.cboSaveIn.Text & ")"
        Catch ex As Exception
            m_LastError &= "; cboDir1Folder:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Refills Sub1 on every entry with the folders directly below the chosen Directory1 folder and
    ''' preselects the suggested subfolder. Nothing happens while no folder is chosen.
    ''' </summary>
    Private Sub cboDir1Sub1_Enter(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir1Sub1.Enter

        Dim RootDirName As String
        Dim Subdirectories() As String
        Dim SubdirectoryName As String
        Dim CBoDir1Sub1_local As ComboBox

        Try
            With Me
                ' The markers "1" to "5" record how far the handler got, and each folder adds its
                ' last seven characters in brackets.
                .m_Flow &= ";<cboDir1Sub1>"
                Dim Selection As String = .cboDir1Folder.Text
                If Selection = "" Then Exit Sub
                .m_Flow &= "1"

                ' The root with its separator, followed by the folder name exactly as it stands in
                ' the combo.
                RootDirName = M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderKlPrRoot), True, "\") & Selection
                .m_Flow &= "2"

                .m_Flow &= "3"
                CBoDir1Sub1_local = Me.cboDir1Sub1
                CBoDir1Sub1_local.Items.Clear()
                ' A folder name that does not exist on disk leaves Sub1 empty and adds the marker
                ' "5".
                If System.IO.Directory.Exists(RootDirName) Then
                    Subdirectories = System.IO.Directory.GetDirectories(RootDirName) 'Obtain all folders directly beneath the root
                    For Each Folder As String In Subdirectories
                        Folder = M2FLib.GoodPath(Folder, False, "\")
                        If Folder.Length > 7 Then
                            .m_Flow &= "4[" & Folder.Substring(Folder.Length - 7) & "]"
                        Else
                            .m_Flow &= "4[" & Folder & "]"
                        End If
                        ' Only the part after the last backslash is listed, so
                        ' "D:\Files\Harbour\Plans" gives "Plans".
                        SubdirectoryName = Folder.Substring(Folder.LastIndexOf("\") + 1) 'Subdirectory name only
                        CBoDir1Sub1_local.Items.Add(SubdirectoryName) 'Populate combo
                    Next
                    ' Setting SelectedIndex raises Sub1's change handler, which refills Sub2 for
                    ' the preselected folder.
                    m_SubdirIndex = SuggestedSubdir(Me.cboDir1Sub1)
                    If m_SubdirIndex >= 0 Then
                        CBoDir1Sub1_local.SelectedIndex = m_SubdirIndex
                    End If
                Else
                    .m_Flow &= "5"
                End If
                CBoDir1Sub1_local = Nothing
            End With
        Catch ex As Exception
            m_LastError &= "; Dir1Sub1:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Fills Sub2 only while it is empty and Sub1 has text, so a list already loaded or text typed
    ''' by hand is kept. The folder read is the root, then the chosen folder, then Sub1.
    ''' </summary>
    Private Sub cboDir1Sub2_Enter(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir1Sub2.Enter
        Dim RootDirName As String
        Dim CBoDir1Sub2_local As ComboBox
        Dim Subdirectories() As String
        Dim SubdirectoryName As String

        Try
            RootDirName = M2FLib.GoodPath(M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderKlPrRoot), True, "\") & Me.cboDir1Folder.Text, True, "\") & Me.cboDir1Sub1.Text
            m_Flow &= ";<Dir1sub2>"

            If Me.cboDir1Sub2.Items.Count = 0 AndAlso Me.cboDir1Sub1.Text <> "" Then
                m_Flow &= "a"
                If System.IO.Directory.Exists(RootDirName) Then
                    m_Flow &= "b"
                    'Load directories available:
                    CBoDir1Sub2_local = Me.cboDir1Sub2
                    Subdirectories = System.IO.Directory.GetDirectories(RootDirName) 'Obtain all folders directly beneath the root
                    For Each Folder As String In Subdirectories
                        Folder = M2FLib.GoodPath(Folder, False, "\")
                        SubdirectoryName = Folder.Substring(Folder.LastIndexOf("\") + 1) 'Subdirectory name only
                        CBoDir1Sub2_local.Items.Add(SubdirectoryName) 'Populate combo

                        If Folder.Length > 7 Then
                            m_Flow &= "c[" & Folder.Substring(Folder.Length - 7) & "]"
                        Else
                            m_Flow &= "c[" & Folder & "]"
                        End If
                    Next

                    m_SubdirIndex = SuggestedSubdir(Me.cboDir1Sub2)
                    If m_SubdirIndex >= 0 Then CBoDir1Sub2_local.SelectedIndex = m_SubdirIndex
                    CBoDir1Sub2_local = Nothing

                    Console.WriteLine(Me.cboDir1Sub2.Items.Count & " items added to Me.cboDir1Sub2")

                Else
                    m_Flow &= "d"
                End If
            Else
                m_Flow &= "e"
            End If

        Catch ex As Exception
            m_LastError &= "; Dir1Sub2:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Records the three Directory1 levels in the trace as "[folder|sub1|sub2]".
    ''' </summary>
    Private Sub cboDir1Sub2_Leave(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir1Sub2.Leave
        Me.m_Flow &= ";[" & Me.cboDir1Folder.Text & "|" & Me.cboDir1Sub1.Text _
        & "|" & Me.cboDir1Sub2.Text & "]"
    End Sub

    Private Sub cboDir1Sub2_TextChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir1Sub2.TextChanged
        Try
            FillPath()
            Me.m_Flow &= ";2"
        Catch ex As Exception
            m_LastError &= "; Dir1Sub2:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Any text change of the Directory2 folder rebuilds the path; clearing the sub levels is left
    ''' to SelectedIndexChanged.
    ''' </summary>
    Private Sub cboDir2Folder_TextChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir2Folder.TextChanged
        Try
            FillPath()
        Catch ex As Exception
            m_LastError &= "; cboDir2Folder:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Same as cboDir1Sub1_Enter but for the Directory2 root, without trace markers. The list is
    ''' refilled on every entry and left alone while no folder is chosen.
    ''' </summary>
    Private Sub cboDir2Sub1_Enter(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir2Sub1.Enter
        Dim CorrFolder As String
        Dim CBoDir2Sub1_local As ComboBox
        Dim Subdirectories() As String
        Dim SubdirectoryName As String

        Try
            CorrFolder = Me.cboDir2Folder.Text
            If CorrFolder = "" Then Exit Sub
            CBoDir2Sub1_local = Me.cboDir2Sub1

            'Load all dirs immediatelly beneath RootCorr combo1
            CBoDir2Sub1_local.Items.Clear()

            Dim Root = M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderCorrRoot), True, "\") & CorrFolder
            If System.IO.Directory.Exists(Root) Then
                'Load directories available:
                Subdirectories = System.IO.Directory.GetDirectories(Root) 'Obtain all folders directly beneath the root
                For Each Folder As String In Subdirectories
                    SubdirectoryName = Folder.Substring(Folder.LastIndexOf("\") + 1) 'Subdirectory name only
                    CBoDir2Sub1_local.Items.Add(SubdirectoryName) 'Populate combo
                Next
                m_SubdirIndex = SuggestedSubdir(Me.cboDir2Sub1)
                If m_SubdirIndex >= 0 Then CBoDir2Sub1_local.SelectedIndex = m_SubdirIndex
            End If
            CBoDir2Sub1_local = Nothing
        Catch ex As Exception
            m_LastError &= "; Dir2Sub1:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' As for Directory1, Sub2 is filled only while empty and while Sub1 has text, keeping lists
    ''' already loaded and text typed by hand.
    ''' </summary>
    Private Sub cboDir2Sub2_Enter(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir2Sub2.Enter
        Dim RootDirName As String
        Dim CBoDir2Sub2_local As ComboBox
        Dim Subdirectories() As String
        Dim SubdirectoryName As String

        Try
            If Me.cboDir2Sub2.Items.Count = 0 AndAlso Me.cboDir2Sub1.Text <> "" Then
                RootDirName = M2FLib.GoodPath(M2FLib.GoodPath(M2FLib.ResolvePath(m_FolderCorrRoot), True, "\") & Me.cboDir2Folder.Text, True, "\") & Me.cboDir2Sub1.Text
                CBoDir2Sub2_local = Me.cboDir2Sub2
                If System.IO.Directory.Exists(RootDirName) Then
                    'Load directories available:
                    Subdirectories = System.IO.Directory.GetDirectories(RootDirName) 'Obtain all folders directly beneath the root
                    For Each Folder As String In Subdirectories
                        SubdirectoryName = Folder.Substring(Folder.LastIndexOf("\") + 1) 'Subdirectory name only
                        CBoDir2Sub2_local.Items.Add(SubdirectoryName) 'Populate combo
                    Next
                    m_SubdirIndex = SuggestedSubdir(Me.cboDir2Sub2)
                    If m_SubdirIndex >= 0 Then CBoDir2Sub2_local.SelectedIndex = m_SubdirIndex
                    CBoDir2Sub2_local = Nothing
                End If
            End If
        Catch ex As Exception
            m_LastError &= "; Dir1Sub2:" & ex.Message
        End Try
    End Sub

    Private Sub cboDir2Sub2_TextChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboDir2Sub2.TextChanged
        Try
            FillPath()
        Catch ex As Exception
            m_LastError &= "; Dir2Sub2:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Both sub levels are emptied in separate Try blocks, so a failure in one still clears the
    ''' other; then the favorites path is rebuilt with a reread.
    ''' </summary>
    Private Sub cboFavsFolder_SelectedIndexChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboFavsFolder.SelectedIndexChanged

        'Since Sub- foders are non-standard here,
        'vanishing after closing, and this is not considered a problem

        Try
            Me.cboFavsSub1.IntegralHeight = False
            Me.cboFavsSub1.Items.Clear()
            Me.cboFavsSub1.Text = ""
            Me.cboFavsSub1.IntegralHeight = True
        Catch ex As Exception

        End Try

        Try
            Me.cboFavsSub2.IntegralHeight = False
            Me.cboFavsSub2.Items.Clear()
            Me.cboFavsSub2.Text = ""
            Me.cboFavsSub2.IntegralHeight = True
        Catch ex As Exception

        End Try

        FillPath(True)


    End Sub

    ''' <summary>
    ''' Loads the shortcuts below the chosen favorite with M2FLib.GetShortcuts, but only while Sub1
    ''' is still empty and a favorite is chosen; otherwise existing items or typed text stay. With
    ''' at most one favorite in the list, the Sub1 text is cleared instead.
    ''' </summary>
    Private Sub cboFavsSub1_Enter(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboFavsSub1.Enter

        Try
            If Me.cboFavsFolder.Items.Count <= 1 Then
                Me.cboFavsSub1.Text = ""
            Else
                If Me.cboFavsSub1.Items.Count = 0 Then
                    If Me.cboFavsFolder.Text = "" Then
                        'Allow manual editing
                    Else
                        If Me.cboFavsFolder.Text = "" Then
                            Me.cboFavsSub1.Items.Clear()
                        Else
                            Dim x As List(Of String) = M2FLib.GetShortcuts(M2FLib.ResolvePath(m_FolderFavs), Me.cboFavsFolder.Text, False, "")
                            Me.cboFavsSub1.Items.Clear()
                            If x IsNot Nothing Then
                                Dim k As ComboBox = Me.cboFavsSub1
                                For counter As Integer = 0 To x.Count - 1
                                    k.Items.Add(x(counter))
                                Next
                                ' The suggested subfolder is preselected when it is among the
                                ' shortcuts.
                                m_SubdirIndex = SuggestedSubdir(Me.cboFavsSub1)
                                If m_SubdirIndex >= 0 Then
                                    k.SelectedIndex = m_SubdirIndex
                                End If
                                k = Nothing
                            End If
                        End If
                    End If
                Else
                    'Allow manual editing
                End If
            End If
        Catch ex As Exception
            m_LastError &= "; FavsSub1:" & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Reloads Sub2 on every entry with the shortcuts one level below Sub1. Without Sub1 items or
    ''' Sub1 text, Sub2's text is cleared instead.
    ''' </summary>
    Private Sub cboFavsSub2_Enter(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboFavsSub2.Enter
        Dim x As List(Of String)
        Dim k As ComboBox

        'This code  is almost identical to GetList
        'Being at sub it has one more RootPath level
        Try
            If Me.cboFavsSub1.Items.Count = 0 Then
                Me.cboFavsSub2.Text = ""
            Else
                If Me.cboFavsSub1.Text = "" Then
                    Me.cboFavsSub2.Text = ""
                Else
                    x = M2FLib.GetShortcuts(M2FLib.ResolvePath(m_FolderFavs), Me.cboFavsFolder.Text, False, Me.cboFavsSub1.Text)
                    Me.cboFavsSub2.Items.Clear()
                    If x IsNot Nothing Then
                        k = Me.cboFavsSub2
                        For counter As Integer = 0 To x.Count - 1
                            k.Items.Add(x(counter))
                        Next
                        m_SubdirIndex = SuggestedSubdir(Me.cboFavsSub2)
                        If m_SubdirIndex >= 0 Then
                            k.SelectedIndex = m_SubdirIndex
                        End If
                        k = Nothing
                    End If

                End If
            End If

        Catch ex As Exception
            m_LastError &= "; FavsSub2:" & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' A Sub2 change rebuilds the path without rereading the favorites.
    ''' </summary>
    Private Sub cbofavsSub2_TextChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cboFavsSub2.TextChanged
        Try
            FillPath()
        Catch ex As Exception
            m_LastError &= "; favsSub2:" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' The button is tied to the box only when attachment folders are in use; otherwise it is left
    ''' alone.
    ''' </summary>
    Private Sub chkSaveAtt_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkSaveAtt.CheckedChanged
        If m_AttachmentFolders Then
            btnSaveAttDir.Enabled = chkSaveAtt.Checked
        End If
    End Sub

    Private Sub chkSaveAttParent_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkSaveAttParent.CheckedChanged
        If m_AttachmentFolders Then
            btnSaveAttDirParent.Enabled = chkSaveAttParent.Checked
        End If
    End Sub

    ''' <summary>
    ''' Keeps both attachment folders equal to the typed save folder. When a subfolder suggestion is
    ''' configured and exists below that folder, the text is replaced with the subfolder.
    ''' </summary>
    Private Sub cboSaveIn_TextChanged(ByVal sender As Object, e As EventArgs) Handles cboSaveIn.TextChanged
        Try
            ' This is the TextChanged raised by the suggestion itself: the flag is cleared and
            ' nothing else happens, so the attachment folders keep the folder from before the
            ' suggestion.
            If m_SkipSuggested Then
                m_SkipSuggested = False
                Exit Sub
            End If
            m_SaveAttPath = Me.cboSaveIn.Text
            m_SaveAttPathParent = Me.cboSaveIn.Text
            ' The tooltips follow only while no attachment folder was picked explicitly.
            If m_SaveAttPathDef = "" Then InteractorTooltips.SetToolTip(btnSaveAttDir, m_AttachmentsWillBeSavedIn & m_SaveAttPath)
            If m_SaveAttPathParentDef = "" Then InteractorTooltips.SetToolTip(btnSaveAttDirParent, m_AttachmentsWillBeSavedIn & m_SaveAttPathParent)
            If m_SubdirSuggestion <> "" Then
                ' The text "D:\Files\" and the suggestion "Mail" give the candidate
                ' "D:\Files\Mail", passed through GoodPath; when that folder exists it becomes the
                ' text.
                m_SuggestedPath = M2FLib.GoodPath(m_SaveAttPath & m_SubdirSuggestion, True, "\")
                If System.IO.Directory.Exists(m_SuggestedPath) Then
                    m_SkipSuggested = True
                    Me.cboSaveIn.Text = m_SuggestedPath
                End If
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "cboSaveIn_TextChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Widens the drop-down list so the longest MRU entry fits, without passing the right screen
    ''' edge and never narrower than the current width.
    ''' </summary>
    Private Sub cboSaveIn_DropDown(sender As Object, e As EventArgs) Handles cboSaveIn.DropDown
        Dim UsedWidth As Integer = 0
        Dim UsedWidth_tmp As Integer = 0
        Dim ComboWidthDefault As Integer
        Dim DropDownWidthMax As Integer
        Dim cbo As ComboBox

        Try
            cbo = Me.cboSaveIn
            ' The room available is the screen width minus the form and combo offsets and one
            ' scroll bar, for example 1920 - 100 - 12 - 17 = 1791.
            DropDownWidthMax = My.Computer.Screen.Bounds.Width
            ComboWidthDefault = cbo.DropDownWidth
            DropDownWidthMax -= Me.Location.X
            DropDownWidthMax -= cbo.Location.X
            DropDownWidthMax -= SystemInformation.VerticalScrollBarWidth
            For counter As Integer = 0 To cbo.Items.Count - 1
                ' Each item's width is measured from m_MRUList at the same index, plus one scroll
                ' bar width.
                UsedWidth_tmp = TextRenderer.MeasureText(m_MRUList(counter), cbo.Font).Width + SystemInformation.VerticalScrollBarWidth
                If UsedWidth_tmp > UsedWidth Then
                    UsedWidth = UsedWidth_tmp
                End If
            Next counter

            ' A longest entry of 600 pixels gives 617, which is kept; a width above the room
            ' available is cut down to it.
            If UsedWidth > DropDownWidthMax Then UsedWidth = DropDownWidthMax
            Try
                If UsedWidth < 0 Then UsedWidth = -UsedWidth
                ' ComboWidthDefault is the current DropDownWidth, which earlier drop-downs may
                ' already have widened, so the list never gets narrower here.
                If UsedWidth > DropDownWidthMax Then UsedWidth = ComboWidthDefault
                If UsedWidth < ComboWidthDefault Then UsedWidth = ComboWidthDefault
                cbo.DropDownWidth = UsedWidth

            Catch ex As Exception
                PublicValues.LogError("Error assigning FolderChooser Combo.DropDownWidth: " & ex.Message, "MRUFolderList")
            End Try
            cbo = Nothing
        Catch ex As Exception
            m_LastError = "Combo DropDown: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Closes the shortcut dialog and releases M2FLib's shell object. Every error is swallowed, so
    ''' nothing here can stop the form from closing.
    ''' </summary>
    Private Sub Interactor_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            Try
                If m_fsc IsNot Nothing Then
                    m_fsc.Close()
                    m_fsc = Nothing
                End If

            Catch ex As Exception

            End Try

            M2FLib.Dispose_oShell()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the part after the last backslash: "D:\Files\Harbour" gives "Harbour" and
    ''' "D:\Files\" gives "". Text without a backslash is returned whole.
    ''' </summary>
    Private Function GetSubdir(ByVal FullPath As String) As String
        'Determines actual Directory name from full path FullPath:
        Dim Path As String
        Dim Path2 As String

        Try
            Path = FullPath
            Path2 = ""
            If FullPath.Contains("\") Then
                Path2 = FullPath.Substring(0, FullPath.LastIndexOf("\"))
                If Path2.Length < FullPath.Length Then
                    Path = FullPath.Substring(Path2.Length + 1)
                Else
                    Path = ""
                End If
            Else
                Path = FullPath
            End If
            Return Path
        Catch ex As Exception
            m_LastError &= "; GetSubdir: " & ex.Message
            Return FullPath
        End Try
    End Function

    ''' <summary>
    ''' Replaces drive-/server-root with valid characters:
    ''' </summary>
    ''' <param name="FullPathname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FixPathname(ByVal FullPathname As String) As String
        Dim Pathname As String = FullPathname
        Dim c As Char = Path.DirectorySeparatorChar
        Dim FirstPart As String = ""

        ' Text without a separator, such as an https link written with forward slashes, is
        ' returned unchanged.
        If Not FullPathname.Contains(c) Then Return FullPathname
        ' For a path that does not start with two separators, the part before the first separator,
        ' such as "D:", is kept untouched, because ":" is among the invalid file name characters
        ' and would otherwise be removed.
        If Not FullPathname.StartsWith(c & c) Then
            FirstPart = FullPathname.Substring(0, FullPathname.IndexOf(c))
            'Don't forget to check first level of filesystem:
            Pathname = FullPathname.Substring(FullPathname.IndexOf(c))
        End If

        ' The invalid file name characters include the separator itself, so it is skipped below to
        ' keep the folder structure.
        Dim InvalidData As String = New String(Path.GetInvalidPathChars) & New String(Path.GetInvalidFileNameChars)
        For Each c2 In InvalidData
            If c2 = c Then Continue For
            If Pathname.Contains(c2) Then
                Pathname = Pathname.Replace(c2, "")
            End If
        Next c2
        ' A single space in front of each separator is dropped, so "D:\Pro*jects \Harbour" becomes
        ' "D:\Projects\Harbour".
        Pathname = Pathname.Replace(" \", "\")
        Return FirstPart & Pathname

    End Function

    Private Sub clsInteractor_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' Activated fires on every activation; the flag limits this write to the first one after
        ' ResetTheScreen.
        If m_SetInitialPath Then
            PublicValues.LogMessage("clsInteractor_Activated (setting initial path)", CLogger.LogCommandType.StandardLog_Command)
            Me.cboSaveIn.Text = m_SavePath
            Me.m_SetInitialPath = False
            PublicValues.LogValue(" Me.cboSaveIn.Text", Me.cboSaveIn.Text)
        End If
    End Sub

    Private Sub clsInteractor_Load(sender As Object, e As EventArgs) Handles Me.Load

        PublicValues.LogMessage("clsInteractor_Load", CLogger.LogCommandType.StandardLog_Command)
        PublicValues.LogValue(" Me.cboSaveIn.Text", Me.cboSaveIn.Text)

    End Sub

    ''' <summary>
    ''' Opens the shortcut dialog for the current path and applies its additions and deletions to
    ''' cboFavsFolder, so the favorites list matches without a reload.
    ''' </summary>
    Private Sub btnShortcut_Click(sender As Object, e As EventArgs) Handles btnShortcut.Click
        Try
            Dim FolderText As String = cboSaveIn.Text
            Dim Slash As String = M2FLib.GetSlashChar(FolderText)

            ' The same cleaning and 195-character limit as in btnSave_Click apply before a
            ' shortcut is proposed.
            FolderText = FixPathname(FolderText)
            If M2FLib.GoodPath(FolderText, True, "\").Length > 195 Then
                MsgBox(m_ErrorMsgPathTooLong, MsgBoxStyle.Critical, "MailToFile")
                Me.cboSaveIn.Focus()
                Exit Sub
            End If
            Dim FullPath As String = M2FLib.GoodPath(FolderText, False, "\")
            Dim Index As Integer = FullPath.LastIndexOf(Slash)
            ' The proposed shortcut name is the last folder of the path, "Harbour" for
            ' "D:\Files\Harbour". When there is no slash, LastIndexOf gives -1 and Substring(0)
            ' returns the whole path.
            Dim ShortcutProposal As String = IIf(Index = 0, FullPath, FullPath.Substring(Index + 1))
            Dim MyForm As frmShortcuts

            ' The dialog is created once and reused; its change flag and lists are reset before
            ' each showing.
            If m_fsc Is Nothing Then
                m_fsc = New frmShortcuts()
            End If

            MyForm = m_fsc

            With MyForm
                .Changed = False
                .DeletedShortcuts.Clear()
                .AddedShortcuts.Clear()
                .scCaption = m_ShortcutCaption
                .scFolderCaption = LanReg.LAN.ResString(252, ILang.ResStringType.RSCaptions, Nothing)
                .scAddCaption = LanReg.LAN.ResString(54, ILang.ResStringType.RSMsgBoxes, Nothing)
                .scGroupboxCaption = LanReg.LAN.ResString(253, ILang.ResStringType.RSCaptions, Nothing)
                .scDeleteCaption = LanReg.LAN.ResString(52, ILang.ResStringType.RSMsgBoxes, Nothing)
                .scCloseCaption = Strings.Left(LanReg.LAN.ResString(69, ILang.ResStringType.RSCaptions, Nothing), 1) & Mid(LanReg.LAN.ResString(69, ILang.ResStringType.RSCaptions, Nothing), 2).ToLower
                .scPrompt = m_ShortcutPrompt
                .scDeleteQuestion = m_ShortcutDelete

                .scInitialText = ShortcutProposal
                .scFolderFavs = M2FLib.ResolvePath(m_FolderFavs)
                .scFullPath = FullPath
                .ShowDialog(Me)
                ' Changed is only True when the dialog added or deleted shortcuts.
                If .Changed Then
                    If .DeletedShortcuts.Count > 0 Then
                        Dim SelectedItem As String = CStr(cboFavsFolder.SelectedItem)
                        Dim DeleteItems As List(Of String) = .DeletedShortcuts
                        Dim OldSaveIn As String = cboSaveIn.Text
                        Dim ActiveSelection As String = SelectedItem
                        Dim Index2 As Integer
                        For Index = 0 To DeleteItems.Count - 1
                            ' Deleting the favorite currently selected clears the selection. For
                            ' each deleted name, the last matching item in the list is removed.
                            If DeleteItems(Index) = SelectedItem Then ActiveSelection = ""
                            For Index2 = cboFavsFolder.Items.Count - 1 To 0 Step -1
                                If cboFavsFolder.Items(Index2) = DeleteItems(Index) Then
                                    cboFavsFolder.Items.RemoveAt(Index2)
                                    Exit For
                                End If
                            Next
                        Next
                        ' When the selected favorite was deleted, cboSaveIn gets back the text it
                        ' had before the removals.
                        cboFavsFolder.SelectedItem = ActiveSelection
                        If ActiveSelection = "" Then cboSaveIn.Text = OldSaveIn
                    End If

                    ' New shortcuts are appended to the end of the list without sorting.
                    If .AddedShortcuts.Count > 0 Then
                        For index = 0 To .AddedShortcuts.Count - 1
                            cboFavsFolder.Items.Add(.AddedShortcuts(index))
                        Next
                    End If
                End If
            End With


        Catch ex As Exception
            PublicValues.LogError(ex.Message, "btnShortcut_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the remove-attachment and rename controls, moves the print checkboxes into their place
    ''' and pulls the buttons up. m_IxtetroRemoved makes the shift happen once even though every
    ''' layout setter calls this. With designer values m_IxtetroDifference = 229 - 178 = 51 and
    ''' m_ExtraMargin = CInt(23 / 4) = 6, so Save moves to 229 - 51 + 6 = 184.
    ''' </summary>
    Private Sub RemoveIxtetroFromScreen()
        'This function avoids additional changes beyond patch to be created.
        'If they are of significant form this Sub and the below new-variables
        'should be incorporated in the routine InitializeComponents()
        Try
            If Not m_IxtetroRemoved Then

                m_IxtetroDifference = Me.btnSave.Location.Y - Me.chkName.Location.Y
                m_ExtraMargin = CInt((Me.chkSaveAtt.Location.Y - Me.chkSaveInOL.Location.Y) / 4)
                ' The print boxes take the places of the hidden remove-attachment boxes.
                Me.chkPrintMail.Location = Me.chkRemoveAtts.Location
                Me.chkPrintMailParent.Location = Me.chkRemoveAttsParent.Location
                Me.chkRemoveAtts.Visible = False
                Me.chkName.Visible = False
                Me.txtName.Visible = False
                Me.btnSave.Location = New Point(Me.btnSave.Location.X, Me.btnSave.Location.Y - m_IxtetroDifference + m_ExtraMargin)
                Me.btnDontSave.Location = New Point(Me.btnDontSave.Location.X, Me.btnSave.Location.Y)
                Me.btnCancel.Location = New Point(Me.btnCancel.Location.X, Me.btnSave.Location.Y)
                Me.grpSave.Height = Me.grpSave.Height - m_IxtetroDifference
                ' InteropForms.frmInteractor is shrunk here as well, while the layout setters
                ' compute Me.Height from m_InitialScreenHeight.
                With InteropForms.frmInteractor
                    .Height = .Height - m_IxtetroDifference
                End With
                m_IxtetroRemoved = True
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RemoveIxtetroFromScreen")
        End Try

    End Sub

    ''' <summary>
    ''' True when a space-separated subject word with at least pTitleMinLength characters equals the
    ''' folder name, ignoring case. With a minimum of 4, "Re Harbour plan" and "harbour" give True,
    ''' and "Re" never matches.
    ''' </summary>
    Private Function MyContains(ByVal sSubject As String, ByVal sDirname As String) As Boolean
        Dim SubjectArray() As String
        Dim Counter As Integer

        Try
            SubjectArray = sSubject.Split(" ")
            For Counter = 0 To SubjectArray.Count - 1
                If SubjectArray(Counter).Length >= PublicValues.pTitleMinLength Then
                    Dim i As Integer = StrComp(SubjectArray(Counter), sDirname, CompareMethod.Text)
                    If i = 0 Then
                        Return True
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "MyContains")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Drops every space-separated word equal to the folder name, ignoring case, and rejoins the
    ''' rest with single spaces; "Re Harbour plan harbour" without "Harbour" gives "Re plan". The
    ''' parameters are Object, so Split is resolved at run time, and on error the subject comes back
    ''' unchanged.
    ''' </summary>
    Private Function RemoveFromSubject(ByVal sSubject As Object, ByVal sDirName As Object) As String
        Dim SubjectArray() As String
        Dim Counter As Integer
        Dim sNewSubject As String

        Try

            SubjectArray = sSubject.Split(" ")
            sNewSubject = ""
            For Counter = 0 To SubjectArray.Count - 1
                If StrComp(SubjectArray(Counter), sDirName, CompareMethod.Text) = 0 Then
                Else
                    sNewSubject &= SubjectArray(Counter) & " "
                End If
            Next
            sNewSubject = sNewSubject.Replace("  ", " ")
            sNewSubject = sNewSubject.Trim
            Return sNewSubject

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RemoveFromSubject")
            Return sSubject
        End Try
    End Function

    ''' <summary>
    ''' Index of the first item equal to m_SubdirSuggestion, ignoring case, or -1 when there is none
    ''' or no suggestion is configured.
    ''' </summary>
    Private Function SuggestedSubdir(ByVal cbo As ComboBox) As Integer
        Try
            If m_SubdirSuggestion = "" Then Return -1
            For i As Integer = 0 To cbo.Items.Count - 1
                If StrComp(cbo.Items.Item(i).ToString, m_SubdirSuggestion, CompareMethod.Text) = 0 Then
                    Return i
                End If
            Next
            Return -1
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "SuggestedSubdir")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Without a chosen favorite, the Sub1 list is emptied before it opens.
    ''' </summary>
    Private Sub cboFavsSub1_DropDown(sender As Object, e As EventArgs) Handles cboFavsSub1.DropDown
        If Me.cboFavsFolder.Text = "" Then
            Me.cboFavsSub1.Items.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Doubles each &amp; so a label shows it literally instead of treating it as a mnemonic; "A
    ''' &amp; B" becomes "A &amp;&amp; B". Text that already contains "&amp;&amp;" is returned as
    ''' is, so "A &amp;&amp; B &amp; C" stays unchanged.
    ''' </summary>
    Private Function CheckPathName(ByVal PathName As String) As String
        Try
            If PathName.Contains("&&") Then Return PathName
            If Not PathName.Contains("&") Then Return PathName
            Return PathName.Replace("&", "&&")
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CheckPathName")
            Return PathName
        End Try

    End Function

    ''' <summary>
    ''' Swaps the arguments of String.CompareTo, so List.Sort with it orders strings from last to
    ''' first: "a", "c", "b" become "c", "b", "a".
    ''' </summary>
    Private Class ListComparer
        Implements IComparer(Of String)

        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
            Return y.CompareTo(x)

        End Function
    End Class

End Class
