''' <summary>
''' Holds the state of one attachment during saving: the names involved, the target path, the
''' timestamp, the save outcome, the inline classification and the underlying Redemption attachment
''' object. It is a plain property bag with no logic of its own. Callers set and read its fields as
''' the save progresses. The two constructors differ only in whether the file name and original name
''' are preset.
''' </summary>
Class M2F_Attachment
	''' <summary>
	''' The values are numbered 0 to 3, so a new instance starts at IODont, the zero value, until a
	''' caller changes Status.
	''' </summary>
	Friend Enum AttachmentSaveIO
		IODont = 0
		IOWant = 1
		IOSaved = 2
		IOError = 3
	End Enum
	''' <summary>
	''' The members are not numbered, so ILUnknown is 0 and is the value every new instance starts
	''' with.
	''' </summary>
	Friend Enum InLineResult
		ILUnknown
		ILIsInline
		ILIsAttachment
		ILError
		ILNew
	End Enum
	Private m_Status As AttachmentSaveIO
	Private m_Filename As String
    Private m_FullName As String
	Private m_OriginalName As String
	Private m_DateTime As DateTime
	Private m_RenameToZip As String
	Private m_InlineStatus As InLineResult
	Private m_DoubleOccurrence As Boolean
	''' <summary>
	''' Stays Nothing until a caller assigns the Redemption attachment that this entry describes.
	''' </summary>
	Private m_AttObject As Redemption.RDOAttachment = Nothing
	''' <summary>
	''' DestinationPath starts as an empty string, while Filename, FullName, OriginalName and
	''' RenameToZip start as Nothing until they are assigned.
	''' </summary>
	Private m_DestinationPath As String = ""
    Private m_Hidden As Boolean = False
    Friend Property Status() As AttachmentSaveIO
		Get
            Return m_Status
        End Get
		Set(ByVal Value As AttachmentSaveIO)
            m_Status = Value
        End Set
	End Property

	Friend Property Filename() As String
		Get
            Return m_Filename
        End Get
		Set(ByVal Value As String)
            m_Filename = Value
        End Set
	End Property
	Friend Property FullName() As String
		Get
            Return m_FullName
        End Get
		Set(ByVal Value As String)
            m_FullName = Value
        End Set
	End Property

	Friend Property OriginalName() As String
		Get
            Return m_OriginalName
        End Get
		Set(ByVal Value As String)
            m_OriginalName = Value
        End Set
	End Property

	Friend Property DestinationPath() As String
		Get
			Return m_DestinationPath
		End Get
		Set(ByVal value As String)
			m_DestinationPath = value
		End Set
	End Property

	Friend Property AttObject() As Redemption.RDOAttachment
		Get
			Return m_AttObject
		End Get
		Set(ByVal value As Redemption.RDOAttachment)
			m_AttObject = value
		End Set
	End Property

	Friend Property DateTime() As DateTime
		Get
            Return m_DateTime
        End Get
		Set(ByVal Value As DateTime)
            m_DateTime = Value
        End Set
	End Property

	Friend Property RenameToZip() As String
		Get
            Return m_RenameToZip
        End Get
		Set(ByVal Value As String)
            m_RenameToZip = Value
        End Set
	End Property
	Friend Property InlineStatus() As InLineResult
		Get
            Return m_InlineStatus
        End Get
		Set(ByVal Value As InLineResult)
            m_InlineStatus = Value
        End Set
	End Property

	Friend Property DoubleOccurrence() As Boolean
		Get
            Return m_DoubleOccurrence
        End Get
		Set(ByVal Value As Boolean)
            m_DoubleOccurrence = Value
        End Set
	End Property

	Friend Property Hidden() As Boolean
		Get
            Return m_Hidden
        End Get
		Set(ByVal Value As Boolean)
            m_Hidden = Value
        End Set
    End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' Sets only the name and the original name; FullName, DestinationPath, Status and the flags
	''' keep their field defaults.
	''' </summary>
	Public Sub New(FileName As String, OriginalName As String)
		Try
			m_Filename = FileName
			m_OriginalName = OriginalName
        Catch ex As Exception

        End Try
    End Sub
End Class
