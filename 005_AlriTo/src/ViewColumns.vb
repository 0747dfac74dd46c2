''' <summary>
''' The archive-status column of the explorer's current folder view (ribbon M2F_VCs and the
''' explorer menu): one cViewColumns instance, connected to the explorer each call names.
''' </summary>
Module ViewColumns
    Private m_OVC As cViewColumns
    Private m_LatestErrorMsg As String = ""

    Private Function OVC(ByVal Explorer As Object) As cViewColumns
        If m_OVC Is Nothing Then m_OVC = New cViewColumns
        m_OVC.SetOLFolder(Explorer)
        Return m_OVC
    End Function

    Friend Function ColumnVisible(ByVal Explorer As Object) As Boolean
        Dim result As Boolean = OVC(Explorer).M2FColumnVisible()
        m_LatestErrorMsg = m_OVC.ErrorMsg
        Return result
    End Function

    ''' <summary>Adds the column under the AutoColumnLabel setting (">]" by default).</summary>
    Friend Function AddColumn(ByVal Explorer As Object) As Boolean
        Dim label As String = INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "AutoColumnLabel", ">]")
        Dim result As Boolean = OVC(Explorer).AddM2FColumn(label)
        m_LatestErrorMsg = m_OVC.ErrorMsg
        Return result
    End Function

    Friend Function RemoveColumn(ByVal Explorer As Object) As Boolean
        Dim result As Boolean = OVC(Explorer).RemoveM2FColumn()
        m_LatestErrorMsg = m_OVC.ErrorMsg
        Return result
    End Function

    ''' <summary>The reason the last column call failed, "" if it didn't.</summary>
    Friend Function LatestErrorMsg() As String
        Return m_LatestErrorMsg
    End Function

    Friend Sub DestroyOVC()
        m_OVC = Nothing
    End Sub
End Module
