' Keeps one shared database connection for filing mail and writes mail and reference details into
' a record of the configured table. UpdateDBRecord and UpdateRefRecord first check the module
' status, then call M2FOpenDataBase, which works out the database file, reuses or replaces the
' CM2FDB connection and opens it. The status it returns is stored in m_Status through
' HuidigeStatus. Records are found by the trailing number of a reference string, taken by
' ExtractDBID. Once DBError is stored, both update methods stop at their first check until
' ResetDBStatus clears it.
Imports AlriTo.IPMProcedures
Imports AlriTo.PublicValues
Imports AlriTo.mcInterface
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem


Module DatabaseController
	''' <summary>
	''' The single shared connection. M2FOpenDataBase and CloseDataBase set it to Nothing, and
	''' SetDBPath replaces it, so a reference taken from it can go stale after any of these calls.
	''' </summary>
	Private CM2FDB As CDatabase
	''' <summary>
	''' Read and written only through HuidigeStatus. DBUnknown blocks UpdateRefRecord only when
	''' pFlexCentralDB is True, and it never blocks UpdateDBRecord.
	''' </summary>
	Private m_Status As DBStatus		= DBStatus.DBUnknown
	Private m_FlexErrMsg As Boolean		= False
	''' <summary>
	''' Created on first use by DBE and kept for later calls.
	''' </summary>
	Private m_DBE As DBEngine 		= Nothing

	Private Enum DBStatus
		DBUnknown = 0
		DBOK = 1
		DBError = 2
	End Enum

	''' <summary>
	''' Fills the record whose ID is the trailing number of DBVolgnr with the mail's direction,
	''' addresses, attachments, reference, subject and archive path. It returns the result of
	''' CM2FDB.UpdERecord, or False when the database cannot be opened, the record is missing, the
	''' stored time differs from the mail, or anything throws.
	''' </summary>
	Public Function UpdateDBRecord _
		( _
			DBVolgnr As String, EMail As M2F_Mail, ByRef Meta As mcInterface.FCMeta _
		) As Boolean

		Dim MyRec As Recordset = Nothing
		' Breadcrumb: each step appends a letter, and the Finally block logs the string, so the
		' log shows how far the method got before it returned or threw.
		Dim x As String = "a"

		Try

			Dim theComment As String = ""

			LogMethod( "UpdateDBRecord", True )

			' A DBError left by an earlier call stops the method before any open attempt.
			If( HuidigeStatus() = DBStatus.DBError ) Then
				UpdateDBRecord = False
				Exit Function
			End If

			' The project database is used only when pFlexCentralDB is False and both FlexDB and ProjectDir
			' are set. Otherwise the central one is used.
			If(
				Not pFlexCentralDB _
				And LanReg.REG().FlexDB <> "" _
				And EMail.ProjectDir <> "" _
			  ) Then
				HuidigeStatus( M2FOpenDataBase( EMail, EMail.ProjectDir ) )
			Else
				HuidigeStatus( M2FOpenDataBase( EMail, "" ) )
			End If
			' HuidigeStatus ignores DBUnknown without Reset, so a DBUnknown result from
			' M2FOpenDataBase keeps the previous status. The CM2FDB check catches the case where
			' no connection was made.
			If( HuidigeStatus() = DBStatus.DBError OrElse CM2FDB Is Nothing ) Then
				UpdateDBRecord = False
				Exit Function
			End If

			' For example, "REF-0123" gives "0123", and "A7" gives "7".
			Dim zNr As String = ExtractDBID( DBVolgnr )
			MyRec = CM2FDB.GetERecord( LanReg.REG().DBTable, LanReg.REG().DBIDColumn, zNr )

			LogValue("Database file", CM2FDB.DBPath )

			If( MyRec Is Nothing ) Then
				LogMessage("(MyRec Is Nothing dus nummer " & zNr & " niet gevonden via 'GetERecord')", CLogger.LogCommandType.StandardLog_Command)
				Return False
			End If


			' The recordset is closed here, and the Finally block then finds MyRec Nothing and
			' skips a second Close.
			If( MyRec.RecordCount = 0 ) Then

				MyRec.Close
				MyRec = Nothing

				LogMessage("RECORDCOUNT=0!", CLogger.LogCommandType.StandardLog_Command)
				LogMessage("REG.DBTable='" & LanReg.REG().DBTable & "', REG.DBIDColumn='" & LanReg.REG().DBIDColumn & "', ZoekNummer='" & zNr & "'", CLogger.LogCommandType.StandardLog_Command)

				Return False
			End If

			' Every text value below is cut with Left to the field's Size, so a long address or
			' path is truncated instead of overflowing the column.
			With MyRec
				x += "b"
				.Edit()
				x += "c"

				' An empty DatumDocument is filled from the mail date. The stored time is checked
				' against the mail only when it does not print like Date.MinValue.
				If (.Fields("DatumDocument").Value.ToString() <> "") Then
					x += "d"
					If (.Fields("DatumDocument").Value.ToString() <> Date.MinValue.ToString) Then
						x += "e"
						' Returning here happens before .Update and UpdERecord, so the edit begun
						' above is not saved.
						If (CompareTimes(.Fields("DatumDocument").Value, EMailDate(EMail)) = False) Then
							x += "f"
							LogMessage("Tijden verschillen dus geen Update-DB-Record!", CLogger.LogCommandType.StandardLog_Command)
							Return False
						End If
					End If
				Else
					x += "g"
					.Fields("DatumDocument").Value = EMailDate(EMail)
				End If

				x += "h"
				' Outgoing mail stores "u" with the sender in InternVan_Aan and the To line in
				' Geadresseerde. Incoming mail stores "i" and swaps them, with the To line in
				' InternVan_Aan and the sender in Geadresseerde.
				If (EMail.MailStatus(False) = M2F_Mail.M2F_MailStatus.Outgoing) Then
					x += "i"
					.Fields("PostInUit").Value = "u"
					.Fields("InternVan_Aan").Value = Left(EMailBewerkingen.GetOutmailSender(EMail), .Fields("InternVan_Aan").Size)
					x += "j"

					.Fields("Geadresseerde").Value = Left(EMail.oRDOMail.To, .Fields("Geadresseerde").Size)
					.Fields("emailadres").Value = Left(EMailBewerkingen.OntvangersEMailWeergave(EMail, EMailBewerkingen.EMailWeergave.Adres, False, False, False), .Fields("emailadres").Size)
				Else
					x += "k"
					.Fields("PostInUit").Value = "i"
					.Fields("InternVan_Aan").Value = Left(EMail.oRDOMail.To, .Fields("InternVan_Aan").Size)
					x += "l"
					.Fields("emailadres").Value = Left(EMailBewerkingen.Geadresseerde(EMail, EMailBewerkingen.EMailWeergave.Adres, True, False), .Fields("emailadres").Size)
					.Fields("Geadresseerde").Value = Left(GetSender(EMail), .Fields("Geadresseerde").Size)

				End If

				Dim BijlageNamen As String = ""
				' Attachment names are joined with ";" and the trailing separator is removed, so
				' "a.pdf;b.doc;" becomes "a.pdf;b.doc". With no attachments, Bijlagen keeps its
				' stored value.
				For i As Integer = 0 To EMail.MyAttachments.Count - 1
					x += "m"
					BijlageNamen &= EMail.MyAttachments(i).Filename & ";"
				Next
				If (Len(BijlageNamen) > 1) Then BijlageNamen = Left(BijlageNamen, Len(BijlageNamen) - 1)
				If (Not BijlageNamen Like "") Then
					x += "n"
					.Fields("Bijlagen").Value = Left(BijlageNamen, .Fields("Bijlagen").Size)
				End If

				x += "o"
				Dim CC As String = EMail.MyCC(False)
				LogValue("EMail.CC", CC)
				' "; " is added only when both parts are present: CC "a@x" with BCC "b@y" gives
				' "a@x; b@y", and BCC alone gives "b@y". InternCC is left untouched when both are
				' empty.
				If (CC <> "" And EMail.MyBCC(False) <> "") Then CC &= "; "
				CC &= EMail.MyBCC(False)

				LogValue("EMail.BCC", EMail.MyBCC(False))
				LogValue("CcBcc", CC)

				If (CC <> "") Then
					x += "p"
					.Fields("InternCC").Value = Left(CC, .Fields("InternCC").Size)
					LogValue(".Fields('InternCC').Value", .Fields("InternCC").Value)
				End If

				If (Not EMail.FileRef Like "") Then
					x += "q"
					Dim FR As String = EMail.FileRef
					' The reference token is stripped and the rest trimmed. OnsKenmerk is written
					' only when something other than the token remains.
					FR = FR.Replace(M2FLib.GetRefToken, "").Trim
					If (FR <> "") Then
						x += "r"
						.Fields("OnsKenmerk").Value = Left(FR, .Fields("OnsKenmerk").Size)
					End If
				End If

				' Both branches copy the mail subject, so Betreft is filled only when it is empty
				' and never overwritten.
				If (.Fields("Betreft").Value.ToString() = "") Then
					x += "s"
					.Fields("Betreft").Value = Left(EMail.MySubject(False), .Fields("Betreft").Size)
				ElseIf (.Fields("Betreft").Value Like "") Then
					x += "t"
					.Fields("Betreft").Value = Left(EMail.MySubject(False), .Fields("Betreft").Size)
				End If

				Dim theNewFilePath As String = EMail.FilePath & GetFileName(EMail, "")
				' Archief is rewritten when it is empty or differs from the new path ignoring
				' case, so "C:\A\x.msg" does not replace a stored "c:\a\x.msg".
				If (.Fields("Archief").Value.ToString() = "") Then
					x += "u"
					.Fields("Archief").Value = Left(theNewFilePath, .Fields("Archief").Size)
				ElseIf (StrComp(theNewFilePath, .Fields("Archief").Value, CompareMethod.Text) <> 0) Then
					x += "v"
					.Fields("Archief").Value = Left(theNewFilePath, .Fields("Archief").Size)
				End If


				x += "w"
				.Fields("SoortDocument").Value = "Email"
				x += "x"
				' .Update commits the edit on MyRec before the same recordset is handed to
				' UpdERecord, and the Finally block closes it only afterwards.
				.Update()

				x += "y"

			End With

			UpdateDBRecord = CM2FDB.UpdERecord(LanReg.REG().DBTable, LanReg.REG().DBIDColumn, MyRec)

		Catch ex As Exception
			PublicValues.LogError( ex.Message, "" )

			' pDBErrorShown is set once the message has been shown, so later failures are only logged.
			If (pLegacyRunning = False AndAlso pDBErrorShown = False) Then
				MsgBox(
					LanReg.LAN.ResString((13), ILang.ResStringType.RSErrors, ex.HResult.ToString) & VBLF &
					ex.Message & VBLF & VBLF &
					CM2FDB.DBPath,
					MsgBoxStyle.Exclamation, "MailToFile"
				)
				LogMessage("User message shown", CLogger.LogCommandType.StandardLog_Command)
				pDBErrorShown = True
			End If
			' Storing DBError makes later calls to both update methods return False at their first
			' check until ResetDBStatus runs.
			SetErrorStatus()
			UpdateDBRecord = False
		Finally
			If (MyRec Is Nothing) = False Then
				MyRec.Close
				MyRec = Nothing
			End If
			LogMethod("UpdateDBRecord (" & x & ")", False)
		End Try
	End Function

	''' <summary>
	''' Sets the document date and archive path of the record numbered by UniekeID, using
	''' RealDateTime, which defaults to 1 January 1900. It returns True once the lookup and edit
	''' steps finish, even when the ID check or the time check skips the changes. It returns False
	''' on an empty ID, an error status, a missing record or an exception.
	''' </summary>
	Public Function UpdateRefRecord(UniekeID As String, FullName As String, Optional RealDateTime As Date = #1/1/1900#, Optional ProjectDir As String = "") As Boolean

		Dim x As String = "a"

		Dim MyRec As Recordset = Nothing
		Try
			Dim theStatus As DBStatus = DatabaseController.HuidigeStatus()
			x += "b"

			If(UniekeID = "") Then
				Return False
			End If

			x += "c"

			If (theStatus = DBStatus.DBError) Then
				Return False
			End If

			x += "d"
			' In central mode the method needs a status already set by an earlier open, because
			' the open call below returns DBOK without a mail.
			If (pFlexCentralDB And theStatus = DBStatus.DBUnknown) Then
				Return False
			End If

			x += "e"
			' With pFlexCentralDB True this call passes a Nothing mail and gets DBOK back without any path
			' check.
			theStatus = HuidigeStatus(M2FOpenDataBase( Nothing, ProjectDir.Trim() ))
			x += "f"
			If (theStatus = DBStatus.DBError) Then
				Return False
			End If

			Dim zNr As String = ExtractDBID(UniekeID)

			x += "g"
			MyRec = CM2FDB.GetERecord(LanReg.REG().DBTable, LanReg.REG().DBIDColumn,zNr)

			x += "h"

			If (MyRec Is Nothing) Then
				Return False
			End If

			x += "i"

			' Both sides are compared as integers, so a stored 123 matches the search number
			' "0123". A mismatch is only logged, and the method still returns True.
			If (CType(MyRec.Fields(LanReg.REG().DBIDColumn).Value, Integer) = CType(zNr, Integer)) Then

				With MyRec
					x += "j"
					.Edit()

					' An empty date, or one that prints like Date.MinValue, is filled straight
					' away. Any other date jumps to verbeterstuk and is kept unless its time
					' matches RealDateTime.
					If (.Fields("DatumDocument").Value.ToString() <> "") Then
						If (.Fields("DatumDocument").Value.ToString() <> Date.MinValue.ToString) Then
							GoTo verbeterstuk
						End If
					End If

					x += "k"
					.Fields("DatumDocument").Value = M2FDateFormat( RealDateTime, True )
					x += "l"
					.Fields("Archief").Value = Left(FullName, .Fields("Archief").Size)

					GoTo opslaan

					verbeterstuk:
					x += "1"
					' RealDateTime is formatted as "dd-MM-yyyy HH.mm.ss" for CompareTimes. Only on
					' a match are Archief and DatumDocument rewritten. Otherwise both values are
					' logged and the record is saved unchanged.
					If (CompareTimes(.Fields("DatumDocument").Value.ToString, RealDateTime.ToString("dd-MM-yyyy HH.mm.ss")) = True) Then
						x += "m"
						.Fields("Archief").Value = Left(FullName, .Fields("Archief").Size)
						x += "n"
						.Fields("DatumDocument").Value = M2FDateFormat( RealDateTime, True )
						x += "o"
					Else
						LogMessage("TIJDEN KLOPPEN NIET!", CLogger.LogCommandType.StandardLog_Command)
						x += "p"
						LogValue("theTimeToString(.Fields('DatumDocument').Value)", M2FDateFormat( CDate(.Fields("DatumDocument").Value), True ) )
						x += "q"
						LogValue("theTimeToString(RealDateTime)", M2FDateFormat(RealDateTime, True) )
					End If

					' Both paths end here, so every edit started above is followed by .Update.
					opslaan:
					x += "r"
					.Update()

					x += "s"
					.Close
					MyRec = Nothing
					x += "t"

				End With
			Else
				x += "u"
				LogError( "UpdateRefRecord: POINTER NAAR VERKEERDE RECORD!! Zoeknummer " + zNr + " niet gevonden!", "" )
			End If
			x += "v"
			UpdateRefRecord = True

		Catch ex As Exception
			PublicValues.LogError( ex.Message, "UpdateRefRecord (" & x & ")" )
			UpdateRefRecord = False
		Finally
			If (MyRec Is Nothing) = False Then
				MyRec.Close
				MyRec = Nothing
			End If
		End Try

	End Function

	''' <summary>
	''' Creates a fresh CDatabase for DBPath unless the current one already has that exact,
	''' non-empty path (case-sensitive compare). Both calls in this module pass only the path, so
	''' x0788 is set to False.
	''' </summary>
	Private Sub SetDBPath(DBPath As String, Optional External As Boolean = False)
		Dim x As String = "a"
		Try
			LogMethod("SetDBPath", True)
			If (CM2FDB Is Nothing) = False Then
				x += "b"
				If (StrComp(CM2FDB.DBPath, DBPath) = 0 And StrComp(DBPath, "") <> 0) Then
					Exit Sub
				End If
			End If

			x += "d"
			' Any exception is logged and swallowed, so CM2FDB can be left Nothing.
			' M2FOpenDataBase checks for that right after its calls.
			CM2FDB = Nothing
			x += "e"
			CM2FDB = New CDatabase
			x += "f"
			CM2FDB.DBPath = DBPath
			x += "g"
			CM2FDB.x0788 = External
			x += "h"
		Catch ex As Exception
			PublicValues.LogError(ex.Message, "")
		Finally
			LogMethod("SetDBPath (" & x & ")", False)
		End Try

	End Sub

	Public Sub CloseDataBase()
		'There may be 'old' instances of CM2FDB, so make sure they are Nothing
		On Error Resume Next
		If (CM2FDB Is Nothing) = False Then
			CM2FDB.CloseDB()
			CM2FDB = Nothing
		End If
		LogValue("CM2FDB Is Nothing", CM2FDB Is Nothing)
		Err.Clear()
	End Sub

	''' <summary>
	''' Works out which database file to use, drops the connection if it points elsewhere, creates
	''' one if needed, and opens it. Each stage catches and logs its own exception, so a failure in
	''' one stage passes whatever DBFile it reached on to the next. The result comes from the checks
	''' that follow.
	''' </summary>
	Private Function M2FOpenDataBase(EMail As M2F_Mail, Optional Project As String = "") As DBStatus
		Dim x As String = "a"

		Try
			LogMethod("M2FOpenDataBase", True)
			LogValue("Project", Project)

			Dim DBFile As String = ""

			If (PublicValues.pFlexCentralDB) Then
				Try
					x += "0"
					LogMessage("deel 1", CLogger.LogCommandType.StandardLog_Command)

					' UpdateRefRecord passes a Nothing mail, so central mode returns DBOK here
					' before any connection is made or checked.
					If (EMail Is Nothing) Then
						Return DBStatus.DBOK
					End If

					x += "1"
					DBFile = EMail.CentralDB
					' DBUnknown does not change the stored status, so the caller keeps whatever
					' status came before.
					If(DBFile = "") Then
						LogMessage("pFlexCentralDB = True but DBFile is Nothing! Database file not set. No FlexDB reference added", CLogger.LogCommandType.StandardLog_Command)
						Return DBStatus.DBUnknown
					End If

					' When the file is missing, the drives on its path are checked and FileFound
					' retried. IO.File.Exists then decides again whether the database is really
					' absent.
					If (IO.File.Exists(DBFile) = False) Then
						LogMessage("Database not found, checking drive...", CLogger.LogCommandType.StandardLog_Command)
						Dim Drives As List(Of String) = LocalNetwork.DriveList( DBFile, "", "", "", "" )
						Dim CheckDr As Boolean = LocalNetwork.CheckDrives(Drives)
						If (CheckDr) Then CheckDr = FileFound(DBFile, "")
						LogValue("Database found", CheckDr.ToString)

						If (IO.File.Exists(DBFile) = False) Then
							LogError("Database not found (" & DBFile & ")", "")
							If (x0755) Then
								x += "2"
								x0755 = False
								m_FlexErrMsg = False
							End If

							If (m_FlexErrMsg = False) Then
								x += "a"
								m_FlexErrMsg = True
							End If

							x += "3"
							Return DBStatus.DBError
						End If
					End If
				Catch ex As Exception
					LogError(ex.Message, "deel1")
				Finally
					LogValue("flow1", x)
				End Try
			Else
				Try
					x += "4"
					LogMessage("deel 2", CLogger.LogCommandType.StandardLog_Command)

					' The registry path is the default. A project database replaces it only when
					' RefDirUse is True, FlexDB and Project are set, and the built file exists.
					DBFile = LanReg.REG().DBPath
					LogValue("REG.DBPath", DBFile)
					x += "b"
					If (LanReg.REG().RefDirUse = True) Then
						x += "c"
						If (Not LanReg.REG().RefRootDir Like "") Then
							x += "d"
							If (Not LanReg.REG().FlexDB Like "" AndAlso Not Project Like "") Then
								x += "5"
								' With RefRootDir set, the file is RefRootDir, then Project, then
								' FlexDB. When FlexDB starts with a backslash, the last character
								' of the built path is cut before it is appended.
								DBFile = M2FLib.GoodPath(M2FLib.GoodPath(LanReg.REG().RefRootDir, True, "\") & Project, True, "\")
								If (Left(LanReg.REG().FlexDB, 1) Like "\") Then
									DBFile = Left(DBFile, Len(DBFile) - 1) & LanReg.REG().FlexDB
								Else
									DBFile &= LanReg.REG().FlexDB
								End If
								If (FileFound(DBFile, "") = False) Then
									DBFile = LanReg.REG().DBPath
								End If
							End If
						Else
							x += "e"
							If (Not LanReg.REG().FlexDB Like "") Then
								x += "f"
								If (Not Project Like "") Then
									x += "g"
									' Without RefRootDir, Project is used as the directory itself,
									' with the same backslash handling and the same fallback to
									' DBPath.
									DBFile = M2FLib.GoodPath(Project, True, "\")
									If (Left(LanReg.REG().FlexDB, 1) Like "\") Then
										x += "h"
										DBFile = Left(DBFile, Len(DBFile) - 1) & LanReg.REG().FlexDB
									Else
										x += "i"
										DBFile &= LanReg.REG().FlexDB
									End If
									If (FileFound(DBFile, "") = False) Then
										x += "j"
										DBFile = LanReg.REG().DBPath
									End If
									LogValue("DBFile (0)", DBFile)
								End If
							Else
								x += "k"
							End If
						End If

					End If
				Catch ex As Exception
					LogError(ex.Message, "deel2")
				Finally
					LogValue("flow2", x)
				End Try
			End If
			LogValue("DBFile (1)", DBFile)

			If (CM2FDB Is Nothing = False) Then
				Try
					LogMessage("deel 3", CLogger.LogCommandType.StandardLog_Command)
					x += "5"

					x += "f"
					If (CM2FDB.DBPath <> DBFile) Then
						LogMessage("CM2FDB.DBPath <> DBFile", CLogger.LogCommandType.StandardLog_Command)
						x += "g"
						' CM2FDB is cleared before CloseDB, so even if closing throws, the next
						' stage sees Nothing and builds a new connection for DBFile.
						Dim OudeDB As CDatabase = CM2FDB
						CM2FDB = Nothing
						OudeDB.CloseDB()
					End If
				Catch ex As Exception
					LogError(ex.Message, "deel3")
				Finally
					LogValue("flow3", x)
				End Try
			End If


			If (CM2FDB Is Nothing) Then
				Try
					LogMessage("deel 4", CLogger.LogCommandType.StandardLog_Command)
					x += "5"

					x += "h"
					' A missing file gets one drive check and retry. If it is still missing, it is
					' logged once per session through pDBNotFoundLogged and DBError is returned.
					If (FileFound(DBFile, "") = False) Then
						x += "i"
						LogMessage("CM2FDB Is Nothing AND DBFILE NOT FOUND!", CLogger.LogCommandType.StandardLog_Command)
						Dim Drives As List(Of String) = LocalNetwork.DriveList( DBFile, "", "", "", "" )
						Dim CheckDr As Boolean = LocalNetwork.CheckDrives(Drives)
						If (CheckDr) Then CheckDr = FileFound(DBFile, "")
						If (CheckDr = False) Then
							x += "j"
							' pDBNotFoundLogged limits the "not found" log to the first occurrence.
							If (pDBNotFoundLogged = False) Then
								LogError("Database niet gevonden: '" & DBFile & "'", "")
								pDBNotFoundLogged = True
							End If
							Return DBStatus.DBError
						Else
							x += "k"
							SetDBPath(DBFile)
						End If
					Else
						x += "l"
						SetDBPath(DBFile)
					End If
				Catch ex As Exception
					LogError(ex.Message, "deel4")
				Finally
					LogValue("flow4", x)
				End Try
			End If


			' SetDBPath swallows its own errors, so this catches a connection that was not
			' created.
			If (CM2FDB Is Nothing) Then
				Return DBStatus.DBError
			End If

			x += "m"
			LogValue("DBFile (2)", DBFile)

			' This repeats the existence check for a reused connection, which skipped the checks
			' in the stage above.
			If (FileFound(DBFile, "") = False) Then
				Try
					LogMessage("deel 5", CLogger.LogCommandType.StandardLog_Command)
					x += "6"

					x += "n"
					Dim Drives As List(Of String) = LocalNetwork.DriveList( DBFile, "", "", "", "" )
					Dim CheckDr As Boolean = LocalNetwork.CheckDrives(Drives)
					If (CheckDr) Then CheckDr = FileFound(DBFile, "")
					If (CheckDr = False) Then
						x += "o"
						' Only the flag is set here. The log line is written in the earlier stage.
						If (pDBNotFoundLogged = False) Then
							pDBNotFoundLogged = True
						End If

						Return DBStatus.DBError
					End If
				Catch ex As Exception
					LogError(ex.Message, "deel5")
				Finally
					LogValue("flow5", x)
				End Try
			End If

			' An OpenDB failure is only logged. The IsOpen check below turns it into DBError.
			If (CM2FDB.IsOpen = False) Then
				Try
					LogMessage("deel 6", CLogger.LogCommandType.StandardLog_Command)
					x += "p7"
					CM2FDB.IsOpen = False
					x += "8"

					LogMessage("deel 6a", CLogger.LogCommandType.StandardLog_Command)
					CM2FDB.OpenDB(False)

					x += "9"
					LogMessage("deel 6b", CLogger.LogCommandType.StandardLog_Command)
				Catch ex As Exception
					LogError(ex.Message, "deel6")
				Finally
					LogValue("flow6", x)
				End Try
			End If

			If (CM2FDB.IsOpen = False) Then
				x += "q"
				LogMessage("deel 7: niet open dus dbstatus=error", CLogger.LogCommandType.StandardLog_Command)
				Return DBStatus.DBError
			End If

			x += "r"
			Return DBStatus.DBOK
		Catch ex As Exception
			x += "S"
			PublicValues.LogError(ex.Message, "")
			Return DBStatus.DBError
		Finally
			x += "t"
			LogMethod("M2FOpenDataBase (" & x & ")", False)
		End Try

	End Function

	''' <summary>
	''' With no arguments it only reads m_Status. SetStatus replaces m_Status unless it is
	''' DBUnknown, and Reset forces DBUnknown. So HuidigeStatus(DBUnknown) changes nothing, and only
	''' the Reset form clears a stored status.
	''' </summary>
	Private Function HuidigeStatus(Optional SetStatus As DBStatus=DBStatus.DBUnknown, Optional Reset As Boolean=False) As DBStatus
		Dim x As String = "a"
		Try

			If (Reset) Then
				x &= "b"
				m_Status = DBStatus.DBUnknown
			Else
				x &= "c"
				If (SetStatus <> DBStatus.DBUnknown) Then
					x &= "d"
					m_Status = SetStatus
				End If
			End If

			x &= "e"
			Return m_Status
		Catch ex As Exception
			PublicValues.LogError( ex.Message, "HuidigeStatus (" & x & ")" )
			m_Status = DBStatus.DBUnknown

			Return m_Status
		End Try
	End Function

	Public Sub SetErrorStatus()
		HuidigeStatus( DBStatus.DBError )
	End Sub

	Public Sub ResetDBStatus()
		' Only a non-OK status is cleared, so a working connection keeps DBOK.
		If (HuidigeStatus() <> DBStatus.DBOK) Then
			HuidigeStatus( DBStatus.DBUnknown, True )
		End If
	End Sub

	Public Function IsErrorStatus() As Boolean
		Return HuidigeStatus() = DBStatus.DBError
	End Function

	''' <summary>
	''' Collects the digits at the end of the trimmed reference, scanning back to the first
	''' non-digit, then pads them with MyFormat and "###0". "X-45" gives "45", and a reference with
	''' no trailing digit gives "0", because the last format character is the only "0".
	''' </summary>
	Private Function ExtractDBID(DBRef As String) As String

		Dim myVal As String = ""
		Dim Temp As String = Trim(DBRef)
		For i As Integer = Len(Temp) To 1 Step -1
			Dim c As String = Mid(Temp, i, 1)
			If (Asc(c) >= 48 And Asc(c) <= 57) Then
				myVal = c & myVal
			Else
				Exit For
			End If
		Next
		myVal = MyFormat(myVal, "###0")
		ExtractDBID = myVal
	End Function

	''' <summary>
	''' Compares names ignoring case. An empty FieldName returns False without reading RS.
	''' </summary>
	Private Function FieldExists(FieldName As String, RS As Recordset) As Boolean
		If (FieldName Like "") Then
			FieldExists = False
		Else
			For Each f As Object In RS.Fields
				If (StrComp(FieldName, f.Name, CompareMethod.Text) = 0) Then
					FieldExists = True
					Exit Function
				End If
			Next
			FieldExists = False
		End If
	End Function

	''' <summary>
	''' Pads sData on the left with one "0" for each "0" among the first (format length minus data
	''' length) format characters. Data as long as the format, or longer, is returned unchanged, so
	''' "0123" stays as it is.
	''' </summary>
	Private Function MyFormat(oData As Object, sFormat As String) As String
		Try
			Dim sData As String = oData.ToString
			If (sData.Length >= sFormat.Length) Then Return sData

			Dim f As String = ""
			For i As Integer = 1 To sFormat.Length - sData.Length
				If (sFormat.Substring(i - 1, 1) = "0") Then f &= "0"
			Next
			f &= sData
			Return f
		Catch ex As Exception
			PublicValues.LogError( ex.Message, "MyFormat" )
			Return oData.ToString
		End Try
	End Function

	''' <summary>
	''' Creates the DBEngine once and returns the same one afterwards. If creation throws, m_DBE
	''' stays Nothing, Nothing is returned, and the next call tries again.
	''' </summary>
	Friend Function DBE() As DBEngine
		Try
			If (m_DBE Is Nothing) Then m_DBE = New DBEngine
			Return m_DBE
		Catch ex As Exception
			PublicValues.LogError( ex.Message, "DBE" )
			Return Nothing
		End Try
	End Function


End Module
