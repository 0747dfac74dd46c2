' Supplies the Outlook ribbon for the add-in and answers every callback that the ribbon XML names.
' GetCustomUI picks an embedded XML resource by window type, and GetResourceText reads it from the
' assembly manifest. Once that XML is loaded, Outlook calls Ribbon_Load, and then the R_* getters
' for each control's image, label, tips, visibility and enabled state. R_Action routes clicks by
' control Id. Explorer commands go to the entry in GetOLActiveIExplorers at the index returned by
' GetActiveExplorer. The inspector button goes to the tracked inspector whose caption and window
' handle match the active one.
Option Explicit On
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' Office resolves ribbon callbacks by name through COM, so the class must be COM-visible and each
''' callback name must match the one in the XML.
''' </summary>
<ComVisible(True)>
Public Class RibbonM2F
    Implements IRibbonExtensibility

    ''' <summary>
    ''' COM activation needs a public parameterless constructor, so this stays even though it is
    ''' empty.
    ''' </summary>
    Public Sub New()
    End Sub

    Dim ribbon As IRibbonUI

#Region "IRibbonExtensibility Members"

    ''' <summary>
    ''' Outlook calls this once per window type. Only the explorer and the mail read inspector get
    ''' markup. Any other ribbonID returns an empty string, and that window shows no custom
    ''' controls. If the named resource is missing, GetResourceText returns Nothing, which is passed
    ''' straight through.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI

        Dim ribbonXML As String = ""

        Select Case ribbonID
            Case "Microsoft.Outlook.Explorer"
                ribbonXML = GetResourceText("AlriTo.RibbonM2FExpl.xml")
            Case "Microsoft.Outlook.Mail.Read"
                ribbonXML = GetResourceText("AlriTo.RibbonM2FInsp.xml")
        End Select

        Return ribbonXML

    End Function

#End Region

#Region "Ribbon Callbacks"

    ''' <summary>
    ''' Runs when the loaded XML's onLoad names this callback. The IRibbonUI is stored in the field
    ''' and also in pRibbon, so both references point to the same ribbon object.
    ''' </summary>
    Public Sub Ribbon_Load(ByVal ribbonUI As IRibbonUI)

        Me.ribbon = ribbonUI
        pRibbon = ribbon

    End Sub

    ''' <summary>
    ''' Scans every manifest resource name and compares it ordinal and case-insensitive, so
    ''' "alrito.ribbonm2fexpl.xml" still matches. The first match is read to the end and returned.
    ''' When no name matches, the result is Nothing.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String

        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()

        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then

                Using resourceReader As System.IO.StreamReader = New System.IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))

                    If resourceReader IsNot Nothing Then

                        Return resourceReader.ReadToEnd()

                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Command Actions"
    ''' <summary>
    ''' One handler for every button. Control ids listed with no statement (separators and M2F_More)
    ''' deliberately do nothing. Any exception that escapes the inner inspector block is logged and
    ''' shown to the user as caption resource 206.
    ''' </summary>
    Public Sub R_Action(control As IRibbonControl)
        Try
            Dim expl As Outlook.Inspector = Nothing

            ' A negative index means no active explorer was found. Every explorer command indexes
            ' the explorer list with this value, so those commands must stop here. The inspector
            ' button is exempt because its branch never uses activeID.
            Dim activeID As Integer = Globals.ThisAddIn.GetActiveExplorer()

            If activeID < 0 And Not control.Id = "M2F_M2F_Insp" Then LogMessage("ActiveExplorerID niet gevonden > EXIT", CLogger.LogCommandType.StandardLog_Command) : Exit Sub

            Select Case control.Id


                Case "M2F_M2F_Exp", "M2F_Context", "M2F_ContextMult"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartMailToFile()
                Case "M2F_M2F_Insp"
                    Dim errSTEP As String = "a"
                    Try
                        LogMessage("R_Action>InspectorButton_Click START", CLogger.LogCommandType.StandardLog_Command)

                        expl = AddIn.Application.ActiveInspector()
                        ' The handle of the active inspector window is read once before the loop.
                        ' Every tier below requires a tracked inspector's stored handle to equal
                        ' it, so two windows with the same caption cannot be confused.
                        Dim h As Integer = InteropForms.GetSafeInspectorHandle(expl, False)
                        errSTEP &= "b"
                        ' The tracked-inspector list is fetched again on every access rather than
                        ' cached. Only the first matching entry receives the click, because each
                        ' branch ends with Exit For.
                        For x As Integer = 0 To AddIn.GetOLActiveIInspectors(False).Count - 1
                            errSTEP &= "c"
                            If (Not AddIn.GetOLActiveIInspectors(False)(x) Is Nothing) Then
                                errSTEP &= "d"
                                ' Tries three tests in order: exact caption equality, then Like
                                ' with the active caption as the pattern, then Like with both
                                ' captions wrapped in double quotes. Because Like treats *, ?, #
                                ' and [..] in the active caption as wildcards, an active caption
                                ' "Re: [x]" would match a stored caption "Re: x" in the second
                                ' tier.
                                If AddIn.GetOLActiveIInspectors(False)(x).InspectorObject.Caption = expl.Caption And AddIn.GetOLActiveIInspectors(False)(x).InspectorHandle = h Then
                                    errSTEP &= "e"
                                    AddIn.GetOLActiveIInspectors(False)(x).RibbonButton_Click()
                                    errSTEP &= "f"

                                    Exit For
                                ElseIf AddIn.GetOLActiveIInspectors(False)(x).InspectorObject.Caption Like expl.Caption And AddIn.GetOLActiveIInspectors(False)(x).InspectorHandle = h Then
                                    errSTEP &= "g"
                                    AddIn.GetOLActiveIInspectors(False)(x).RibbonButton_Click()
                                    errSTEP &= "h"

                                    Exit For
                                ElseIf ("""" & AddIn.GetOLActiveIInspectors(False)(x).InspectorObject.Caption & """") Like ("""" & expl.Caption & """") And AddIn.GetOLActiveIInspectors(False)(x).InspectorHandle = h Then
                                    errSTEP &= "i"
                                    AddIn.GetOLActiveIInspectors(False)(x).RibbonButton_Click()
                                    errSTEP &= "j"
                                    Exit For
                                End If
                            End If
                        Next
                        errSTEP &= "k"
                    Catch ex As Exception
                        errSTEP &= "L"
                        LogError(ex.Message, "R_Action > InspectorButton_Click")
                    Finally
                        LogMessage("R_Action>InspectorButton_Click END", CLogger.LogCommandType.StandardLog_Command)
                    End Try
                Case "M2F_Open", "M2F_Open2"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartFileOpen()
                Case "M2F_More"
                Case "M2F_Many"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartManyToFile()
                Case "M2F_Leg"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartLegacy()
                Case "M2F_Sep1"
                Case "M2F_Info"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartInfoMailToFile()
                Case "M2F_Register"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartRegister()
                Case "M2F_Sep2"
                Case "M2F_VCs"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartViewColumnAdd()
                Case "M2F_RemoveEx"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartRemoveEx()
                Case "M2F_Sep3"
                Case "M2F_Options"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartOptions()
                Case "M2F_Sep4"
                Case "M2F_Maint"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartMaintenance()
                Case "M2F_BckRst"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartBackup()
                Case "M2F_Drop"
                    ' Below Outlook major version 15, the user gets common resource string 49
                    ' instead of drag-and-drop. R_Visible already hides this button under the same
                    ' version test.
                    If GetOLVersionShort() < 15 Then
                        MsgBox(LanReg.LAN().ResString(49, ILang.ResStringType.RSCommon, Nothing), MsgBoxStyle.Information, "MailToFile")
                    Else
                        AddIn.GetOLActiveIExplorers(False)(activeID).StartDragDrop()
                    End If
                Case "M2F_AutoArchive"
                    AddIn.GetOLActiveIExplorers(False)(activeID).StartAutoArchive()
            End Select

        Catch ex As Exception
            LogError(ex.Message, "R_Action")
            MsgBox(LanReg.LAN().ResString(206, ILang.ResStringType.RSCaptions, Nothing), MsgBoxStyle.Exclamation, "MailToFile")
        End Try
    End Sub


    ''' <summary>
    ''' Only the main, drag-and-drop and open buttons get an image. Every other id returns Nothing,
    ''' so those controls show no picture. Bitmaps from My.Resources are converted to the COM
    ''' IPictureDisp that the ribbon expects.
    ''' </summary>
    Public Function R_Image(control As IRibbonControl) As stdole.IPictureDisp
        R_Image = Nothing
        Select Case control.Id
            Case "M2F_M2F_Exp", "M2F_M2F_Insp", "M2F_Context", "M2F_ContextMult"
                R_Image = ImageConverter.Convert(My.Resources.MailToFile)
            Case "M2F_Drop"
                R_Image = ImageConverter.Convert(My.Resources.dragdrop)
            Case "M2F_Open", "M2F_Open2"
                R_Image = ImageConverter.Convert(My.Resources.FileOpen)
        End Select
    End Function

    ''' <summary>
    ''' Captions come mostly from the MenuBarMgr button specs, with ids 205 and 104 taken from the
    ''' language caption resources. Drag-and-drop and auto-archive use fixed English text.
    ''' Separators get an empty string. Any exception is logged and the label becomes
    ''' "&lt;unknown&gt;".
    ''' </summary>
    Public Function R_Label(control As IRibbonControl) As String
        Try
            R_Label = ""
            Select Case control.Id
                Case "M2F_M2F_Exp", "M2F_M2F_Insp", "M2F_Context", "M2F_ContextMult"
                    R_Label = MenuBarMgr.MailToFileMainButtonSpecs.Caption
                Case "M2F_Drop"
                    R_Label = "DragAndDrop"
                Case "M2F_Open", "M2F_Open2"
                    R_Label = MenuBarMgr.FileOpenMainButtonSpecs.Caption
                Case "M2F_More"
                    R_Label = LanReg.LAN().ResString(205, ILang.ResStringType.RSCaptions, Nothing)
                Case "M2F_Many"
                    R_Label = MenuBarMgr.VeelToFileButtonSpecs.Caption
                Case "M2F_Leg"
                    R_Label = MenuBarMgr.LegacyButtonSpecs.Caption
                Case "M2F_Sep1"
                Case "M2F_Info"
                    R_Label = MenuBarMgr.HelpInfoMenuButtonSpecs.Caption
                Case "M2F_VCs"
                    R_Label = MenuBarMgr.TableViewMenuButtonSpecs.Caption
                Case "M2F_Sep2"
                Case "M2F_RemoveEx"
                    R_Label = MenuBarMgr.RemoveExclMenuButtonSpecs.Caption
                Case "M2F_Sep3"
                Case "M2F_Register"
                    R_Label = LanReg.LAN().ResString(104, ILang.ResStringType.RSCaptions, Nothing)
                Case "M2F_Options"
                    R_Label = MenuBarMgr.OptionsMenuButtonSpecs.Caption
                Case "M2F_Sep4"
                Case "M2F_Maint"
                    R_Label = MenuBarMgr.MaintenanceMenuButtonSpecs.Caption
                Case "M2F_BckRst"
                    R_Label = MenuBarMgr.BackupMenuButtonSpecs.Caption
                Case "M2F_AutoArchive"
                    R_Label = "Auto Archive"

            End Select

        Catch ex As Exception
            LogError(ex.Message, "R_Label")
            R_Label = "<unknown>"
        End Try

    End Function
    ''' <summary>
    ''' Uses the same caption sources as R_Label. Register and AutoArchive have no case here, so
    ''' their screen tip is empty. Nothing is caught, so an exception propagates back to Outlook.
    ''' </summary>
    Public Function R_ScreenTip(control As IRibbonControl) As String
        R_ScreenTip = ""
        Select Case control.Id
            Case "M2F_M2F_Exp", "M2F_M2F_Insp", "M2F_Context", "M2F_ContextMult"
                R_ScreenTip = MenuBarMgr.MailToFileMainButtonSpecs.Caption
            Case "M2F_Drop"
                R_ScreenTip = "DragAndDrop"
            Case "M2F_Open", "M2F_Open2"
                R_ScreenTip = MenuBarMgr.FileOpenMainButtonSpecs.Caption
            Case "M2F_More"
                R_ScreenTip = LanReg.LAN().ResString(205, ILang.ResStringType.RSCaptions, Nothing)
            Case "M2F_Many"
                R_ScreenTip = MenuBarMgr.VeelToFileButtonSpecs.Caption
            Case "M2F_Leg"
                R_ScreenTip = MenuBarMgr.LegacyButtonSpecs.Caption
            Case "M2F_Sep1"
            Case "M2F_Info"
                R_ScreenTip = MenuBarMgr.HelpInfoMenuButtonSpecs.Caption
            Case "M2F_VCs"
                R_ScreenTip = MenuBarMgr.TableViewMenuButtonSpecs.Caption
            Case "M2F_Sep2"
            Case "M2F_RemoveEx"
                R_ScreenTip = MenuBarMgr.RemoveExclMenuButtonSpecs.Caption
            Case "M2F_Maint"
                R_ScreenTip = MenuBarMgr.MaintenanceMenuButtonSpecs.Caption
            Case "M2F_BckRst"
                R_ScreenTip = MenuBarMgr.BackupMenuButtonSpecs.Caption
            Case "M2F_Sep3"
            Case "M2F_Options"
                R_ScreenTip = MenuBarMgr.OptionsMenuButtonSpecs.Caption
        End Select

    End Function
    ''' <summary>
    ''' Uses the Tooltip text of the same specs. M2F_More and M2F_Drop instead read caption
    ''' resources 204 and 236. Any id without a case returns an empty string.
    ''' </summary>
    Public Function R_SuperTip(control As IRibbonControl) As String
        R_SuperTip = ""
        Select Case control.Id
            Case "M2F_M2F_Exp", "M2F_M2F_Insp", "M2F_Context", "M2F_ContextMult"
                R_SuperTip = MenuBarMgr.MailToFileMainButtonSpecs.Tooltip
            Case "M2F_Open", "M2F_Open2"
                R_SuperTip = MenuBarMgr.FileOpenMainButtonSpecs.Tooltip
            Case "M2F_More"
                R_SuperTip = LanReg.LAN().ResString(204, ILang.ResStringType.RSCaptions, Nothing)
            Case "M2F_Drop"
                R_SuperTip = LanReg.LAN().ResString(236, ILang.ResStringType.RSCaptions, Nothing)
            Case "M2F_Many"
                R_SuperTip = MenuBarMgr.VeelToFileButtonSpecs.Tooltip
            Case "M2F_Leg"
                R_SuperTip = MenuBarMgr.LegacyButtonSpecs.Tooltip
            Case "M2F_Sep1"
            Case "M2F_Info"
                R_SuperTip = MenuBarMgr.HelpInfoMenuButtonSpecs.Tooltip
            Case "M2F_VCs"
                R_SuperTip = MenuBarMgr.TableViewMenuButtonSpecs.Tooltip
            Case "M2F_Sep2"
            Case "M2F_RemoveEx"
                R_SuperTip = MenuBarMgr.RemoveExclMenuButtonSpecs.Tooltip
            Case "M2F_Maint"
                R_SuperTip = MenuBarMgr.MaintenanceMenuButtonSpecs.Tooltip
            Case "M2F_BckRst"
                R_SuperTip = MenuBarMgr.BackupMenuButtonSpecs.Tooltip
            Case "M2F_Sep3"
            Case "M2F_Options"
                R_SuperTip = MenuBarMgr.OptionsMenuButtonSpecs.Tooltip
        End Select

    End Function

    ''' <summary>
    ''' Visibility rules by id. The open buttons are shown when pSharepoint is False, or always when
    ''' the FileOpen setting reads "true" in any case. M2F_RemoveEx is shown only when pIxtetro is
    ''' True. Unknown ids, and any exception, leave the control visible.
    ''' </summary>
    Public Function R_Visible(control As IRibbonControl) As Boolean
        Try
            Select Case control.Id
                Case "M2F_Open", "M2F_Open2"
                    R_Visible = Not pSharepoint

                    If INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "FileOpen", "").ToLower = "true" Then
                        R_Visible = True
                    End If
                Case "M2F_Drop"
                    If pIxtetro Then
                        R_Visible = False
                    Else
                        ' The DragDrop setting defaults to "True", so a missing entry still shows
                        ' the button, provided the Outlook version is 15 or above.
                        R_Visible = (INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "DragDrop", "True").ToLower = "true") And (GetOLVersionShort() >= 15)
                    End If
                Case "M2F_AutoArchive"
                    ' The AutoArchive setting defaults to "false", and the license check must also
                    ' return exactly 131072. Both conditions are needed for the button to appear.
                    R_Visible = (INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AutoArchive", "false").ToLower = "true") And (M2FLib.MailToFileLicense(False) = 131072)
                Case "M2F_RemoveEx"
                    R_Visible = pIxtetro
                Case Else
                    R_Visible = True
            End Select
        Catch ex As Exception
            LogError(ex.Message, "R_Visible")
            R_Visible = True
        End Try
    End Function

    ''' <summary>
    ''' The Select has empty branches, so every control is enabled. pRibbonload is set to True on
    ''' every call, including when an exception occurs.
    ''' </summary>
    Public Function R_Enable(control As IRibbonControl) As Boolean
        Try
            Select Case control.Id
                Case "M2F_Open", "M2F_Drop", "M2F_More"
                Case Else
            End Select
            pRibbonload = True
            R_Enable = True
        Catch ex As Exception
            LogError(ex.Message, "R_Enable")
            pRibbonload = True
            R_Enable = True
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Derives from AxHost only to reach its protected shared GetIPictureDispFromPicture. AxHost
    ''' has no parameterless constructor, so the constructor passes Nothing as the class id. The
    ''' shared Convert is used without creating an instance.
    ''' </summary>
    Friend Class ImageConverter
        Inherits AxHost

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Shared Shadows Function Convert(ByVal image As System.Drawing.Image) As stdole.IPictureDisp
            Return CType(AxHost.GetIPictureDispFromPicture(image), stdole.IPictureDisp)
        End Function

    End Class
End Class
