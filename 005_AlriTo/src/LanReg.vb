''' <summary>
''' Lazily builds one shared ILang and one shared IReg, and returns the cached object on later calls
''' until DestroyLAN or DestroyREG clears its field, so the next call constructs a new one.
''' Exceptions are caught: the message is kept for LastError, a getter returns Nothing and a destroy
''' routine returns False.
''' </summary>
Module LanReg

	Private m_LastError As String

#Region "Function: Get LAN"
	Private m_LAN As ILang

	''' <summary>
	''' Get the current LAN instance.
	''' </summary>
	''' <returns>The current instance of a LAN object</returns>
	Public Function LAN() As ILang

		Try
			' A cached hit exits before ClearError, so LastError keeps any earlier message.
			If Not m_LAN Is Nothing Then
				LAN = m_LAN
				Exit Function
			End If
			ClearError()
			m_LAN = New ILang
			LAN = m_LAN
		Catch ex As Exception
			m_LastError = ex.Message
			' m_LAN stays Nothing here, so the next call retries construction.
			LAN = Nothing
		End Try

	End Function

	Private m_REG As IReg

	Public Function REG() As IReg

		Try
			If Not m_REG Is Nothing Then
				REG = m_REG
				Exit Function
			End If
			ClearError()
			m_REG = New IReg
			REG = m_REG
		Catch ex As Exception
			m_LastError = ex.Message
			' As with LAN, a failed build leaves m_REG unset, so the next call tries again.
			REG = Nothing
		End Try

	End Function

#End Region

#Region "Function: Destroy LAN"
	''' <summary>
	''' Destroy the current LAN object.
	''' </summary>
	''' <returns>True if successful, otherwise False. </returns>
	Public Function DestroyLAN() As Boolean

		Try
			ClearError()
			If Not m_LAN Is Nothing Then
				m_LAN = Nothing
			End If
			Return True
		Catch ex As Exception
			m_LastError = ex.Message
			Return False
		End Try

	End Function

#End Region

#Region "Function: Destroy REG"
	Public Function DestroyREG() As Boolean

		Try
			ClearError()
			If Not m_REG Is Nothing Then
				m_REG = Nothing
			End If
			Return True
		Catch ex As Exception
			m_LastError = ex.Message
			Return False
		End Try

	End Function

#End Region

#Region "Sub: ClearError"
	Private Sub ClearError()
		m_LastError = ""
	End Sub

#End Region

#Region "Function: LastError"
	Public Function LastError() As String
		Return m_LastError
	End Function


#End Region
End Module
