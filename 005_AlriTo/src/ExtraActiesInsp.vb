' Holds two classes. IFileOpen either shows a "not yet implemented" notice in the current language
' or launches an external executable, found through a user setting or next to the add-in.
' InspectorWrapper ties one Outlook inspector to an M2F_Mail built from the inspector's current
' item. ExtraActiesInsp_Add fills that item and looks up its parent mail, the toolbar and ribbon
' clicks hand the item to Mail2File, and the inspector's Close event may reset the read state
' before KillIInspObjects releases the COM objects. CV_Item and the parent IDs are the state these
' methods share, so ExtraActiesInsp_Add is expected to run before a click, though a click rebuilds
' CV_Item when it is missing.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class IFileOpen
	Friend Sub ShowMessage()
		Try
			Dim Message As String
			' The language number picks the text: 0 gives Dutch, 2 German and 3 French, and any
			' other value, including 1, falls to English.
			Select Case LanReg.LAN.Language
				Case 0
					Message = "Deze functie is nog niet geïmplementeerd."
				Case 2
					Message = "Diese Funktion ist noch nicht implementiert."
				Case 3
					Message = "Cette fonctionnalité n’est pas encore implémentée."
				Case Else
					Message = "This feature is not yet implemented."
			End Select
			MsgBox(Message, MsgBoxStyle.Information, "MailToFile - FileOpen")
			Exit Sub

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Voert de FileOpen-applicatie uit.
	''' </summary>
	''' <param name="LeftScreenValue">De hele getal van de positie van het huidige scherm ten opzichte van de Outlook-schermen</param>
	''' <returns>True als succesvol, anders False.</returns>
	Friend Function RunFileOpen(ByVal LeftScreenValue As Integer) As Boolean

		Try

			' The executable path comes first from the FileOpenXL user setting; an empty or
			' nonexistent path falls back to the file named by AddIn.FileOpenExe in the add-in's
			' base directory.
			Dim FileOpenPath As String = GetM2FRegINIValue(M2FRegType.MailToFile_USER_SETTINGS, "FileOpenXL", "")

			If Not System.IO.File.Exists(FileOpenPath) Then
				FileOpenPath = System.AppDomain.CurrentDomain.BaseDirectory & AddIn.FileOpenExe()
			End If

			' When neither candidate exists, the user sees the resource message with the last path
			' tried, and the function returns False without launching anything.
			If Not System.IO.File.Exists(FileOpenPath) Then
				MsgBox(LanReg.LAN.ResString(48, ILang.ResStringType.RSConstants) & vbCrLf & vbCrLf & FileOpenPath, MsgBoxStyle.Exclamation, "MailToFile")
				RunFileOpen = False
				Exit Function
			End If

			' LeftScreenValue is passed as the only command-line argument, so a value of 2 yields
			' "<path> 2"; Wait is False, so the call returns as soon as the process has started.
			Call Shell(FileOpenPath & " " & LeftScreenValue.ToString, AppWinStyle.NormalFocus, False, -1)
			Return True
		Catch ex As Exception
			LogError(ex.Message, "RunFileOpen: ")
			Return False
		End Try

	End Function

End Class

Friend Class InspectorWrapper
	Implements System.ICloneable

	''' <summary>
	''' Declared WithEvents so that InspectorObject_Close is wired to this inspector's Close event;
	''' assigning a different inspector moves the handler with it.
	''' </summary>
	Friend WithEvents InspectorObject As Outlook.Inspector

#Region "Declaratie variabelen"
	Friend InspectorHandle As Integer = 0
	''' <summary>
	''' Filled by ExtraActiesInsp_Add, or on demand by a click, and set to Nothing by
	''' KillIInspObjects only when pRunCollect is on.
	''' </summary>
	Friend CV_Item As M2F_Mail
	Friend ParentType As ParentTypes
	''' <summary>
	''' On entry to ExtraActiesInsp_Add, a nonzero IIndex requests a parent lookup; afterwards it
	''' holds the index returned by GetM2FParent, or 0 when the lookup was skipped.
	''' </summary>
	Friend IIndex As Integer
	Friend ParentEntryID As String = ""
	Friend ParentStoreID As String = ""
	Friend ParentIsMsg As Boolean = False
	Private m_ItemEntryID As String = ""
	Private m_IsFax As Boolean = False
	Private m_GetHandle As Boolean = True
	''' <summary>
	''' Set to True in the Finally of ExtraActiesInsp_Add, so it becomes True even when that method
	''' fails.
	''' </summary>
	Public m_RunNewInspFinished As Boolean = False
	Friend NoActiveExplorer As Boolean
	Friend ItemClass As Integer = 0
	Friend SkipParentLookup As Boolean = False

	Private Enum FinalizeOptions
		FinalizeNormal = 0
		FinalizeNot = 1
	End Enum

	Friend Enum ParentTypes
		ParentTypeUnknown
		ParentTypeExplorer
		ParentTypeInspector
	End Enum
#End Region

#Region "Ophalen E-mailitem"

	Friend Function MyIInspItem(ByRef MyInsp As Outlook.Inspector, Optional ByVal Refresh As Boolean = False) As M2F_Mail

		Try
			' Any failure reading CurrentItem or building the wrapper is logged and yields
			' Nothing, so callers must test the result.
			MyIInspItem = Make_M2F_Mail(MyInsp.CurrentItem, Refresh)

		Catch ex As Exception
			LogError(ex.Message, "MyIInspItem")
			MyIInspItem = Nothing
		End Try
	End Function
#End Region

#Region "ExtraActiesInsp"
	''' <summary>
	''' Execute various actions at activation of an inspector, or
	''' when a new inspector has been created
	''' </summary>
	Public Sub ExtraActiesInsp_Add()

		' StepTrace gains one letter per branch taken and is written to the log on exit; a
		' successful run without parent lookup leaves "acdfgijr", and an uppercase Y marks an
		' exception.
		Dim StepTrace As String = "a"

		Try
			LogMethod("ExtraActiesInsp_Add (formerly inspector_activate)", True)

			NoActiveExplorer = (AddIn.Application.ActiveExplorer Is Nothing)
			StepTrace &= "c"
			StepTrace &= "d"
			StepTrace &= "f"
			CV_Item = MyIInspItem(InspectorObject, True)
			StepTrace &= "g"

			System.Windows.Forms.Application.DoEvents()

			If CV_Item Is Nothing Then
				StepTrace &= "h"
				LogError(".CV_Item Is Nothing In NewInspector", "")

			Else
				StepTrace &= "i"
				' An item counts as new only when it is not sent and has no entry ID yet; a sent
				' item, or a stored draft that already has an ID, is not new.
				CV_Item.NewMail = ((Not CV_Item.Sent) And (CV_Item.R_EntryID = ""))
				LogValue("IsMsgFile", CV_Item.IsMsgFile.ToString)
				ItemEntryID = CV_Item.R_EntryID
			End If

			' The parent ID is cleared before any lookup, so a parent found for an earlier item is
			' not reported for this one.
			ParentEntryID = ""

			' The lookup is skipped when no index was given or SkipParentLookup is set, and IIndex
			' is forced to 0 in that case.
			If IIndex = 0 Or SkipParentLookup = True Then
				StepTrace &= "j"
				IIndex = 0
			Else
				StepTrace &= "k"
				' Parent lookup happens only under the Mail2Pro, MailToFileXL, Mail2FileTrial or
				' Mail2FileMSI license; any other license leaves IIndex unchanged and
				' ParentEntryID empty.
				If Not ((MailToFileLicense(False) = eMailToFileLicense.Mail2Pro) Or (MailToFileLicense(False) = eMailToFileLicense.MailToFileXL) Or (MailToFileLicense(False) = eMailToFileLicense.Mail2FileTrial) Or (MailToFileLicense(False) = eMailToFileLicense.Mail2FileMSI)) Then
					StepTrace &= "l"
				Else
					' Get the parent of the current email item.
					StepTrace &= "m"
					If CV_Item Is Nothing Then
						StepTrace &= "n"
					Else
						StepTrace &= "q"
						Dim Parent_Type As ParentTypes = ParentTypes.ParentTypeUnknown
						Dim NewIndex As Integer = -1
						Dim FoundEntryID As String = ""
						Dim FoundStoreID As String = ""
						' GetM2FParent starts from IIndex and hands back the parent type, a new
						' index and the parent's entry and store IDs in the local variables, which
						' are then copied to the fields.
						GetM2FParent(CV_Item, IIndex, Parent_Type, NewIndex, FoundEntryID, FoundStoreID)

						ParentType = Parent_Type
						IIndex = NewIndex
						Me.ParentEntryID = FoundEntryID
						Me.ParentStoreID = FoundStoreID
					End If
				End If
			End If
			StepTrace &= "r"
			If ParentEntryID = "" Then
				LogMessage("This email has NO parent mail (for the time being)", CLogger.LogCommandType.StandardLog_Command)
			Else
				LogMessage("This email DOES have a parent mail", CLogger.LogCommandType.StandardLog_Command)
			End If

		Catch ex As Exception
			StepTrace &= "Y"
			LogError(ex.Message, "")
		Finally
			LogMethod("ExtraActiesInsp_Add (formerly inspector_activate) (" & StepTrace & ")", False)
			m_RunNewInspFinished = True
		End Try
	End Sub
#End Region

#Region "Inspector_Close"
	''' <summary>
	''' Handle Inspector_Close
	''' </summary>
	Private Sub InspectorObject_Close() Handles InspectorObject.Close

		Try
			LogMethod("InspectorObject_Close", True)
			' Without an item, nothing is reset or released here; the Finally still logs the exit.
			If CV_Item Is Nothing Then
				LogValue("Me.CV_Item", "NOTHING, dus exit insp_close event, InspectorHandle" & InspectorHandle)
				Exit Sub
			End If
			LogValue("Me.CV_Item.MySubject", CV_Item.MySubject(False))
			LogValue("InspectorHandle", InspectorHandle.ToString)

			' Outgoing items are never passed to CV_Item_Close, so their read state is left alone.
			If CV_Item.MailStatus(False) <> M2F_Mail.M2F_MailStatus.Outgoing Then
				CV_Item_Close()
			End If

			LogValue("IsFax", IsFax.ToString)
			LogValue("x0799", x0799.ToString)
			' Runs after the read-state handling, which still needs CV_Item, because this call may
			' clear it.
			KillIInspObjects()

		Catch ex As Exception
			LogError(ex.Message, "")
		Finally
			LogMethod("InspectorObject_Close", False)
		End Try
	End Sub
#End Region

#Region "Inspector_MailToFile (click inspector event)"
	''' <summary>
	''' Handle Inspector_MailToFile
	''' </summary>
	Friend Sub InScreenButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
		Dim StepTrace As String = "a"

		Try
			LogMethod("Inspector_MailToFile", True)
			Logger.TimerReset()
			StepTrace &= "b"
			' Each guard exits quietly, but the Finally still logs and resets pMailToFileBusy.
			If pManyToFileRunning Then Exit Sub
			StepTrace &= "c"
			If Not AATimerOff() Then Exit Sub

			StepTrace &= "d"
			If EindDatumBereikt() = True Then Exit Sub

			' When ExtraActiesInsp_Add did not run or failed, the item is rebuilt from the
			' inspector here; if that also yields Nothing, the next line throws and the Catch
			' reports the error.
			If CV_Item Is Nothing Then
				StepTrace &= "e"
				LogMessage("CV_Item is Nothing! Trying to create new CV_Item object", CLogger.LogCommandType.StandardLog_Command)
				CV_Item = MyIInspItem(InspectorObject, True)
			End If
			StepTrace &= "f"
			LogValue("CV_Item.MySubject", CV_Item.MySubject(False))

			LogValue("CV_Item.Sent", CV_Item.Sent.ToString)
			LogValue("GetOLExplorers.Count", AddIn.GetOLExplorers(False).Count.ToString)

			Dim Meta = New mcInterface.FCMeta

			' Three cases: a sent item is filed together with its parent IDs, a contact item is
			' filed through the inspector's selection, and anything else only shows a message.
			If CV_Item.Sent Then
				StepTrace &= "g"
				LogValue("InspectorObject.IsWordMail", InspectorObject.IsWordMail.ToString)

				' pMailToFileBusy is True only while Mail2File runs; the Finally also clears it if
				' Mail2File throws.
				pMailToFileBusy = True
				StepTrace &= "h"
				Meta = Mail2File(InspectorHandle, Nothing, CV_Item, ParentEntryID, ParentStoreID, SendStatus.AlreadySent)
				StepTrace &= "i"
				pMailToFileBusy = False

				'Test for Category on the Save the Item to correct folder (category on email AND folder only)
				If ((Not Meta.FCCommon.SaveMail) And (Not Meta.FCCommon.SaveParent)) Then
					'-----Save the object if there are no categories applied
					CV_Item.Save(False, False)
				End If

				StepTrace &= "j"
			ElseIf (InspectorObject.CurrentItem.Class = Outlook.OlObjectClass.olContact) Then
				StepTrace &= "k"
				' The inspector is held as Object so that Selection is resolved late-bound at run
				' time.
				Dim ContactInspector As Object
				ContactInspector = InspectorObject
				Dim WordSel As Object
				WordSel = ContactInspector.Selection
				Meta = Mail2File(InspectorHandle, WordSel, Nothing, "", "", SendStatus.AlreadySent)
				' The selection that was read before Mail2File is assigned back afterwards.
				ContactInspector.Selection = WordSel
				StepTrace &= "l"
			Else
				StepTrace &= "m"
				MsgBox(LanReg.LAN.ResString(5, ILang.ResStringType.RSMsgBoxes) & vbCrLf &
				LanReg.LAN.ResString(6, ILang.ResStringType.RSMsgBoxes), MsgBoxStyle.Information, "MailToFile")
			End If

		Catch ex As Exception
			LogError(ex.Message, "")
			' The message shows the exception's HResult, while the exception text goes to the log.
			MsgBox(LanReg.LAN.ResString(8, ILang.ResStringType.RSErrors) & vbCr & "Error: " & ex.HResult, MsgBoxStyle.OkOnly, Nothing)
		Finally
			pMailToFileBusy = False
			LogMethod("Inspector_MailToFile (" & StepTrace & ")", False)
		End Try

	End Sub
#End Region

#Region "RibbonButtonClick"
	''' <summary>
	''' Handle Inspector_MailToFile
	''' </summary>
	''' <remarks>
	''' Nieuw om het ribbon-klikken te laten aansluiten bij het commandobar-klikken.
	''' </remarks>
	Friend Sub RibbonButton_Click()
		' Passes Nothing as the button and a literal False for CancelDefault, so any change
		' InScreenButton_Click makes to CancelDefault is discarded.
		InScreenButton_Click(Nothing, False)
	End Sub
#End Region

#Region "CV_Item_Close (Closing existing objects)"
	''' <summary>
	''' Perform any action necessary when closing the item; in this case Unread the item when it has been archived
	''' </summary>
	''' <remarks>
	''' When modifying this procedure, it is important to avoid a situation that the item is 'touched'
	''' but no changes are made; in this case, Outlook will show the 'Do you want to save' at exit.
	''' </remarks>
	Private Sub CV_Item_Close()
		' Nothing happens unless pIxtetro is set, SaveUnread is on and the item has a sender.
		If pIxtetro = False Then Exit Sub
		Try
			Dim SettingName As String = "SaveUnread"
			' SaveUnread is read with False as its fallback, so a missing setting also ends the
			' method.
			If Not M2FRegSetting(SettingName, False) Then Exit Sub
			If CV_Item.MySender(False) = "" Then Exit Sub
			' When HasUserProperty reports the ArchOK property with ">]" or "!", the item is left
			' untouched and only a log line is written.
			If HasUserProperty(CV_Item, UserProp_ArchOK, ">]") Or HasUserProperty(CV_Item, UserProp_ArchOK, "!") Then
				LogMessage("SaveUnread: UserProperty Found and has value", CLogger.LogCommandType.StandardLog_Command)
			Else
				' pSavingUnread stays True while the item is marked unread, saved, marked read and
				' saved again, so any code that reads the flag during these saves sees it set.
				pSavingUnread = True
				LogMessage("SaveUnread: Forcing events", CLogger.LogCommandType.StandardLog_Command)
				LogMessage("SaveUnread: Unread=True", CLogger.LogCommandType.StandardLog_Command)
				' Each UnRead change is saved straight away, and the DoEvents calls let Outlook
				' process the resulting events between and after the two saves.
				CV_Item.OLMail.UnRead = True
				CV_Item.OLMail.Save()
				LogMessage("SaveUnread: Unread=False", CLogger.LogCommandType.StandardLog_Command)
				System.Windows.Forms.Application.DoEvents()
				CV_Item.OLMail.UnRead = False
				CV_Item.OLMail.Save()
				LogMessage("SaveUnread: Saved", CLogger.LogCommandType.StandardLog_Command)
				System.Windows.Forms.Application.DoEvents()
				pSavingUnread = False
			End If
		Catch ex As Exception
			LogError(ex.Message, "CV_Item_Close")
		End Try
	End Sub
#End Region

#Region "GetEntryId"
	''' <summary>
	''' GetEntryId
	''' </summary>
	Friend Property ItemEntryID() As String
		Get
			ItemEntryID = m_ItemEntryID
		End Get
		Set(ByVal value As String)
			m_ItemEntryID = value
		End Set
	End Property
#End Region

#Region "Property IsFax"
	''' <summary>
	''' Get/SetIsFax
	''' </summary>
	Friend Property IsFax() As Boolean
		Get
			IsFax = m_IsFax
		End Get
		Set(ByVal value As Boolean)
			m_IsFax = value
		End Set
	End Property
#End Region

#Region "Clone"
	''' <summary>
	''' MemberwiseClone makes a shallow copy, so the clone shares the same InspectorObject, CV_Item
	''' and other object references; any failure surfaces as NotImplementedException.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Try
			Return MemberwiseClone()
		Catch
			Throw New NotImplementedException
		End Try
	End Function

#End Region

#Region "Kill Inspector Objects"
	''' <summary>
	''' Release the item objects of this inspector
	''' </summary>
	Public Sub KillIInspObjects()

		Dim StepTrace As String = "a"
		Try
			LogMethod("KillIInspObjects", True)
			' COM objects are released and CV_Item is cleared only when pRunCollect is on;
			' otherwise this method changes nothing but the log.
			If Me.CV_Item Is Nothing = False Then
				StepTrace &= "b"
				If pRunCollect Then
					StepTrace &= "c"
					If Me.CV_Item Is Nothing = False Then
						StepTrace &= "d"
						' FinalReleaseComObject drops all runtime-wrapper references at once, so
						' OLMail and oRDOMail must not be used afterwards, including through
						' clones that share this CV_Item.
						If Me.CV_Item.OLMail Is Nothing = False Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Me.CV_Item.OLMail)
						If Me.CV_Item.oRDOMail Is Nothing = False Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Me.CV_Item.oRDOMail)
					End If
					'error accessing CV_Item
					Try
						StepTrace &= "e"
						If CV_Item Is Nothing = False Then
							CV_Item = Nothing
						End If
					Catch ex As Exception
						StepTrace &= "F"
						LogMessage("error accessing CV_Item", CLogger.LogCommandType.StandardLog_Command)
					End Try

				End If
			End If
			'Alleen tijdens ontwikkeling aan/geh
			StepTrace &= "g"
			' Collect, wait for finalizers, then collect again, so that objects freed by
			' finalizers after the first pass are reclaimed by the second.
			If pRunCollect Then
				StepTrace &= "o"
				System.GC.Collect()
				StepTrace &= "p"
				System.GC.WaitForPendingFinalizers()
				StepTrace &= "q"
				System.GC.Collect()
			End If
			StepTrace &= "r"

		Catch ex As Exception
			StepTrace &= "S"
			LogError(ex.Message, "")
		Finally
			LogMethod("KillIInspObjects (" & StepTrace & ")", False)

		End Try
	End Sub
#End Region

End Class
