Partial Module DatabaseController
	''' <summary>
	''' Gives the mail a new record in the reference database, filled as UpdateDBRecord fills it,
	''' and returns its reference: the record number (at least four digits), after the two-digit
	''' year and a dot when GebruikJaar is set, as DBRefToTPBIm2f splits it. Returns Nothing (and
	''' sets the error status) when the database can't be opened or the record can't be added.
	''' </summary>
	Friend Function AddDBRecord(ByVal EMail As M2F_Mail) As M2F_Mail.TypPostBoekInfo
		Try
			LogMethod("AddDBRecord", True)
			If HuidigeStatus() = DBStatus.DBError Then Return Nothing
			If Not pFlexCentralDB And LanReg.REG().FlexDB <> "" And EMail.ProjectDir <> "" Then
				HuidigeStatus(M2FOpenDataBase(EMail, EMail.ProjectDir))
			Else
				HuidigeStatus(M2FOpenDataBase(EMail, ""))
			End If
			If HuidigeStatus() = DBStatus.DBError Then Return Nothing

			Dim ID As String = CM2FDB.AddERecord(LanReg.REG().DBTable, LanReg.REG().DBIDColumn)
			If ID = "" Then
				SetErrorStatus()
				Return Nothing
			End If
			Dim DBRef As String = MyFormat(ID, "###0")
			If LanReg.REG.GebruikJaar Then DBRef = Format(EMailDate(EMail), "yy") & "." & DBRef
			LogValue("New DBRef", DBRef)

			UpdateDBRecord(DBRef, EMail, Nothing)
			Return Conversions.DBRefToTPBIm2f(DBRef, EMail.MailStatus(False) = M2F_Mail.M2F_MailStatus.Outgoing)
		Catch ex As Exception
			LogError(ex.Message, "AddDBRecord")
			SetErrorStatus()
			Return Nothing
		Finally
			LogMethod("AddDBRecord", False)
		End Try
	End Function
End Module
