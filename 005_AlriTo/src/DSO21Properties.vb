' Reads and writes OLE document properties of saved mail files through one shared, late-bound
' DSOFile.OleDocumentProperties object that PropReader creates on first use.
' PropertiesToUpdateFrom fills a PropertiesToUpdate from an M2F_Mail. UpdateProperties then writes
' it, trying Update2 on the file itself up to five times and, for .msg and .m2f files, falling
' back to Update1 on a numbered copy made by Copy1. GetAllProps reads the same summary and custom
' properties back and rebuilds the body from its numbered chunks; CompareProps, DSOPropLevel,
' FixSubjectTitle and EFSetProps work on that result. Routines that open a file close or drop the
' shared reader first, because it holds one open file at a time.
Imports DSOFile
Imports System.IO
Imports M2F_Datatype_definitions
Imports System.Collections.Generic


Module DSO21Properties

    Public Const PropertySeparator As String = "#%&$*"

#Region "Errors"
    ''' <summary>
    ''' Holds the single late-bound DSOFile.OleDocumentProperties instance that every read and write
    ''' in this module shares. PropReader fills it on first use. PropReaderSetNothing, and
    ''' PropReaderClose with SetNothing, clear it so that the next PropReader call creates a new
    ''' one.
    ''' </summary>
    Private m_PropReader
#End Region

#Region "Properties"
    ''' <summary>
    ''' Result of DSOPropLevel: NoProps when the file name is empty or the file is not found,
    ''' NormalProps when the file exists, and MailToFileProps when a MailID custom property was also
    ''' read.
    ''' </summary>
    Public Enum PropLevel
        NoProps
        NormalProps
        MailToFileProps
    End Enum


    ''' <summary>
    ''' Carries one set of property values in both directions. DP_ fields map to the summary
    ''' properties Title, Subject, Author and Comments, CP_ fields to the custom properties named in
    ''' Update1 and Update2, and GP_ fields hold the paths that pick the target file. CP_HTMLBody
    ''' and GP_DestinationName are carried along but never written to a file here, and Comments is
    ''' written from the body chunks rather than from DP_Comments.
    ''' </summary>
    Friend Structure PropertiesToUpdate
        Dim GP_FullName As String
        Dim GP_M2FName As String
        Dim GP_DestinationName As String

        Dim DP_Title As String
        Dim DP_Subject As String
        Dim DP_Author As String
        Dim DP_Comments As String

        Dim CP_To As String
        Dim CP_CC As String
        Dim CP_BCC As String
        Dim CP_From As String
        Dim CP_MailID As String
        Dim CP_Status As String
        Dim CP_FullBody As String
        Dim CP_Attachments As String
        Dim CP_DBRef As String
        Dim CP_Database As String
        Dim CP_InOut As String
        Dim CP_InternalID As String
        Dim CP_MailToFile As String
        Dim CP_OutlookVersion As String
        Dim CP_WindowsVersion As String
        Dim CP_HTMLBody As String
        Dim CP_Location As String
    End Structure
#End Region

#Region "Routine for once-only creation of PropReader and CustProps"
    ''' <summary>
    ''' Lazily creates the shared reader with CreateObject and returns it as Object. If creation
    ''' fails, it logs the error, shows the user message once (pDSOUserMsg is cleared after the
    ''' first box) and returns Nothing, so a caller's following .Open call raises inside that
    ''' caller's own handler.
    ''' </summary>
    Friend Function PropReader()
        On Error GoTo ErrHandler
        If m_PropReader Is Nothing Then
            m_PropReader = CreateObject("DSOFile.OleDocumentProperties")
        End If

        PropReader = m_PropReader
        Exit Function
ErrHandler:
        PublicValues.LogError(Err.Description, "PropReader")
        If PublicValues.pDSOUserMsg Then
            Dim Msg As String = LanReg.LAN.ResString(60, ILang.ResStringType.RSErrors, Nothing)
            MsgBox(Msg, MsgBoxStyle.Critical, "MailToFile")
            PublicValues.LogMessage("User message: " & Msg, CLogger.LogCommandType.StandardLog_Command)
            PublicValues.pDSOUserMsg = False
        End If
        PropReader = Nothing
    End Function

    ''' <summary>
    ''' Closes and discards the shared reader so that the next PropReader call creates a fresh
    ''' instance; Update1 does this before each open and before each retry. If Close throws, the
    ''' error is only logged and m_PropReader keeps its old instance.
    ''' </summary>
    Friend Sub PropReaderSetNothing()
        Try
            If m_PropReader IsNot Nothing Then
                m_PropReader.Close()
                m_PropReader = Nothing
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "PropReaderSetNothing")
        End Try
    End Sub

    ''' <summary>
    ''' Optionally saves pending changes, then always closes the open file, and keeps the instance
    ''' unless SetNothing is True. Returns False only when Save or the outer block throws. A failed
    ''' save still lets Close run, and with no reader, SaveFirst False or nothing dirty the result
    ''' is True.
    ''' </summary>
    Friend Function PropReaderClose(Optional ByVal SaveFirst As Boolean = False, Optional ByVal SetNothing As Boolean = False) As Boolean
        Try
            Dim SaveGelukt As Boolean = True
            If m_PropReader IsNot Nothing Then
                If SaveFirst Then
                    ' Save runs only when IsDirty reports changes, so a write pass that changed
                    ' nothing leaves the file as it was.
                    If m_PropReader.IsDirty Then
                        '6.20.34 20231230 Save is nodig om het opgeslagen te krijgen 
                        Try
                            m_PropReader.Save()
                        Catch ex As Exception
                            PublicValues.LogError(ex.Message, "m_PropReader.Save")
                            SaveGelukt = False
                        End Try
                    End If
                End If
                m_PropReader.Close()
            End If
            If SetNothing Then
                m_PropReader = Nothing
            End If
            Return SaveGelukt
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "PropReaderClose")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Public entry point for other modules, with the same effect as PropReaderSetNothing.
    ''' </summary>
    Public Sub PropReaderDestroy() '6.03.22 
        PropReaderSetNothing()
    End Sub

#End Region

#Region "Preparation"
    ''' <summary>
    ''' Builds the properties from a mail item without touching any file. The GP_ fields stay unset,
    ''' so the caller fills GP_M2FName or GP_FullName before UpdateProperties. If any getter throws,
    ''' the error is logged and the function returns a default structure whose string fields are all
    ''' Nothing.
    ''' </summary>
    Public Function PropertiesToUpdateFrom(ByVal EMail As M2F_Mail) As PropertiesToUpdate
        On Error GoTo ErrHandler
        Dim Props As New PropertiesToUpdate
        With EMail
            Props.DP_Subject = .MySubject(False)
            Props.DP_Title = .FileTitle
            Props.CP_To = GetToFormat(EMail).ToString
            Props.CP_CC = GetCCFormat(EMail)
            Props.CP_BCC = GetBCCFormat(EMail)
            Props.CP_From = GetFromFormat(EMail).ToString
            ' Like against an empty pattern is true only for an empty string. A non-empty NewName
            ' is therefore put in front of To for outgoing mail and in front of From otherwise;
            ' for example, NewName "Desk" and From "a@b" give "Desk a@b".
            If Not .NewName Like "" Then
                If .MailStatus = M2F_Mail.M2F_MailStatus.Outgoing Then
                    Props.CP_To = .NewName & " " & Props.CP_To
                Else
                    Props.CP_From = .NewName & " " & Props.CP_From
                End If
            End If
            Props.CP_MailID = GetMailIDFormat(EMail)
            Props.CP_Status = GetStatusFormat(EMail)
            Props.CP_FullBody = GetFullBody(EMail)
            Props.CP_HTMLBody = GetHTMLBody(EMail)
            Props.CP_Attachments = GetAttachmentsFormat(EMail)
            If .MailStatus = M2F_Mail.M2F_MailStatus.Outgoing Then
                Props.CP_InOut = "Out"
            Else
                Props.CP_InOut = "In"
            End If
            Props.CP_InternalID = .InternalID
        End With
        Props.CP_Location = EMail.GetMeetingLocation
        Props.CP_MailToFile = LanReg.LAN.ResString(10, ILang.ResStringType.RSConstants, Nothing) & " " & PublicValues.CurrentAppVersion
        Props.CP_OutlookVersion = PublicValues.OutlookVersion(True)
        Props.CP_WindowsVersion = PublicValues.WindowsVersion
        Return Props
ErrHandler:
        PublicValues.LogError(Err.Description, "PropertiesToUpdateFrom")
    End Function

#End Region

#Region "Reading Props"


    ''' <summary>
    ''' Reads a file's summary and custom properties into a new structure and sets GP_FullName to
    ''' the given path. It first closes any file left open in the shared reader, and the Finally
    ''' block closes and drops the reader whether reading worked or not. On an exception it returns
    ''' Nothing, a structure with every field Nothing, which DSOPropLevel sees as an empty file name
    ''' and rates NoProps.
    ''' </summary>
    Friend Function GetAllProps(ByVal FullName As String) As PropertiesToUpdate
        Dim DocProps, CustProps As Object
        ' metRoutine collects one letter per completed step, so the logged text (for example
        ' "abcdefg") shows how far the routine got before an exception.
        DocProps = Nothing : CustProps = Nothing : Dim metRoutine As String = "a"

        Try
            PropReaderClose()
            metRoutine &= "b"

            Dim Props As New PropertiesToUpdate
            Dim PropAvailable As Boolean = True
            Dim ExtraBlocks As Integer = 0 : Dim TempRef As String = "" : Dim FullRef As String = ""

            ' Opens with the same arguments as Update1 and Update2. A failed Open throws to the
            ' outer handler, while a failure fetching either property set only leaves that set
            ' Nothing and skips its block below.
            PropReader.Open(FullName, False, 2)
            metRoutine &= "c"
            Try
                DocProps = PropReader.SummaryProperties
            Catch ex As Exception
            End Try
            metRoutine &= "d"
            Try
                CustProps = PropReader.CustomProperties
            Catch ex As Exception
            End Try
            metRoutine &= "e"

            Props.GP_FullName = FullName

            If Not DocProps Is Nothing Then
                metRoutine &= "f"
                ' Each summary value that is Nothing becomes an empty string, so when the summary
                ' set was available these four fields never carry Nothing.
                If DocProps.Subject Is Nothing Then
                    Props.DP_Subject = ""
                Else
                    Props.DP_Subject = DocProps.Subject
                End If
                If DocProps.Title Is Nothing Then
                    Props.DP_Title = ""
                Else
                    Props.DP_Title = DocProps.Title
                End If
                If DocProps.Author Is Nothing Then
                    Props.DP_Author = ""
                Else
                    Props.DP_Author = DocProps.Author
                End If
                If DocProps.Comments Is Nothing Then
                    Props.DP_Comments = ""
                Else
                    Props.DP_Comments = DocProps.Comments
                End If
            End If

            If Not CustProps Is Nothing Then
                metRoutine &= "g"
                ' Passing the literal True as the ByRef Found argument discards any change, so a
                ' missing property here just yields an empty string; only the Body loop below uses
                ' the flag.
                Props.CP_MailID = GetCustProp(CustProps, "MailID", True)
                Props.CP_To = GetCustProp(CustProps, "To", True)
                Props.CP_CC = GetCustProp(CustProps, "CC", True)
                Props.CP_BCC = GetCustProp(CustProps, "BCC", True)
                Props.CP_From = GetCustProp(CustProps, "From", True)
                Props.CP_Attachments = GetCustProp(CustProps, "Attachments", True)
                Props.CP_MailToFile = GetCustProp(CustProps, "MailToFile", True)
                Props.CP_Status = GetCustProp(CustProps, "Status", True)
                Props.CP_InOut = GetCustProp(CustProps, "In/Out", True)
                Props.CP_DBRef = GetCustProp(CustProps, "Ref", True)
                ' The body is stored as chunks named Body0, Body1, and so on, and the loop reads
                ' them in order until the first missing number. For example, Body0 "Hello " and
                ' Body1 "world" with no Body2 give FullRef "Hello world" and leave ExtraBlocks at
                ' 2.
                TempRef = GetCustProp(CustProps, "Body" & ExtraBlocks.ToString, PropAvailable)
                metRoutine &= "h"
                While PropAvailable
                    FullRef = FullRef & TempRef
                    ExtraBlocks += 1
                    TempRef = GetCustProp(CustProps, "Body" & ExtraBlocks.ToString, PropAvailable)
                End While
                metRoutine &= "i"
                Props.CP_FullBody = FullRef
                Props.CP_OutlookVersion = GetCustProp(CustProps, "Outlook Version", True)
                Props.CP_WindowsVersion = GetCustProp(CustProps, "Windows Version", True)
                Props.CP_InternalID = GetCustProp(CustProps, "InternalID", True)
                Props.CP_Location = GetCustProp(CustProps, "Location", True)
                metRoutine &= "j"
                Props.CP_Database = ""
            End If
            metRoutine &= "k"
            Return Props
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetAllProps (" & metRoutine & ")")
            Return Nothing
        Finally
            CustProps = Nothing
            DocProps = Nothing
            PropReaderClose(False, True)
        End Try
    End Function


    ''' <summary>
    ''' Returns True only when every listed field matches by ordinary string equality, where Nothing
    ''' equals an empty string. The GP_ paths, DP_Author, DP_Comments, CP_MailToFile, the version
    ''' strings and CP_HTMLBody are not compared. Any exception gives False.
    ''' </summary>
    Friend Function CompareProps(ByVal Props1 As PropertiesToUpdate, ByVal Props2 As PropertiesToUpdate) As Boolean
        Try
            If Not Props1.DP_Title = Props2.DP_Title Then Return False
            If Not Props1.DP_Subject = Props2.DP_Subject Then Return False
            If Not Props1.CP_To = Props2.CP_To Then Return False
            If Not Props1.CP_CC = Props2.CP_CC Then Return False
            If Not Props1.CP_BCC = Props2.CP_BCC Then Return False
            If Not Props1.CP_From = Props2.CP_From Then Return False
            ' MailID is compared without the two characters at zero-based positions 17 and 18, so
            ' "ABCDEFGHIJKLMNOPQ12RST" and "ABCDEFGHIJKLMNOPQ99RST" both reduce to
            ' "ABCDEFGHIJKLMNOPQRST" and match. A MailID that is Nothing or shorter than 19
            ' characters makes Substring throw, which gives False.
            If Not Props1.CP_MailID.Substring(0, 17) & Props1.CP_MailID.Substring(19) = Props2.CP_MailID.Substring(0, 17) & Props2.CP_MailID.Substring(19) Then Return False '6.05.08 
            If Not Props1.CP_Status = Props2.CP_Status Then Return False
            If Not Props1.CP_FullBody = Props2.CP_FullBody Then Return False
            If Not Props1.CP_Attachments = Props2.CP_Attachments Then Return False
            If Not Props1.CP_DBRef = Props2.CP_DBRef Then Return False
            If Not Props1.CP_Database = Props2.CP_Database Then Return False
            If Not Props1.CP_InOut = Props2.CP_InOut Then Return False
            If Not Props1.CP_InternalID = Props2.CP_InternalID Then Return False
            If Not Props1.CP_Location = Props2.CP_Location Then Return False
            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CompareProps")
            Return False
        End Try
    End Function

#End Region

#Region "============================== SAVING =============================="
#Region "Updating Properties"

    ''' <summary>
    ''' Writes the properties to GP_M2FName, or to GP_FullName when that is empty, unless the file
    ''' is read-only. It tries Update2 on that file up to five times. If every attempt fails and the
    ''' file ends in .msg or .m2f, it copies the file with Copy1 and writes into the copy with
    ''' Update1. CopyPart gets the "_n" suffix and NieuwNaam the copy's path only when that write
    ''' succeeds; otherwise both keep the caller's values.
    ''' </summary>
    Public Sub UpdateProperties(ByRef EMailProps As PropertiesToUpdate, Optional ByRef CopyPart As String = "", Optional ByRef NieuwNaam As String = "")
        Dim metRoutine As String = "a"
        Try
            Dim Attempt As Integer = 0
            Dim SaveGelukt As Boolean = False
            Dim msg As String = ""
            Dim FullName As String = EMailProps.GP_M2FName
            PublicValues.LogMethod("UpdateProperties", True)
            If FullName = "" Then FullName = EMailProps.GP_FullName
            If FileSystemManipulation.isReadOnly(FullName) Then
                PublicValues.LogMessage("Geen Property-update. Bestand '" & FullName & "' is readonly", CLogger.LogCommandType.StandardLog_Command)
                Exit Sub
            End If
            metRoutine &= "b"
            Do
                Attempt += 1
                metRoutine &= "2"
                PublicValues.LogMessage("Poging " & Attempt.ToString, CLogger.LogCommandType.StandardLog_Command)
                ' From the second attempt on, EMailProps is replaced by a RefillProps copy before
                ' the retry. Because the parameter is ByRef, the caller's structure receives that
                ' copy as well.
                If Attempt > 1 Then
                    metRoutine &= "3"
                    Dim PrevProps As PropertiesToUpdate = EMailProps
                    metRoutine &= "4"
                    EMailProps = RefillProps(PrevProps) 'As same String object was used
                End If
                metRoutine &= "5"
                SaveGelukt = Update2(EMailProps)
                metRoutine &= "6"

                metRoutine &= "c"
            Loop While Not (SaveGelukt Or Attempt >= 5)
            If Not SaveGelukt Then
                PublicValues.LogMessage("Niet gelukt. Nu kopieren", CLogger.LogCommandType.StandardLog_Command)
                metRoutine &= "d"
                '1) Indien SentTo reeds een keer bestand kopie met "_1" extensie
                If LCase(Right(FullName, 4)) Like ".msg" Or LCase(Right(FullName, 4)) Like ".m2f" Then
                    metRoutine &= "e"
                    Dim CopiedFileName As String = Copy1(FullName, msg)
                    If CopiedFileName Like "" Then 'dus niet gelukt
                        PublicValues.LogMessage("Kopieren NIET gelukt!", CLogger.LogCommandType.StandardLog_Command)
                    Else
                        PublicValues.LogMessage("Kopieren WEL gelukt!", CLogger.LogCommandType.StandardLog_Command)
                        PublicValues.LogValue("Gekopieerd bestand", CopiedFileName)
                        metRoutine &= "f"
                        If Update1(EMailProps, CopiedFileName) Then
                            PublicValues.LogMessage("UpdateProps TOCH WEL gelukt!", CLogger.LogCommandType.StandardLog_Command)
                            CopyPart = msg
                            metRoutine &= "g"
                            NieuwNaam = CopiedFileName
                        Else
                            PublicValues.LogMessage("UpdateProps WEER NIET gelukt!", CLogger.LogCommandType.StandardLog_Command)
                            metRoutine &= "h"
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "(" & metRoutine & ")")
        Finally
            PublicValues.LogMethod("UpdateProperties", False)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the properties into the file at FullName, which UpdateProperties passes as a fresh
    ''' copy. The summary properties are tried twice on that file and, if both tries fail, a third
    ''' time on a further Copy1 copy. The custom properties and Comments then go to whichever file
    ''' the shared reader has open. The result is False when any of those stages fails or an
    ''' exception occurs, and the Finally block always saves pending changes and closes the reader
    ''' without dropping it.
    ''' </summary>
    Private Function Update1(ByVal EMailProps As PropertiesToUpdate, ByVal FullName As String) As Boolean
        Dim DocProps, CustProps As Object
        DocProps = Nothing : CustProps = Nothing : Dim Body As String = "" : Dim NewFullName As String = "" : Dim TempFile As String = ""
        Dim metRoutine As String = "a"
        Try
            PublicValues.LogMethod("Update1", True)
            '6.02.04
            PublicValues.LogValue("FullName", FullName)
            ' If these CreateObject calls succeed, DocProps and CustProps hold empty objects
            ' rather than Nothing when the Open below fails.
            Try
                'Eerst leeg object aanmaken
                DocProps = CreateObject("DSOFile.SummaryProperties")
                CustProps = CreateObject("DSOFile.CustomProperties")
            Catch
            End Try

            Try
                metRoutine &= "1" '6.02.04

                PropReaderSetNothing()
                metRoutine &= "2"

                PropReader.Open(FullName, False, 2)

                metRoutine &= "3"
                DocProps = PropReader.SummaryProperties

            Catch ex As Exception
                metRoutine &= "4"
                PublicValues.LogError(ex.Message, "Update1 > 'DocProps = PropReader.SummaryProperties'")
            End Try

            metRoutine &= "d"

            ' Update1 starts True and each failed stage below sets it to False; the
            ' custom-property writes still run after such a failure.
            Update1 = True

            If Not DocProps Is Nothing Then
                ' The retry drops the shared reader and reopens the same file, because
                ' UpdateSummaryProps reports False only after an exception.
                If Not UpdateSummaryProps(DocProps, EMailProps) Then
                    'Try again
                    PropReaderSetNothing()
                    PropReader.Open(FullName, False, 2)
                    If PropReader IsNot Nothing Then
                        DocProps = PropReader.SummaryProperties
                        If Not UpdateSummaryProps(DocProps, EMailProps) Then

                            ' NewFullName receives the "_n" suffix from Copy1 and is not used
                            ' further. TempFile is the copy's path, or empty when copying failed.
                            TempFile = Copy1(FullName, NewFullName)
                            If Not TempFile Like "" Then
                                PropReaderSetNothing()
                                PropReader.Open(TempFile, False, 2)
                                If PropReader IsNot Nothing Then
                                    DocProps = PropReader.SummaryProperties
                                    PublicValues.LogValue("NewName", TempFile)
                                    If Not UpdateSummaryProps(DocProps, EMailProps) Then
                                        PublicValues.LogError("weer niet gelukt!", "")
                                        Update1 = False
                                    Else '6.02.06 
                                        PublicValues.LogMessage("Gelukt! Nu kopieren", CLogger.LogCommandType.StandardLog_Command)
                                    End If
                                Else
                                    PublicValues.LogError("PropReader Is Nothing", "")
                                    Update1 = False
                                End If
                            Else
                                PublicValues.LogError("NewName is empty", "")
                                Update1 = False
                            End If
                        End If
                    Else
                        PublicValues.LogError("PropReader Is Nothing", "")
                        Update1 = False
                    End If
                End If

                ' CustomProperties is taken from whatever file is open at this point: the original
                ' FullName, or TempFile after the copy fallback.
                CustProps = PropReader.CustomProperties

                metRoutine &= "e"

                UpdateCustomProperty(CustProps, "To", EMailProps.CP_To)
                metRoutine &= "f"
                UpdateCustomProperty(CustProps, "CC", EMailProps.CP_CC)
                UpdateCustomProperty(CustProps, "BCC", EMailProps.CP_BCC)
                UpdateCustomProperty(CustProps, "From", EMailProps.CP_From)
                UpdateCustomProperty(CustProps, "Attachments", EMailProps.CP_Attachments)
                UpdateCustomProperty(CustProps, "MailToFile", EMailProps.CP_MailToFile)
                UpdateCustomProperty(CustProps, "MailID", EMailProps.CP_MailID)
                UpdateCustomProperty(CustProps, "Status", EMailProps.CP_Status)
                UpdateCustomProperty(CustProps, "In/Out", EMailProps.CP_InOut)
                ' Ref is written only when CP_DBRef holds a value, so an existing Ref property is
                ' kept when CP_DBRef is empty. Update2 writes it every time, which removes Ref for
                ' an empty value.
                If Not EMailProps.CP_DBRef Like "" Then UpdateCustomProperty(CustProps, "Ref", EMailProps.CP_DBRef) 'D.w.z. DB-procedure

                ' Each chunk from GetBodyParts is stored as Body0, Body1, and so on in list order,
                ' which is the numbering GetAllProps reads back. Body entries with higher numbers
                ' already in the file are not touched. Only the first LanReg.REG.MaxBodyLines
                ' chunks are joined into Body, which becomes the Comments summary property.
                Dim Blokken As List(Of String) = GetBodyParts(EMailProps.CP_FullBody)
                Dim i As Integer
                For i = 0 To Blokken.Count - 1
                    UpdateCustomProperty(CustProps, "Body" & i.ToString, Blokken(i))
                    If i < LanReg.REG.MaxBodyLines Then Body = Body & Blokken(i)
                Next
                UpdateCustomProperty(CustProps, "Outlook Version", EMailProps.CP_OutlookVersion)
                UpdateCustomProperty(CustProps, "Windows Version", EMailProps.CP_WindowsVersion)
                UpdateCustomProperty(CustProps, "InternalID", EMailProps.CP_InternalID)
                UpdateCustomProperty(CustProps, "Location", EMailProps.CP_Location)
                metRoutine &= "g"

                If DocProps.Comments <> Body Then DocProps.Comments = Body

                metRoutine &= "h"
                ' The read-back check on MailID only writes a log entry and does not change the
                ' result.
                If Not CustomPropertyHasValue(CustProps, "MailID", EMailProps.CP_MailID) Then
                    PublicValues.LogError(FullName & " has not had its properties updated.", 0)
                End If
                ' The temporary copy goes over FullName only once all properties are saved in it.
                If Update1 And TempFile <> "" Then
                    PropReaderClose(True)
                    System.IO.File.Copy(TempFile, FullName, True)
                    PublicValues.LogMessage("Gekopieerd naar: " & FullName, CLogger.LogCommandType.StandardLog_Command)
                End If
            Else
                PublicValues.LogError("Document properties not initialized", 0)

            End If
            Exit Function

        Catch ex As Exception
            ' A message box appears unless the program runs in batch mode with the ContinueLegacy
            ' setting, and only while ViewMessage still returns True. Pressing Cancel clears that
            ' flag, which silences later boxes from Update1 and Update2 for the rest of the
            ' process.
            If Not PublicValues.BatchMode OrElse Not INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ContinueLegacy", "") Then
                If ViewMessage() Then
                    If MsgBox(ex.Message, vbCritical + vbOKCancel, "MailToFile") = vbCancel Then ViewMessage(True)
                End If
            End If
            PublicValues.LogError(ex.Message, "(" & metRoutine & ") ")
            Update1 = False
        Finally
            If CustProps IsNot Nothing Then CustProps = Nothing
            If DocProps IsNot Nothing Then DocProps = Nothing
            PropReaderClose(True)
            PublicValues.LogMethod("Update1", False)
        End Try
    End Function

    ''' <summary>
    ''' Writes the properties directly into GP_M2FName, or into GP_FullName when that is empty,
    ''' reusing the shared reader after closing any open file. A failure to open the file or to
    ''' fetch either property set is logged and leaves that set Nothing. A missing summary set only
    ''' skips the Title, Subject and Author step, while a missing custom set makes the result False.
    ''' Otherwise the result is what PropReaderClose(True) returns, so a failed save counts as a
    ''' failure and makes UpdateProperties retry.
    ''' </summary>
    Private Function Update2(ByVal EMailProps As PropertiesToUpdate) As Boolean
        Dim DocProps, CustProps As Object
        DocProps = Nothing : CustProps = Nothing : Dim metRoutine As String = "a" : Dim SaveGelukt As Boolean = True
        Try
            PublicValues.LogMethod("Update2", True)
            '6.02.04
            Dim FullName As String = EMailProps.GP_M2FName : Dim Body As String = ""
            If FullName = "" Then FullName = EMailProps.GP_FullName
            PublicValues.LogValue("FullName", FullName)


            Try
                metRoutine &= "1"
                PropReaderClose()
                metRoutine &= "2"
                PropReader.Open(FullName, False, 2)
                metRoutine &= "3"
                DocProps = PropReader.SummaryProperties 'Mogelijk Nothing na mislukken .open
            Catch ex As Exception
                metRoutine &= "4"
                PublicValues.LogError(ex.Message, "Update1 > 'DocProps = PropReader.SummaryProperties'")
            End Try
            Try
                metRoutine &= "5"
                CustProps = PropReader.CustomProperties 'Mogelijk Nothing na mislukken .open
                metRoutine &= "6"
            Catch ex As Exception
                metRoutine &= "7"
                PublicValues.LogError(ex.Message, "Update2 > 'CustProps = PropReader.CustomProperties'")
            End Try

            If DocProps IsNot Nothing Then
                Dim MySumdoc As Object = DocProps
                metRoutine &= "b"
                ' Each summary value is set only when it differs, and Author takes CP_From. A
                ' Nothing in DP_Title, DP_Subject or CP_From makes ToString throw into the
                ' handler, which returns False.
                If MySumdoc.Title <> EMailProps.DP_Title.ToString Then
                    MySumdoc.Title = EMailProps.DP_Title.ToString
                End If
                If MySumdoc.Subject <> EMailProps.DP_Subject.ToString Then MySumdoc.Subject = EMailProps.DP_Subject.ToString
                If MySumdoc.Author <> EMailProps.CP_From.ToString Then MySumdoc.Author = EMailProps.CP_From.ToString
                MySumdoc = Nothing
            End If

            If Not CustProps Is Nothing Then
                metRoutine &= "c"
                UpdateCustomProperty(CustProps, "To", EMailProps.CP_To)
                UpdateCustomProperty(CustProps, "CC", EMailProps.CP_CC)
                UpdateCustomProperty(CustProps, "BCC", EMailProps.CP_BCC)
                UpdateCustomProperty(CustProps, "From", EMailProps.CP_From)
                UpdateCustomProperty(CustProps, "Attachments", EMailProps.CP_Attachments)
                UpdateCustomProperty(CustProps, "MailToFile", EMailProps.CP_MailToFile)
                UpdateCustomProperty(CustProps, "MailID", EMailProps.CP_MailID)
                metRoutine &= "d"
                UpdateCustomProperty(CustProps, "Status", EMailProps.CP_Status)
                UpdateCustomProperty(CustProps, "In/Out", EMailProps.CP_InOut)
                UpdateCustomProperty(CustProps, "Ref", EMailProps.CP_DBRef)
                metRoutine &= "e"
                Dim Blokken As List(Of String) = GetBodyParts(EMailProps.CP_FullBody)
                Dim i As Integer
                For i = 0 To Blokken.Count - 1
                    UpdateCustomProperty(CustProps, "Body" & i.ToString, Blokken(i))
                    If i < LanReg.REG.MaxBodyLines Then Body = Body & Blokken(i)
                Next
                metRoutine &= "h"
                UpdateCustomProperty(CustProps, "Outlook Version", EMailProps.CP_OutlookVersion)
                UpdateCustomProperty(CustProps, "Windows Version", EMailProps.CP_WindowsVersion)
                UpdateCustomProperty(CustProps, "InternalID", EMailProps.CP_InternalID)
                UpdateCustomProperty(CustProps, "Location", EMailProps.CP_Location)
                metRoutine &= "i"
                If Not DocProps Is Nothing Then
                    DocProps.Comments = ""
                    DocProps.Comments = Body
                End If

                metRoutine &= "j"

                If Not CustomPropertyHasValue(CustProps, "MailID", EMailProps.CP_MailID) Then
                    metRoutine &= "k"
                    PublicValues.LogError(FullName & " has not had its properties updated.", 0)
                End If

            End If

            ' The result comes from saving and closing. CustProps being Nothing overrides it with
            ' False, because then nothing beyond the summary properties was written.
            SaveGelukt = PropReaderClose(True)

            If CustProps Is Nothing Then SaveGelukt = False
            Update2 = SaveGelukt
            Exit Function
        Catch ex As Exception
            ' On this path the reader is left open, and the PropReaderClose at the start of the
            ' next GetAllProps or Update2 call closes it. The message-box gating is the same as in
            ' Update1.
            If Not PublicValues.BatchMode OrElse Not INIRegistryLib.GetM2FRegINIValue(INIRegistryLib.M2FRegType.MailToFile_SETTINGS, "ContinueLegacy", "") Then
                If ViewMessage() Then
                    If MsgBox(ex.Message, vbCritical + vbOKCancel, "MailToFile") = vbCancel Then ViewMessage(True)
                End If
            End If
            PublicValues.LogError(ex.Message, "(" & metRoutine & ") ")
            Update2 = False
        Finally
            If CustProps IsNot Nothing Then CustProps = Nothing
            If DocProps IsNot Nothing Then DocProps = Nothing
            PublicValues.LogMethod("Update2", False)
        End Try
    End Function

    ''' <summary>
    ''' Splits the body with StringManipulations.LenSplit(FullBody, 255, 1000000) and returns the
    ''' pieces in order. On an exception the list is still the empty one created above, so no Body
    ''' properties are written.
    ''' </summary>
    Private Function GetBodyParts(ByVal FullBody As String) As List(Of String)
        Dim Items As New List(Of String)
        Try
            Dim x As Integer = 255
            Dim y As Integer = 1000000
            Items = StringManipulations.LenSplit(FullBody, x, y).ToList
            Return Items
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetBodyParts")
            Return Items
        End Try
    End Function

#End Region

#End Region

#Region "-------------------------- PRIVATE FUNCTIONS ----------------------------"

#Region "Auxiliary functions"
    ''' <summary>
    ''' Returns a new structure value with the same field values. The initial assignment copies
    ''' every field, including GP_M2FName, which the With block does not reassign, and the block
    ''' then sets each other field again from Props. On an exception the original is returned.
    ''' </summary>
    Private Function RefillProps(ByVal Props As PropertiesToUpdate) As PropertiesToUpdate
        Try
            Dim NewProps As PropertiesToUpdate = Props
            With NewProps
                .GP_FullName = Props.GP_FullName '6.02.03 20221102
                .GP_DestinationName = Props.GP_DestinationName '6.02.03 20221102
                .DP_Title = Props.DP_Title
                .DP_Subject = Props.DP_Subject
                .DP_Author = Props.DP_Author
                .DP_Comments = Props.DP_Comments
                .CP_To = Props.CP_To
                .CP_CC = Props.CP_CC
                .CP_BCC = Props.CP_BCC
                .CP_From = Props.CP_From
                .CP_MailID = Props.CP_MailID '5.03.22
                .CP_MailID = Props.CP_MailID
                .CP_Status = Props.CP_Status
                .CP_FullBody = Props.CP_FullBody
                .CP_Attachments = Props.CP_Attachments
                .CP_DBRef = Props.CP_DBRef
                .CP_Database = Props.CP_Database
                .CP_InOut = Props.CP_InOut
                .CP_InternalID = Props.CP_InternalID
                .CP_Location = Props.CP_Location '6.03.22 20220308 

                .CP_MailToFile = Props.CP_MailToFile
                .CP_OutlookVersion = Props.CP_OutlookVersion
                .CP_WindowsVersion = Props.CP_WindowsVersion
                .CP_HTMLBody = Props.CP_HTMLBody
            End With
            Return NewProps
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RefillProps")
            Return Props
        End Try
    End Function

    ''' <summary>
    ''' Copies a .msg or .m2f file to the first free numbered name beside it, returns that path and
    ''' writes the suffix to Addition. Any other extension, or any error, returns an empty string.
    ''' For example, for "mail.m2f" with "mail_1.msg" present but no "mail_2.msg", i runs 1 then 2,
    ''' and Addition becomes "_2".
    ''' </summary>
    Private Function Copy1(ByRef FullName As String, ByRef Addition As String) As String
        On Error GoTo ErrHandler
        If Not (LCase(Right(FullName, 4)) Like ".msg" Or LCase(Right(FullName, 4)) Like ".m2f") Then Return "" 'Er is geen File anders is het een Dir
        Dim i As Int16
        Dim NewName As String
        Do
            i += 1
            ' Free names are always checked with a .msg extension, whatever the source extension
            ' is, and i counts up as Int16. The loop therefore ends only on a name that does not
            ' exist or on an overflow into the handler.
            NewName = Left(FullName, Len(FullName) - 4) & "_" & i & ".msg"
        Loop While System.IO.File.Exists(NewName)
        ' NewName is handed to SaveProcedures.RenameVariableToM2F before copying. Whatever value
        ' it holds afterwards is both the copy target and the return value, and File.Copy
        ' overwrites a file already there.
        SaveProcedures.RenameVariableToM2F(NewName) '5.03.24
        System.IO.File.Copy(FullName, NewName, True) '8.04.03
        Addition = "_" & i
        Return NewName
ErrHandler:
        Return ""
    End Function

#End Region

    ''' <summary>
    ''' True only when Field exists and its value matches Value under StrComp with the default
    ''' compare method; a missing field or any exception gives False.
    ''' </summary>
    Private Function CustomPropertyHasValue(ByRef CustProps As Object, ByRef Field As String, ByRef Value As String) As Boolean
        Try
            If CustomPropertyFieldExists(CustProps, Field) Then
                If StrComp(CustProps.Item(Field).Value, Value) = 0 Then Return True ' See if there is a value
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "CustomPropertyHasValue")
            Return False
        End Try
    End Function

#Region "DSO interfacing"

    ''' <summary>
    ''' Writes Title, Subject and Author (taken from CP_From) only where they differ, and returns
    ''' True unless one of these reads or writes throws. Update1 uses a False result to start its
    ''' reopen and copy fallbacks.
    ''' </summary>
    Private Function UpdateSummaryProps(ByRef SummProps As Object, ByRef EMailProps As PropertiesToUpdate) As Boolean
        Try
            With SummProps
                If .Title <> EMailProps.DP_Title Then .Title = EMailProps.DP_Title.ToString
                If .Subject <> EMailProps.DP_Subject Then .Subject = EMailProps.DP_Subject.ToString
                If .Author <> EMailProps.CP_From Then .Author = EMailProps.CP_From.ToString
            End With

            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "UpdateSummaryProps")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Replaces a custom property by removing any existing one and then adding the new value. An
    ''' empty or Nothing value leaves the property removed, which GetCustProp later reads back as an
    ''' empty string, and an empty Field name does nothing. Errors are logged and not passed on, so
    ''' callers cannot tell that a write failed.
    ''' </summary>
    Private Sub UpdateCustomProperty(ByRef CustProps As Object, ByRef Field As String, ByRef Value As String)
        Try
            If Field = "" Then Exit Sub
            Dim NewValue As String = ""
            If Not Value Is Nothing Then NewValue = Value.ToString
            If CustomPropertyFieldExists(CustProps, Field) Then ' Delete Any Existing Properties
                CustProps.Item(Field).Remove()
            End If
            If NewValue <> "" Then
                CustProps.Add(Field, NewValue)
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "UpdateCustomProperty (" & Field & "=" & Value.ToString & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Treats both a Nothing item and any exception from Item(Field) as a missing field.
    ''' </summary>
    Private Function CustomPropertyFieldExists(ByRef CustProps As Object, ByRef Field As String) As Boolean
        Try
            If CustProps.Item(Field) Is Nothing Then Return False Else Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#End Region

#Region "Reading standard files"
    ''' <summary>
    ''' Returns a custom property's value from a file, or "" when it is missing or an error occurs.
    ''' The marker strings "&lt;File not found&gt;", "&lt;DocProps Is Nothing&gt;" and
    ''' "&lt;CustProps Is Nothing&gt;" come back for those cases, so callers must tell them apart
    ''' from real values. Unlike the other readers, it opens with True as the second argument and
    ''' does not close the reader first; the Finally block closes and drops it.
    ''' </summary>
    Public Function GetCustomPropertyFromFile(ByRef FullName As String, ByRef CustomFileProperty As String) As String
        Dim DocProps, CustProps As Object
        DocProps = Nothing : CustProps = Nothing

        Try
            If Not System.IO.File.Exists(FullName) Then Return "<File not found>"

            PropReader.Open(FullName, True, 2)
            DocProps = PropReader.SummaryProperties
            If DocProps Is Nothing Then Return "<DocProps Is Nothing>"
            CustProps = PropReader.CustomProperties
            If CustProps Is Nothing Then Return "<CustProps Is Nothing>"

            If CustomPropertyFieldExists(CustProps, CustomFileProperty) Then ' See if there is a value
                Return CustProps.Item(CustomFileProperty).Value
            Else
                Return ""
            End If

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetCustomPropertyFromFile")
            Return ""

        Finally
            If CustProps IsNot Nothing Then CustProps = Nothing
            If DocProps IsNot Nothing Then DocProps = Nothing
            PropReaderClose(False, True)
        End Try
    End Function
#End Region

#Region "EF"
    ''' <summary>
    ''' Works out the text to save as subject or title for a file and returns it, also changing
    ''' Props.DP_Title, NaamZonderExt and possibly RefVoorloop through their ByRef parameters. When
    ''' IsMsgFile rejects the file, the result is its name without the folder. For a .msg file the
    ''' cleaned title wins over the subject, which wins over a name derived from the file name; an
    ''' empty result falls back to the file name cut before the first of four fixed markers. Any
    ''' exception returns NaamZonderExt.
    ''' </summary>
    Public Function FixSubjectTitle(ByRef Props As PropertiesToUpdate, ByRef RefVoorloop As String, ByRef NaamZonderExt As String, Optional ByRef ErrMsg As String = "") As String
        'Tbv. DSO Titel (FBmodul)
        Try
            Dim SaveString As String = ""
            Dim Titel As String : Dim Onderwerp As String : Dim Bestandsnaam As String
            Dim Pos As Int16 : Dim Pos0 As Int16 : Dim Pos1 As Int16
            Dim FullName As String = Props.GP_FullName
            ' NaamZonderExt is the part after the last backslash, with ".msg" removed only when
            ' the name ends in that exact lower-case text.
            NaamZonderExt = FullName.Substring(FullName.LastIndexOf("\") + 1)
            If NaamZonderExt.EndsWith(".msg") Then NaamZonderExt = NaamZonderExt.Substring(0, NaamZonderExt.Length - 4)
            If IsMsgFile(FullName) Then
                Titel = Props.DP_Title : Onderwerp = Props.DP_Subject : Bestandsnaam = NaamZonderExt
                ' A title made of exactly two ChrW(1) characters counts as empty.
                If Titel = ChrW(1) & ChrW(1) Then Titel = ""
                If Titel <> "" Then If Titel.Contains(" >]") Then Titel = StringManipulations.RemoveFromNew(Titel, " >]")
                If Titel <> "" Then If Titel.Contains(Chr(160) & ">]") Then Titel = StringManipulations.RemoveFromNew(Titel, Chr(160) & ">]")
                ' StrComp returns non-zero when the strings differ, so DP_Title is replaced only
                ' by a cleaned title that differs ignoring case.
                If StrComp(Props.DP_Title, Titel, CompareMethod.Text) Then Props.DP_Title = Titel
                ' With DateFirst set, the code skips as many leading characters as
                ' M2FDateFormat(Now) has, trims, and cuts before SignOpen. For example, with a
                ' 10-character date and SignOpen "[", a name whose first 10 characters are the
                ' date followed by " Offer [x]" becomes "Offer".
                If LanReg.REG.DateFirst Then
                    Pos1 = Conversions.M2FDateFormat(Now, False).Length
                    If Pos1 > 0 Then
                        Bestandsnaam = LTrim(Mid(Bestandsnaam, Pos1 + 1))
                        Pos1 = InStr(Bestandsnaam, PublicValues.SignOpen(False))
                        If Pos1 > 0 Then Bestandsnaam = Trim(Left(Bestandsnaam, Pos1 - 1))
                    End If '6.20.1 20230214 
                Else
                    ' Without DateFirst, an empty SignOpen together with a title makes the title
                    ' the file name. Otherwise a leading prefix shaped like LanReg.REG.PrefixDate
                    ' is removed, the name is cut before SignOpen, and an empty name falls back to
                    ' the title.
                    If PublicValues.SignOpen(False) = "" And Not Props.DP_Title = "" Then
                        Bestandsnaam = Props.DP_Title
                    Else
                        If LanReg.REG.UsePrefix AndAlso StartsWithPrefix(Bestandsnaam, -1) Then '6.20.1 20230308
                            Bestandsnaam = Bestandsnaam.Substring(LanReg.REG.PrefixDate.Length).Trim
                        End If
                        Pos1 = InStr(Bestandsnaam, PublicValues.SignOpen(False))
                        If Pos1 > 0 Then
                            Bestandsnaam = Bestandsnaam.Substring(0, Pos1 - 1).TrimEnd
                        ElseIf Bestandsnaam = "" Then
                            Bestandsnaam = Props.DP_Title
                        End If
                    End If
                End If
                If Titel = "" And Onderwerp = "" Then
                    SaveString = Bestandsnaam
                Else
                    If Titel = "" Then
                        SaveString = Onderwerp
                    Else
                        SaveString = Titel
                    End If
                    ' RefVoorloop receives, with a leading space, the subject text from just after
                    ' the reference token up to and including the first BBVoorloopSeparator found
                    ' from the token on. For example, token "#" at position 2 and separator "-" at
                    ' position 5 in "X#12-ab" give " 12-". When either one is missing, RefVoorloop
                    ' keeps the caller's value.
                    Pos1 = InStr(Onderwerp, M2FLib.GetRefToken)
                    If Pos1 > 0 Then
                        Pos0 = InStr(CInt(Pos1), Onderwerp, LanReg.REG.BBVoorloopSeparator)
                        If Pos0 > 0 And Pos0 > Pos1 Then
                            RefVoorloop = " " & Trim(Mid(Onderwerp, Pos1 + 1, CInt(Pos0 - Pos1)))
                        End If
                    End If
                End If
                ' If the filtered title differs from Bestandsnaam ignoring case, DP_Title is
                ' replaced by Bestandsnaam, so the caller's title follows the derived file name.
                If StrComp(Trim(StringManipulations.FilterFileASCII(StringManipulations.FilterName(Props.DP_Title))), Bestandsnaam, CompareMethod.Text) Then Props.DP_Title = Bestandsnaam
                ' The markers are tried in this order and only the first one found cuts
                ' NaamZonderExt; the Replace calls below then remove all four from any result.
                If SaveString = "" Then
                    Pos = InStr(NaamZonderExt, " VERZ_AAN")
                    If Pos > 0 Then
                        SaveString = Left(NaamZonderExt, CInt(Pos - 1))
                    Else
                        Pos = InStr(NaamZonderExt, " SENT_TO")
                        If Pos > 0 Then
                            SaveString = Left(NaamZonderExt, CInt(Pos - 1))
                        Else
                            Pos = InStr(NaamZonderExt, " ONTV_VAN")
                            If Pos > 0 Then
                                SaveString = Left(NaamZonderExt, CInt(Pos - 1))
                            Else
                                Pos = InStr(NaamZonderExt, " RCVD_FR")
                                If Pos > 0 Then
                                    SaveString = Left(NaamZonderExt, CInt(Pos - 1))
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                SaveString = NaamZonderExt
            End If
            SaveString = SaveString.Trim
            SaveString = SaveString.Replace(" VERZ_AAN", "")
            SaveString = SaveString.Replace(" SENT_TO", "")
            SaveString = SaveString.Replace(" ONTV_VAN", "")
            SaveString = SaveString.Replace(" RCVD_FR", "")
            Return SaveString
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "FixSubjectTitle (vh SubjectIn)")
            Return NaamZonderExt 'In geval van fout terug naar de naam
        End Try
    End Function

    ''' <summary>
    ''' Checks character by character that strInput begins in the shape of LanReg.REG.PrefixDate.
    ''' Where the template character appears in Options.OnlyDateTimeChars any digit is accepted;
    ''' elsewhere the characters must be equal. MaxInt comes from min of the two lengths minus one,
    ''' so an empty input returns True. A positive MaxCheck replaces it with max(MaxInt, MaxCheck),
    ''' and reading past the input then throws into the handler, which gives False.
    ''' </summary>
    Private Function StartsWithPrefix(ByVal strInput As String, Optional ByVal MaxCheck As Integer = -1) As Boolean
        Try
            Dim TestChar As String = ""
            Dim MinChar As String = ""
            Dim MaxPrefix As String = LanReg.REG.PrefixDate
            Dim MaxInt As Integer = min(strInput.Length, MaxPrefix.Length) - 1

            If MaxCheck > 0 Then
                MaxInt = max(MaxInt, MaxCheck)
            End If

            For i = 0 To MaxInt
                TestChar = strInput.Substring(i, 1)
                MinChar = MaxPrefix.Substring(i, 1)

                If Options.OnlyDateTimeChars.Contains(MinChar) Then
                    If TestChar >= "0" And TestChar <= "9" Then
                        'digit
                    Else
                        Return False
                    End If
                Else
                    If Not TestChar = MinChar Then
                        Return False
                    End If
                End If
            Next i

            Return True

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "StartsWithPrefix")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when EFLibrary.FileFound accepts the path and the text that GetFromWhereRev
    ''' returns for the last "." equals ".msg" ignoring case.
    ''' </summary>
    Private Function IsMsgFile(ByRef FullName As String) As Boolean
        If EFLibrary.FileFound(FullName, "") Then
            Return StrComp(StringManipulations.GetFromWhereRev(FullName, ".", True), ".msg", CompareMethod.Text) = 0
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks only the path and CP_MailID of a structure already read; the file's properties are
    ''' not opened again. M2FID receives CP_MailID once the file is found, and DP_Author is only
    ''' logged. A Nothing GP_FullName compares equal to "" and so yields NoProps.
    ''' </summary>
    Public Function DSOPropLevel(ByRef Props As PropertiesToUpdate, Optional ByRef M2FID As String = "") As PropLevel
        Dim Level As PropLevel = PropLevel.NoProps
        Try
            PublicValues.LogMethod("DSOPropLevel", True)
            If Props.GP_FullName = "" Then
                PublicValues.LogMessage("Not even filename found in AllProps", CLogger.LogCommandType.StandardLog_Command)

                Return Level
            End If
            If Not EFLibrary.FileFound(Props.GP_FullName, "") Then
                PublicValues.LogMessage("(file not found)", CLogger.LogCommandType.StandardLog_Command)

                Return Level
            End If
            Dim Author As String = Props.DP_Author
            Level = PropLevel.NormalProps
            PublicValues.LogValue("Author", Author)
            Dim M2FID1 As String = Props.CP_MailID
            PublicValues.LogValue("M2FID", M2FID1)
            M2FID = M2FID1
            If Not M2FID1 = "" Then Level = PropLevel.MailToFileProps
            PublicValues.LogValue("DSOPropLevel", Level.ToString)

            Return Level
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "")
            Return Level
        Finally
            PublicValues.LogMethod("DSOPropLevel", False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the property's value as text, or "" when the property is missing. Found is only ever
    ''' set to False here, so the caller must start it at True, as the Body loop in GetAllProps
    ''' does. An exception also returns "" but leaves Found unchanged.
    ''' </summary>
    Private Function GetCustProp(ByVal CustProps As Object, ByVal PropName As String, Optional ByRef Found As Boolean = True) As String
        Try
            If CustomPropertyFieldExists(CustProps, PropName) Then
                Return CustProps.Item(PropName).Value.ToString
            Else
                Found = False
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

#Region "Vorig EF-Properties"
    ''' <summary>
    ''' Copies the read properties into the shared PublicValues.EF object. Control characters in
    ''' MailID, From, To, CC and BCC are replaced with "_", pDatabase is always cleared, and
    ''' pMsgFile gets the path after SaveProcedures.RenameVariableToMsg. Returns False only if an
    ''' assignment throws.
    ''' </summary>
    Public Function EFSetProps(ByVal FullName As String, ByRef Props As PropertiesToUpdate) As Boolean
        Try
            PublicValues.EF.pMsgFile = SaveProcedures.RenameVariableToMsg(FullName)
            PublicValues.EF.pMailID = StringManipulations.RemoveControlChars(Props.CP_MailID, "_")
            PublicValues.EF.pTitle = Props.DP_Title
            PublicValues.EF.pSubject = Props.DP_Subject
            PublicValues.EF.pFrom = StringManipulations.RemoveControlChars(Props.CP_From, "_")
            PublicValues.EF.pTo = StringManipulations.RemoveControlChars(Props.CP_To, "_")
            PublicValues.EF.pCC = StringManipulations.RemoveControlChars(Props.CP_CC, "_")
            PublicValues.EF.pBCC = StringManipulations.RemoveControlChars(Props.CP_BCC, "_")
            PublicValues.EF.pMailToFile = Props.CP_MailToFile
            PublicValues.EF.pInOut = Props.CP_InOut
            PublicValues.EF.pOutlookVersion = Props.CP_OutlookVersion
            PublicValues.EF.pWindowsVersion = Props.CP_WindowsVersion
            PublicValues.EF.pAttachments = Props.CP_Attachments
            PublicValues.EF.pDBRef = Props.CP_DBRef
            PublicValues.EF.pDatabase = "" '20231230 Achterwege gelaten als Props.CP_Database
            PublicValues.EF.pBody = Props.CP_FullBody
            PublicValues.EF.pInternalID = Props.CP_InternalID
            PublicValues.EF.pLocation = Props.CP_Location
            Return True
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "EFSetProps")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Redirects MsgFile to a copy named m2f.tmp in the user folder, replacing any earlier one, and
    ''' stores the original path in m_TempFile; RestoreTemp must follow to bring the copy back.
    ''' </summary>
    Private Sub MakeTemp(ByRef MsgFile As String)
        Try
            Dim TempFilePath As String = MailToFilePad.GetUserFolder(False, False, "") & "m2f.tmp"
            m_TempFile = MsgFile
            If System.IO.File.Exists(TempFilePath) Then System.IO.File.Delete(TempFilePath)
            System.IO.File.Copy(MsgFile, TempFilePath)
            MsgFile = TempFilePath
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "MakeTemp")
        End Try
    End Sub

    ''' <summary>
    ''' Reverses MakeTemp: copies the temporary file back over the path in m_TempFile, deletes the
    ''' temporary file and points MsgFile at the original path again. It depends on m_TempFile
    ''' having been set by the preceding MakeTemp.
    ''' </summary>
    Private Sub RestoreTemp(ByRef MsgFile As String)
        Try
            If System.IO.File.Exists(m_TempFile) Then System.IO.File.Delete(m_TempFile)
            System.IO.File.Copy(MsgFile, m_TempFile)
            System.IO.File.Delete(MsgFile)
            MsgFile = m_TempFile
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RestoreTemp")
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Reads the module-wide flag that allows error boxes in Update1 and Update2, or clears it when
    ''' Set2False is True; nothing here sets it back to True.
    ''' </summary>
    Private Function ViewMessage(Optional ByVal Set2False As Boolean = False) As Boolean
        Try
            If Set2False Then
                m_ViewMessage = False
                Return False
            Else
                Return m_ViewMessage
            End If
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ViewMessage")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Original file path that MakeTemp saves for RestoreTemp.
    ''' </summary>
    Private m_TempFile As String = ""
    ''' <summary>
    ''' Starts True and is cleared once the user cancels an error box.
    ''' </summary>
    Private m_ViewMessage As Boolean = True


End Module
