' Reads a file's summary and custom document properties through the DSOFile reader that PropReader
' returns, and exposes them as read-only strings. ReadProperties sets all of the fields from a
' file. It clears the error, reopens that shared reader on the given path, copies Title, Subject,
' Author and Comments, then maps known custom property names onto mail and note fields and joins
' numbered Body and HTMLBody parts. It returns False with ErrorMessage set when it fails. Both a
' successful read and an exception close the reader.
Option Explicit On
Imports DSOFile
Class GetProperties21
    ''' <summary>
    ''' Holds the text of the last failure. Only ReadProperties clears it, at its start.
    ''' </summary>
    Dim m_ErrorMsg As String
    Dim m_Title As String
    Dim m_Subject As String
    Dim m_Author As String
    Dim m_Comments As String
    Dim m_To As String 'Email specific
    Dim m_CC As String 'Email specific
    Dim m_BCC As String 'Email specific
    Dim m_From As String 'Email specific
    Dim m_Attachments As String 'Email specific
    Dim m_MailToFile As String 'Email specific
    Dim m_MailID As String 'Email specific
    Dim m_Status As String 'Email specific
    Dim m_InOut As String 'Email specific
    Dim m_Ref As String 'Email specific
    Dim m_Body As String 'Email specific
    Dim m_HTMLBody As String 'Email specific
    Dim m_OutlookVersion As String 'Email specific
    Dim m_WindowsVersion As String 'Email specific
    Dim m_Conversation As String 'Notes specific
    Dim m_Location As String 'Notes specific

    ''' <summary>
    ''' These hold the reader's collections only while ReadProperties runs. Its Finally block sets
    ''' them back to Nothing.
    ''' </summary>
    Dim m_DocProps As SummaryProperties = Nothing
    Dim m_CustProps As CustomProperties = Nothing
    ''' <summary>
    ''' Closes the shared reader without saving and does not reopen it.
    ''' </summary>
    Public Sub Reinitialize()
        If PropReader() IsNot Nothing Then PropReader().Close(False)
    End Sub
    Public ReadOnly Property Initialized() As Boolean
        Get
            ' True whenever the shared reader object exists, whether or not a file is open in it.
            Return PropReader() IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_ErrorMsg
        End Get
    End Property

    Private Sub ClearErr()
        m_ErrorMsg = ""
    End Sub

    ''' <summary>
    ''' Resets every field so values from an earlier file cannot carry over. m_Body and m_HTMLBody
    ''' depend on this because they are built with +=.
    ''' </summary>
    Private Sub ClearProperties()
        m_Title = ""
        m_Subject = ""
        m_Author = ""
        m_Comments = ""

        'Email specific
        m_To = ""
        m_CC = ""
        m_BCC = ""
        m_From = ""
        m_Attachments = ""
        m_MailToFile = ""
        m_MailID = "" 'Unique ID retrieved from Outlook
        m_Status = "" 'MsgBox status (Unread / Read)
        m_InOut = "" 'Outgoing / Incoming
        m_Ref = "" 'Ccp mail - used for GSO

        m_Body = ""
        m_HTMLBody = ""

        m_OutlookVersion = ""
        m_WindowsVersion = ""
        m_Conversation = ""
        m_Location = ""
    End Sub

    'Standard properties
    Public ReadOnly Property Title() As String
        Get
            Return m_Title
        End Get
    End Property
    Public ReadOnly Property Subject() As String
        Get
            Return m_Subject
        End Get
    End Property
    Public ReadOnly Property Author() As String
        Get
            Return m_Author
        End Get
    End Property
    Public ReadOnly Property Comments() As String
        Get
            Return m_Comments
        End Get
    End Property
    'E-mail properties (custom properties)
    Public ReadOnly Property Too() As String
        Get
            Return m_To
        End Get
    End Property
    Public ReadOnly Property CC() As String
        Get
            Return m_CC
        End Get
    End Property
    Public ReadOnly Property BCC() As String
        Get
            Return m_BCC
        End Get
    End Property
    Public ReadOnly Property From() As String
        Get
            Return m_From
        End Get
    End Property
    Public ReadOnly Property Attachments() As String
        Get
            Return m_Attachments
        End Get
    End Property
    Public ReadOnly Property MailToFile() As String
        Get
            Return m_MailToFile
        End Get
    End Property
    Public ReadOnly Property MailID() As String
        Get
            Return m_MailID
        End Get
    End Property
    Public ReadOnly Property Status() As String
        Get
            Return m_Status
        End Get
    End Property
    Public ReadOnly Property InOut() As String
        Get
            Return m_InOut
        End Get
    End Property
    Public ReadOnly Property Ref() As String
        Get
            Return m_Ref
        End Get
    End Property

    Public ReadOnly Property Body() As String
        Get
            Return m_Body
        End Get
    End Property
    Public ReadOnly Property HTMLBody() As String
        Get
            Return m_HTMLBody
        End Get
    End Property
    Public ReadOnly Property OutlookVersion() As String
        Get
            Return m_OutlookVersion
        End Get
    End Property
    Public ReadOnly Property WindowsVersion() As String
        Get
            Return m_WindowsVersion
        End Get
    End Property
    ''' <summary>
    ''' Conversation is filled from the custom property named "InternalID", not from one named
    ''' Conversation.
    ''' </summary>
    Public ReadOnly Property Conversation() As String
        Get
            Return m_Conversation
        End Get
    End Property
    Public ReadOnly Property Location() As String
        Get
            Return m_Location
        End Get
    End Property

    ''' <summary>
    ''' Returns True after reading the file. It returns False, with ErrorMessage set, when the file
    ''' is missing, the reader is absent or any step throws.
    ''' </summary>
    Public Function ReadProperties(ByVal FullName As String) As Boolean
        Try
            Dim propertyValue As String
            Dim propertyName As String
            Dim bodycontentList As New List(Of String)
            Dim htmlbodycontentList As New List(Of String)
            ClearErr()
            ' This early return happens before ClearProperties, so the fields still hold the
            ' previous file's values.
            If IO.File.Exists(FullName) = False Then
                m_ErrorMsg = "File not found: '" + FullName + "'"
                Return False
            End If
            ' Closing first releases any file left open, and Close(False) saves nothing. The True
            ' argument opens the new file read-only.
            If PropReader() IsNot Nothing Then
                PropReader().Close(False)
                PropReader().Open(FullName, True, dsoFileOpenOptions.dsoOptionDefault)
                m_DocProps = Library.PropReader().SummaryProperties
            End If
            ' When PropReader returned Nothing, m_DocProps is still Nothing from the previous
            ' Finally block, so this check reports the failure.
            If m_DocProps Is Nothing Then
                m_ErrorMsg = "DocProps not instantiated for file: '" + FullName + "'"
                Return False
            End If
            ClearProperties()
            With m_DocProps
                m_Title = .Title
                m_Subject = .Subject
                m_Author = .Author
                m_Comments = .Comments
            End With
            If Library.PropReader() IsNot Nothing Then
                m_CustProps = Library.PropReader().CustomProperties
            End If
            If m_CustProps IsNot Nothing Then
                ' A file with zero custom properties skips the loop, and the mail fields stay
                ' empty.
                For i As Integer = 0 To m_CustProps.Count - 1
                    propertyName = m_CustProps.Item(i).Name
                    ' ToString turns any value type into text, such as a number or a date.
                    propertyValue = m_CustProps.Item(i).Value.ToString
                    Select Case propertyName
                        Case "To"
                            m_To = propertyValue
                        Case "CC"
                            m_CC = propertyValue
                        Case "BCC"
                            m_BCC = propertyValue
                        Case "From"
                            m_From = propertyValue
                        Case "Attachments"
                            m_Attachments = propertyValue
                        Case "MailToFile"
                            m_MailToFile = propertyValue
                        Case "MailID"
                            m_MailID = propertyValue
                        ' The stored name contains a slash, so it differs from the InOut property
                        ' name.
                        Case "In/Out"
                            m_InOut = propertyValue
                        Case "Ref"
                            m_Ref = propertyValue
                        Case "Outlook Version"
                            m_OutlookVersion = propertyValue
                        Case "Windows Version"
                            m_WindowsVersion = propertyValue
                        Case "InternalID"
                            m_Conversation = propertyValue
                        Case "Location"
                            m_Location = propertyValue
                        Case Else
                            ' Len > 4 excludes a property named just "Body". Like without
                            ' wildcards compares the first four characters as a whole. "HTMLBody2"
                            ' starts with "HTML", so it goes only to the HTML list below.
                            If Len(propertyName) > 4 Then
                                If Left(propertyName, 4) Like "Body" Then '#4 to deal with body0....body9 properties
                                    bodycontentList.Add(propertyValue)
                                End If
                            End If
                            If Len(propertyName) > 8 Then
                                If Left(propertyName, 8) Like "HTMLBody" Then
                                    htmlbodycontentList.Add(propertyValue)
                                End If
                            End If
                    End Select
                Next
                ' Parts are appended starting from the last one collected. If Body0 = "ab" is
                ' enumerated before Body1 = "cd", m_Body becomes "cdab".
                For i As Integer = bodycontentList.Count - 1 To 0 Step -1
                    m_Body += bodycontentList(i)
                Next
                For i As Integer = htmlbodycontentList.Count - 1 To 0 Step -1
                    m_HTMLBody += htmlbodycontentList(i)
                Next
            End If
            ' The reader is closed after a successful read, so no file stays open between calls.
            If Library.PropReader() IsNot Nothing Then
                PropReader().Close(False)
            End If
            Return True

        Catch ex As Exception
            ' The message is the exception's HResult in decimal, then a colon and the exception
            ' text.
            m_ErrorMsg = ex.HResult.ToString & ": " & ex.Message()
            Logger.Error_("ReadProperties", m_ErrorMsg)
            ' The reader is also closed on failure, so a file that fails to read is not left open.
            If PropReader() IsNot Nothing Then PropReader().Close(False)
            Return False
        Finally
            ' Finally also runs after each Return inside the Try, including the early ones, so
            ' both fields are always Nothing when the method ends.
            m_CustProps = Nothing 'enables garbage collection
            m_DocProps = Nothing 'enables garbage collection
        End Try
    End Function
End Class
