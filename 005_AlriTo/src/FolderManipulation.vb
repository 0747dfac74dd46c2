' Finds or creates Outlook subfolders by name, resolves default folders through either the Outlook
' MAPI namespace or a Redemption store chosen by entry ID, and keeps one lazily created Redemption
' session for the module. RDO_S creates that session on first use and attaches it to the Outlook
' namespace's MAPI object. DestroyRDO_S logs it off and clears it, so the next RDO_S call builds a
' fresh one. Store-based lookups read Redemption objects, then reopen the result as an Outlook
' folder by entry ID through getMAPI. Most failures are logged and returned as Nothing instead of
' propagating.
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Redemption
Imports System.Windows.Forms

Module FolderManipulation
    'Redemption RDO
    Dim m_RDOSess
    Dim oSession
    ''' <summary>
    ''' Set once the session outcome has been logged, so that message is written a single time and
    ''' only after a Logger exists.
    ''' </summary>
    Dim bRDOSessionPosted As Boolean
    ''' <summary>
    ''' Returns the named child of ParentFolder, or Nothing when it is absent and canCreate is
    ''' False; an error from Add is logged and also gives Nothing.
    ''' </summary>
    Public Function allocFolder(ByRef Name As String, ByRef ParentFolder As Outlook.MAPIFolder, ByRef canCreate As Boolean) As Outlook.MAPIFolder
        Try
            ' A lookup that throws counts as not found, so the folder is created when canCreate
            ' is set.
            Dim f2 As Outlook.MAPIFolder = Nothing
            Try
                f2 = ParentFolder.Folders.Item(Name)
            Catch
                f2 = Nothing
            End Try
            If (f2 Is Nothing) And canCreate Then
                f2 = ParentFolder.Folders.Add(Name)
            End If
            If (f2 IsNot Nothing) Then
                Return f2
            Else
                Return Nothing
            End If
        Catch ex As Exception
            LogError(ex.Message, "allocFolder")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Keeps one folder per name: scanning from the last index down, the first match (the highest
    ''' index) is kept and every further match is deleted. If Item(FolderName) throws, the scan is
    ''' skipped and the folder is created instead.
    ''' </summary>
    Public Function AllocFolder2(ByRef FolderName As String, ByRef ParentFolder As Outlook.MAPIFolder) As Outlook.MAPIFolder
        Try
            Dim oFolder As Outlook.MAPIFolder = Nothing
            Try
                oFolder = ParentFolder.Folders.Item(FolderName)
                Dim folderAlreadyFound As Boolean = False
                LogValue("ParentFolder.Folders.Count", ParentFolder.Folders.Count.ToString)

                ' Counting down keeps the indexes of not-yet-visited folders valid after a Delete
                ' shifts the collection.
                For intFolder As Integer = ParentFolder.Folders.Count To 1 Step -1
                    If ParentFolder.Folders.Item(intFolder).Name = FolderName Then

                        If folderAlreadyFound Then
                            Try

                                ParentFolder.Folders.Item(intFolder).Delete()
                                LogMessage("MailToFile_Temp folder deleted..")
                                Continue For
                            Catch ex As Exception
                                LogError(ex.Message, "AllocFolder2>Trying to delete folder having same name")
                            End Try
                        Else
                            folderAlreadyFound = True
                            oFolder = ParentFolder.Folders.Item(intFolder)
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Any error in the lookup or the scan discards the found folder, so a new one is
                ' added below.
                oFolder = Nothing
            End Try
            If oFolder Is Nothing Then
                oFolder = ParentFolder.Folders.Add(FolderName) 'MailToFile_Temp
            End If
            Return oFolder
        Catch ex As Exception
            LogError(ex.Message, "AllocFolder2")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Enumerates the children rather than relying on Item throwing; returns the first child whose
    ''' name StrComp reports equal, otherwise adds one.
    ''' </summary>
    Public Function AllocFolder3(ByRef FolderName As String, ByRef ParentFolder As Outlook.MAPIFolder) As Outlook.MAPIFolder
        Try
            For Each x As Outlook.MAPIFolder In ParentFolder.Folders
                If StrComp(x.Name, FolderName) = 0 Then Return x
            Next
            Return ParentFolder.Folders.Add(FolderName)
        Catch ex As Exception
            LogError(ex.Message, "AllocFolder3")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the store's default folder of kind FolderID, or Nothing when the store raises.
    ''' </summary>
    Friend Function GetMAPIDefaultFolder(fStore As Outlook.Store, ByRef FolderID As Outlook.OlDefaultFolders, Optional ByRef ErrorRaised As Boolean = False) As Outlook.Folder
        Try
            Return fStore.GetDefaultFolder(FolderID)
        Catch ex As Exception
            LogMessage("Could not find default folder " & FolderID.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Empty StoreID asks the current profile's namespace; otherwise the folder comes from the
    ''' Redemption store and is reopened in Outlook by its own and its store's entry IDs. stepTrace
    ''' gains a letter per step reached, uppercase for caught lookups, and is appended to the error
    ''' context; for example a successful store lookup leaves "aefhk".
    ''' </summary>
    Friend Function GetMAPIDefaultFolder(ByVal FolderID As Outlook.OlDefaultFolders,
                                         Optional StoreID As String = "",
                                         Optional EnableLogging As Boolean = True) As Outlook.MAPIFolder
        Dim rdoStore As Redemption.RDOStore = Nothing, rdoFolder As RDOFolder = Nothing
        ' LogMuted is reset in Finally, so it is cleared on every exit, including the early
        ' Returns.
        If Not EnableLogging Then LogMuted = True
        Dim stepTrace As String = "a"
        Try

            If StoreID = "" Then
                stepTrace &= "b"

                Try
                    Return getMAPI().GetDefaultFolder(FolderID)
                Catch ex As Exception
                    stepTrace &= "D"
                    LogMessage("GetMAPIDefaultFolder > Could not find default folder " & FolderID.ToString)
                    Return Nothing
                End Try

            End If
            stepTrace &= "e"
            rdoStore = M2FMain.GetStore(StoreID)
            stepTrace &= "f"
            If rdoStore Is Nothing Then
                stepTrace &= "g"
                LogError("GetMAPIDefaultFolder > Store Is Nothing in spite of StoreID")
                Return Nothing

            End If

            Try
                stepTrace &= "h"
                rdoFolder = rdoStore.GetDefaultFolder(FolderID)
            Catch ex As Exception
                stepTrace &= "I"
                LogMessage("GetMAPIDefaultFolder > Could not find default folder " & FolderID.ToString)
                rdoFolder = Nothing
            End Try

            If rdoFolder Is Nothing Then
                stepTrace &= "j"
                Return Nothing
            End If
            stepTrace &= "k"
            Return getMAPI.GetFolderFromID(rdoFolder.EntryID, rdoFolder.Store.EntryID)
        Catch ex As Exception
            LogError(ex.Message, "GetMAPIDefaultFolder<default x0450 not found> (" & stepTrace & ")")
            Return Nothing
        Finally
            rdoFolder = Nothing
            rdoStore = Nothing
            LogMuted = False
        End Try
    End Function
    ''' <summary>
    ''' Gives Nothing on failure, so callers such as the default-folder lookup then raise inside
    ''' their own Try.
    ''' </summary>
    Friend Function getMAPI() As Outlook.NameSpace
        Try
            Return AddIn.Application.GetNamespace("MAPI")
        Catch ex As Exception
            LogError(ex.Message, "GetMAPI")
            Return Nothing
        End Try
    End Function
    Friend Function MAPIDefaultFolderExists(ByVal Store_ID As String, ByVal FolderID As Outlook.OlDefaultFolders) As Boolean
        Try
            LogMethod("MAPIDefaultFolderExists", True)
            LogHashCode(Store_ID, "StoreID")
            ' An empty ID returns False without a lookup, although GetMAPIDefaultFolder would
            ' treat it as the current profile.
            If Store_ID = "" Then Return False
            Dim result As Boolean = GetMAPIDefaultFolder(FolderID, Store_ID) IsNot Nothing
            LogValue("Return value", CStr(result))
            Return result
        Catch ex As Exception
            LogError(ex.Message, "MAPIDefaultFolderExists")
            Return False
        Finally
            LogMethod("MAPIDefaultFolderExists", False)
        End Try
    End Function
    ''' <summary>
    ''' A failed CreateObject leaves the session Nothing and marks sk with "C"; the call returns
    ''' Nothing and the next call tries again.
    ''' </summary>
    Public Function RDO_S()
        Dim sk As String = "a"
        Try
            If m_RDOSess Is Nothing Then
                Try
                    sk &= "b"

                    m_RDOSess = CreateObject("M2FRdm.RDOSession")


                Catch ex As Exception
                    sk &= "C"
                End Try
                If m_RDOSess IsNot Nothing Then
                    Try
                        ' Shares Outlook's own MAPI logon. If this fails, the half-made session is
                        ' dropped and the rethrow reaches the outer Catch, which logs sk and
                        ' returns Nothing.
                        m_RDOSess.MAPIOBJECT = getMAPI().MAPIOBJECT
                    Catch
                        m_RDOSess = Nothing
                        Throw
                    End Try
                End If
            End If
            If Not bRDOSessionPosted AndAlso Logger IsNot Nothing Then
                sk &= "f"
                If m_RDOSess Is Nothing Then
                    LogError("RDOSession NOT succeeded!")
                Else
                    LogMessage("RDOSession succeeded!")
                End If
                bRDOSessionPosted = True
            End If


            Return m_RDOSess
        Catch ex As Exception
            sk &= "g"
            LogError(ex.Message, "RDOSession (" & sk & ")")
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Logoff errors are ignored; Finally clears the session in every case.
    ''' </summary>
    Public Sub DestroyRDO_S()
        Try
            If m_RDOSess IsNot Nothing Then m_RDOSess.Logoff()
        Catch ex As Exception

        Finally
            m_RDOSess = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Empty ID gives the default store. Stores are matched 1-based by EntryID, calling RDO_S on
    ''' each access. An unmatched ID still gives the default store when any store exists, for
    ''' example three stores with none matching; with no stores it returns Nothing.
    ''' </summary>
    Public Function OutlookStores(StoreID As String) As Redemption.RDOStore
        Try
            If StoreID = "" Then Return M2FMain.GetDefaultStore
            For i As Integer = 1 To RDO_S().Stores.Count
                If RDO_S().Stores.Item(i).EntryID = StoreID Then Return RDO_S.Stores().Item(i)
            Next
            If RDO_S.Stores().Count > 0 Then Return M2FMain.GetDefaultStore
            Return Nothing
        Catch ex As Exception
            LogError(ex.Message, "RDO>OutlookStores")
            Return Nothing
        End Try
    End Function
End Module
