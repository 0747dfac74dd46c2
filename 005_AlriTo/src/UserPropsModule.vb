' Reads, writes, checks and removes the custom Outlook user properties that tag a mail item: an
' archive number, an archive date, a marker text and a database reference string. Each property
' name comes from a small function at the top, so every reader and writer uses the same key.
' Writers add the property with its Outlook type and then set its value through Item; addID and
' add_M2FInfo also save the item afterwards. Most methods guard against Nothing and catch
' exceptions, logging them and returning a neutral value such as False, 0 or Nothing. New archive
' numbers come from nextID, which advances a counter held in LanReg.REG.
Imports Microsoft.SharePoint.Client
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Microsoft.Office
Imports MSHTML
Imports Microsoft.VisualBasic.ApplicationServices
Imports M2FRib
Imports System.Runtime.InteropServices.Marshal
Imports System.Net.Mail
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports Outlook = Microsoft.Office.Interop.Outlook


Imports sapp = System.Windows.Forms.Application
Imports Microsoft.VisualBasic.Logging
Imports System.ServiceModel
Imports M2FRoutines

Imports System.Web.UI
Imports System.Web.UI.ScriptControl
Imports System.Web.UI.WebControls
Imports System.Security.AccessControl
Imports System.Threading.Thread


Imports AlriTo.LanReg
Imports AlriTo.M2FMain
Imports AlriTo.PublicValues
Imports AlriTo.RegSync

Module UserPropsModule
    ''' <summary>
    ''' These names are the keys passed to Find, Add and Item throughout the module; renaming one
    ''' means properties already stored on items under the old name are no longer found.
    ''' </summary>
    Friend Function UserProp_ArchNr() As String
        Return "Arch. nr."
    End Function
    Friend Function UserProp_AlleVik_Info() As String
        Return ">| AlleVik Info"
    End Function
    Friend Function UserProp_ArchDD() As String
        Return "Arch. d.d."
    End Function
    Friend Function UserProp_ArchOK() As String
        Return "Arch. OK"
    End Function
    ''' <summary>
    ''' Private, so the reference property is reached only through addReference, getReference,
    ''' IsEmptyReference, existsReference and DeleteReference.
    ''' </summary>
    Private Function UserProp_RefString() As String
        Return "DB Ref"
    End Function
    ''' <summary>
    ''' Returns the number written to the archive property, or m2fMail.NoID when the item is Nothing
    ''' or a step throws. With SetID at its default of -1, or any negative value, a fresh number
    ''' comes from nextID and the counter advances; a SetID of 0 or more is written as given, e.g.
    ''' SetID = 42 stores 42 and leaves the counter untouched.
    ''' </summary>
    Public Function addID(ByRef m2fMail As M2F_Mail, Optional ByRef SetID As Integer = -1) As Integer
        Dim ResultID As Integer = m2fMail.NoID
        Try
            Call LogMethod("addID", True)

            ' Returns before nextID is reached, so no counter value is consumed and nothing is
            ' written to the item.
            If MTF Then                        ' Function not in Free Version
                ResultID = 0
                Return ResultID
            End If

            If m2fMail Is Nothing Then
                Call LogMessage("!!> Item Is Nothing! Unable to add ID.", CLogger.LogCommandType.StandardLog_Command)
                Return ResultID
            End If

            If SetID < 0 Then
                ResultID = nextID()
            Else
                ResultID = SetID
            End If

            ' The property is created as a number type first, because Item can only set the value
            ' of a property that already exists on the item.
            m2fMail.UserProperties.Add(UserProp_ArchNr, Outlook.OlUserPropertyType.olNumber, _
                                        Type.Missing, Type.Missing)
            Call LogMessage("BEFORE: Item.UserProperties.Item(" _
                        & UserProp_ArchNr() & ").Value = " & ResultID.ToString, CLogger.LogCommandType.StandardLog_Command)
            m2fMail.UserProperties.Item(UserProp_ArchNr).Value = ResultID
            Call LogMessage("ID " & ResultID & " added to Mail/Meeting/Report", CLogger.LogCommandType.StandardLog_Command)

            m2fMail.Save(False, False)

            Return ResultID
        Catch ex As Exception
            Call LogError(ex.Message, "")
            ResultID = m2fMail.NoID
            Return ResultID
        Finally
            ' Runs on every exit path, so the early return of 0 is logged as well.
            Call LogValue("AddID", CStr(ResultID))
            Call LogMethod("addID", False)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the marker was absent and has now been added and saved. It returns
    ''' False for a blacklisted item, a Nothing item or property collection, a marker that is
    ''' already present (so repeated calls never add it twice), or an exception.
    ''' </summary>
    Public Function add_M2FInfo(ByRef m2fMail As M2F_Mail) As Boolean
        Try
            add_M2FInfo = False
            Call LogMethod("add_M2FInfo", True)

            If BlackListed(m2fMail) Then Return False

            ' append >| AlleVik Info
            If (Not m2fMail Is Nothing) _
                AndAlso (Not m2fMail.UserProperties Is Nothing) _
                AndAlso (m2fMail.UserProperties.Find(UserProp_AlleVik_Info, _
                                              Type.Missing) Is Nothing) Then
                m2fMail.UserProperties.Add(UserProp_AlleVik_Info, _
                                        Outlook.OlUserPropertyType.olText, Type.Missing, Type.Missing)
                m2fMail.UserProperties.Item(UserProp_AlleVik_Info).Value = ">]"
                m2fMail.Save(False, False)
                add_M2FInfo = True
                Call LogMessage("'>]' added as userproperty '" & UserProp_AlleVik_Info & "'", CLogger.LogCommandType.StandardLog_Command)
            End If
        Catch ex As Exception
            Call LogError(ex.Message, "")
            Return False
        Finally
            Call LogMethod("add_M2FInfo", False)
        End Try
    End Function
    ''' <summary>
    ''' The blacklist check runs outside the Try block. True means a marker was found and deleted.
    ''' Unlike add_M2FInfo, the item is not saved here.
    ''' </summary>
    Public Function delete_M2FInfo(ByRef m2fMail As M2F_Mail) As Boolean
        If BlackListed(m2fMail) Then Return False

        Try
            If (m2fMail Is Nothing) _
                OrElse (m2fMail.UserProperties Is Nothing) Then
                Return False
            End If

            If m2fMail.UserProperties.Find(UserProp_AlleVik_Info, _
                                          Type.Missing) IsNot Nothing Then
                m2fMail.UserProperties.Item(UserProp_AlleVik_Info).Delete()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call LogError(ex.Message, "delete_M2FInfo")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Any failure to read the value, such as a Nothing item, is caught and reported as 0 without
    ''' logging.
    ''' </summary>
    Public Function getID(ByRef m2fMail As M2F_Mail) As Integer
        Try
            getID = m2fMail.UserProperties.Item(UserProp_ArchNr).Value
        Catch ex As Exception
            getID = 0
        End Try
    End Function
    ''' <summary>
    ''' Same read on a plain Outlook MailItem, but a failure yields -1 instead of 0, so callers of
    ''' the two functions must test for different values.
    ''' </summary>
    Public Function OLMail_getID(ByRef olMail As Outlook.MailItem) As Integer
        Try
            OLMail_getID = olMail.UserProperties.Item(UserProp_ArchNr).Value
        Catch ex As Exception
            OLMail_getID = -1
        End Try
    End Function
    ''' <summary>
    ''' Uses Find, so an absent property gives False without depending on an exception; each guard
    ''' logs which part was Nothing.
    ''' </summary>
    Public Function existsID(ByRef m2fMail As M2F_Mail) As Boolean
        Try
            If m2fMail Is Nothing Then
                Call LogMessage("Function existsID: Item Is Nothing!", CLogger.LogCommandType.StandardLog_Command)
                Return False
            End If

            If m2fMail.UserProperties Is Nothing Then
                Call LogMessage("Function existsID: Item.UserProperties Is Nothing!", CLogger.LogCommandType.StandardLog_Command)
                Return False
            End If

            Return (Not m2fMail.UserProperties.Find(UserProp_ArchNr, _
                                          Type.Missing) Is Nothing)
        Catch ex As Exception
            Call LogError(ex.Message, "existsID")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Overload for a raw MailItem; it logs on both branches of the property-collection check.
    ''' </summary>
    Public Function existsID(ByRef olMItem As Outlook.MailItem) As Boolean
        Try
            If olMItem Is Nothing Then Return False

            If olMItem.UserProperties Is Nothing Then
                Call LogMessage("Function existsID: olMItem.UserProperties Is Nothing!", CLogger.LogCommandType.StandardLog_Command)
                Return False
            Else
                Call LogMessage("Function existsID: olMItem.Properties IsNot Nothing", CLogger.LogCommandType.StandardLog_Command)
            End If

            Return (Not olMItem.UserProperties.Find(UserProp_ArchNr, _
                                                Type.Missing) Is Nothing)
        Catch ex As Exception
            Call LogError(ex.Message, "existsID")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' True when the marker property written by add_M2FInfo is present on the item.
    ''' </summary>
    Public Function existsM2FInfo(ByRef m2fMail As M2F_Mail) As Boolean
        Try
            If (m2fMail Is Nothing) _
                OrElse (m2fMail.UserProperties Is Nothing) Then
                Return False
            End If

            Return (Not m2fMail.UserProperties.Find(UserProp_AlleVik_Info, _
                                                  Type.Missing) Is Nothing)
        Catch ex As Exception
            Call LogError(ex.Message, "existsM2FInfo")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Unlike existsID, there is no check on UserProperties and no logging; any exception simply
    ''' yields False.
    ''' </summary>
    Public Function OLMail_existsID(ByRef olMail As Outlook.MailItem) As Boolean
        Try
            If olMail Is Nothing Then Return False

            Return (Not olMail.UserProperties.Find(UserProp_ArchNr, _
                                                Type.Missing) Is Nothing)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes from Count down to 1 because removing an entry shifts the indexes of later ones, so
    ''' an upward loop would skip properties. Each Delete has its own Try, so one failing property
    ''' does not stop the rest. The item is not saved.
    ''' </summary>
    Public Sub DeleteAllUserProps(ByRef m2fMail As M2F_Mail)
        ' Ref.: https://msdn.microsoft.com/en-us/vba/outlook-vba/articles/userproperties-object-outlook#1 
        If m2fMail.UserProperties Is Nothing _
            OrElse BlackListed(m2fMail) Then Exit Sub

        Dim idx As Integer
        For idx = m2fMail.UserProperties.Count To 1 Step -1
            Try
                m2fMail.UserProperties(idx).Delete()
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' The name is read before Delete so it can still be logged afterwards. Here a single Try wraps
    ''' the whole loop, so the first failed Delete silently stops the remaining deletions, unlike
    ''' DeleteAllUserProps.
    ''' </summary>
    Friend Sub DeleteAllOutlookMailProps(ByVal olMail As Outlook.MailItem)
        ' Ref.: https://msdn.microsoft.com/en-us/vba/outlook-vba/articles/userproperties-object-outlook#1 
        If BlackListed(olMail) Then Exit Sub
        Try
            If olMail.UserProperties Is Nothing Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            Dim tmpUserPropName As String

            Dim idx As Integer
            For idx = olMail.UserProperties.Count To 1 Step -1
                tmpUserPropName = olMail.UserProperties(idx).Name
                olMail.UserProperties(idx).Delete()
                Call LogMessage("UserProperty " & tmpUserPropName & " deleted", CLogger.LogCommandType.StandardLog_Command)
            Next
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' On failure returns DateTime.FromOADate(0), the OLE Automation zero date, which callers can
    ''' compare against to detect a missing or unreadable date.
    ''' </summary>
    Public Function getDate(ByRef m2fMail As M2F_Mail) As DateTime
        Try
            getDate = m2fMail.UserProperties.Item(UserProp_ArchDD).Value
        Catch ex As Exception
            Call LogError(ex.Message, "getDate")
            getDate = DateTime.FromOADate(0)
        End Try
    End Function
    Public Function existsDate(ByRef m2fMail As M2F_Mail) As Boolean
        Try
            If m2fMail Is Nothing Then Return False
            If m2fMail.UserProperties Is Nothing Then Return False

            Return (Not m2fMail.UserProperties.Find(UserProp_ArchDD, _
                                                  Type.Missing) Is Nothing)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The store key is the hash code of the store EntryID turned into text; items whose store key
    ''' is in lstOSC keep their date property. When m2fObject is given, its ParentMAPIFolder.StoreID
    ''' is used and the property is removed from that object instead. True is returned even when
    ''' deletion was skipped; False comes only from an exception, such as a missing property.
    ''' </summary>
    Public Function DeleteDate(ByRef m2fMail As M2F_Mail, Optional ByVal m2fObject As Object = Nothing) As Boolean
        Dim lStoreID As String
        Try
            If m2fObject Is Nothing Then
                lStoreID = m2fMail.oRDOMail.Store.EntryID.GetHashCode.ToString
                If Not lstOSC.Contains(lStoreID) Then _
                           m2fMail.UserProperties.Item(UserProp_ArchDD).Delete()
            Else
                lStoreID = m2fObject.ParentMAPIFolder.StoreID.GetHashCode.ToString
                If Not lstOSC.Contains(lStoreID) Then _
                    m2fObject.UserProperties.Item(UserProp_ArchDD).Delete()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With NewRefString empty, a database record is created and its text form is stored; Nothing
    ''' is returned if the controller reports an error or if all three reference parts are empty.
    ''' With a non-empty string, no record is created: the string is stored as given and parsed back
    ''' for the return value. The item is not saved.
    ''' </summary>
    Public Function addReference(ByRef m2fMail As M2F_Mail, Optional NewRefString As String = "") As M2F_Mail.TypPostBoekInfo
        Try

            addReference = Nothing
            If BlackListed(m2fMail) Then Return addReference

            ' Like with an empty pattern matches only an empty string.
            If NewRefString Like "" Then
                addReference = DatabaseController.AddDBRecord(m2fMail)
                If DatabaseController.IsErrorStatus() Then Return Nothing

                If addReference.VoorloopRef = "" And addReference.Referentie = "" And addReference.AchterRef = "" Then Return Nothing
            End If

            ' This check runs after AddDBRecord, so a database record can already exist when
            ' Nothing is returned here.
            If m2fMail.UserProperties Is Nothing Then Return Nothing

            m2fMail.UserProperties.Add(UserProp_RefString, Outlook.OlUserPropertyType.olText,
                                Type.Missing, Type.Missing)

            If NewRefString Like "" Then
                m2fMail.UserProperties.Item(UserProp_RefString).Value = Conversions.TPBIToStr(addReference)
            Else

                m2fMail.UserProperties.Item(UserProp_RefString).Value = NewRefString
                addReference = Conversions.StrToTPBI_M2F(NewRefString)
            End If

        Catch ex As Exception
            Call LogError(ex.Message, "addReference")
            addReference = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Parses the stored reference text into the structure; if the property cannot be read, the
    ''' error is logged and Nothing is returned.
    ''' </summary>
    Public Function getReference(ByRef m2fMail As M2F_Mail) As M2F_Mail.TypPostBoekInfo
        Try
            With m2fMail.UserProperties.Item(UserProp_RefString)
                Dim RefStr As String = .Value
                getReference = Conversions.StrToTPBI_M2F(RefStr)
                .Value = RefStr
            End With
        Catch ex As Exception
            Call LogError(ex.Message, "getReference")
            getReference = Nothing
        End Try
    End Function

    ''' <summary>
    ''' A missing or unreadable property yields True, so callers see a missing reference and an
    ''' empty one the same way.
    ''' </summary>
    Public Function IsEmptyReference(ByRef m2fMail As M2F_Mail) As Boolean
        Try
            IsEmptyReference = (m2fMail.UserProperties.Item(UserProp_RefString).Value Like "")
        Catch ex As Exception
            Call LogError(ex.Message, "IsEmptyReference")
            IsEmptyReference = True
        End Try
    End Function
    ''' <summary>
    ''' dwn records which guard was reached and is added to the method name in the error log.
    ''' </summary>
    Public Function existsReference(ByRef m2fMail As M2F_Mail) As Boolean
        Dim dwn As String = "a"
        Try

            If m2fMail Is Nothing Then
                dwn &= "b"
                Return False
            End If


            If m2fMail.UserProperties Is Nothing Then
                dwn &= "c"
                Return False
            End If


            Return (Not m2fMail.UserProperties.Find(UserProp_RefString, _
                                                  Type.Missing) Is Nothing)
        Catch ex As Exception
            Call LogError(ex.Message, "existsReference (" & dwn & ")")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Walks from the last property down and stops at the first one carrying the reference name;
    ''' the inner Try lets the loop skip entries that cannot be read.
    ''' </summary>
    Public Sub DeleteReference(ByRef m2fMail As M2F_Mail)
        ' Ref.: https://msdn.microsoft.com/en-us/vba/outlook-vba/articles/userproperties-object-outlook#1 
        If BlackListed(m2fMail) Then Exit Sub

        Try
            If m2fMail.UserProperties Is Nothing Then Exit Sub

            Dim idx As Integer
            For idx = m2fMail.UserProperties.Count To 1 Step -1
                Try
                    If m2fMail.UserProperties(idx).Name = UserProp_RefString() Then
                        m2fMail.UserProperties(idx).Delete()
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Advances the shared counter and returns the new value, e.g. a stored 41 becomes 42 and 42 is
    ''' returned.
    ''' </summary>
    Friend Function nextID() As Integer
        Try
            Dim lastID As Integer
            lastID = LanReg.REG.EmailCounter
            LanReg.REG.EmailCounter = lastID + 1
            Return lastID + 1
        Catch ex As Exception
            ' The fallback reads EmailCounter under the current user's registry key, defaulting to
            ' "0", and does not increment it, so repeated failures return the same number. If the
            ' stored text is not numeric, CInt throws out of nextID.
            Return CInt(LocalNetwork.GetRegKeyValue("Software\AlleVik\USER_SETTINGS",
                                                  "EmailCounter",
                                                  LocalNetwork.HKeys_Enum.CURRENT_USER, "0"))
        End Try
    End Function

End Module
