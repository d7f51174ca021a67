''' <summary>
''' Holds the fields of one dialer communication record: queue and call timing, appointment details,
''' family contact and address data, clinic details, and update and version stamps. Every property
''' except ApptType is a plain get/set over its own field, with no validation, conversion or
''' cross-checking. Dates and times come in several forms: a Date, Integers, split year/month/day
''' Integers and Strings. The class never reconciles these forms with each other, so whoever fills
''' the record must keep them consistent.
''' </summary>
Public Class AutoDialerCommunication
    Inherits ModelBase


    ''' <summary>
    ''' QueueID, like every Integer field here, reads 0 until set, so an unset key cannot be told
    ''' apart from an explicit 0.
    ''' </summary>
    Private m_QueueID As Integer
    ''' <summary>
    ''' DateOfCall is a Date and reads Date.MinValue until assigned. The time of the call is kept
    ''' apart in the Integer TimeOfCall, so the caller must combine the two.
    ''' </summary>
    Private m_DateOfCall As Date
    Private m_TimeOfCall As Integer
    ''' <summary>
    ''' String fields default to Nothing until set, so code that reads them should handle Nothing
    ''' for any property the loader did not fill.
    ''' </summary>
    Private m_WicID As String
    Private m_ParentFirstName As String
    Private m_Resched As Integer
    Private m_SlotInf As Integer
    ''' <summary>
    ''' Blocked, Site, Showed and HiPriority are Strings rather than Booleans; the class stores
    ''' whatever text it is given and does not interpret or check it.
    ''' </summary>
    Private m_Blocked As String
    Private m_Site As String
    Private m_Showed As String
    Private m_HiPriority As String
    Private m_PayID As String
    ''' <summary>
    ''' ApptNumber is an Integer and ApptEndTime below is a String; neither is related to the split
    ''' appointment date fields.
    ''' </summary>
    Private m_ApptNumber As Integer
    Private m_IMMflg As String
    Private m_Comment As String
    ''' <summary>
    ''' Slots and HiSlots are separate Integers, and nothing here enforces any relation between
    ''' them.
    ''' </summary>
    Private m_Slots As Integer
    Private m_ApptEndTime As String
    Private m_HiSlots As Integer
    ''' <summary>
    ''' TimeInt, SLfrom and SLto are stored independently. SLfrom and SLto are Strings, so any range
    ''' comparison between them is left to the caller.
    ''' </summary>
    Private m_TimeInt As Integer
    Private m_SLfrom As String
    Private m_SLto As String
    ''' <summary>
    ''' Priority is an Integer and is not derived from the String HiPriority, so the two can
    ''' disagree.
    ''' </summary>
    Private m_Priority As Integer
    Private m_PhoneID As String
    ''' <summary>
    ''' The update and version stamps are all Strings, so no date or time parsing happens when they
    ''' are set.
    ''' </summary>
    Private m_UpdateUser As String
    Private m_UpdateDate As String
    Private m_UpdateTime As String
    Private m_VersionDate As String
    Private m_VersionUser As String
    ''' <summary>
    ''' ASCIIFlag, PickUp, Time2 and WicCond are Strings passed through unchanged.
    ''' </summary>
    Private m_ASCIIFlag As String
    Private m_PickUp As String
    Private m_Time2 As String
    Private m_WicCond As String
    Private m_FirstName As String
    Private m_LastName As String
    ''' <summary>
    ''' FamilyID is an Integer. The family name, phone and address fields are stored separately and
    ''' are not looked up from it.
    ''' </summary>
    Private m_FamilyID As Integer
    ''' <summary>
    ''' The appointment date is held as three Integers plus a String time. Nothing checks that they
    ''' form a valid calendar date, and each stays 0 until set.
    ''' </summary>
    Private m_AppointmentYear As Integer
    Private m_AppointmentMonth As Integer
    Private m_AppointmentDay As Integer
    Private m_AppointmentTime As String
    ''' <summary>
    ''' Backs the ISHighRisk property; the value is a String, not a Boolean.
    ''' </summary>
    Private m_IsHighRisk As String
    ''' <summary>
    ''' Home, mobile and work phones are free-text Strings with no format applied.
    ''' </summary>
    Private m_HomePhone As String
    Private m_MobilePhone As String
    Private m_WorkPhone As String
    Private m_FamilyMailingAddress As String
    Private m_FamilyCity As String
    Private m_FamilyState As String
    Private m_FamilyZip As String
    Private m_FamilyEmail As String
    ''' <summary>
    ''' ClinicID and the clinic name, address, phone and email are set separately; assigning
    ''' ClinicID does not refresh the other clinic fields.
    ''' </summary>
    Private m_ClinicID As Integer
    Private m_ClinicName As String
    Private m_ClinicAddress As String
    Private m_ClinicPhone As String
    Private m_ClinicEmail As String
    Private m_ApartmentNumber As String
    Private m_PhoneInd As String
    ''' <summary>
    ''' Partfn, NLfrom, NLto, NINDFIS and FamSize are Strings stored as given; FamSize is text, not
    ''' a number.
    ''' </summary>
    Private m_Partfn As String
    Private m_NLfrom As String
    Private m_NLto As String
    Private m_NINDFIS As String
    Private m_FamSize As String

    ''' <summary>
    ''' LanguageSpoken is stored as given, and nothing here changes behaviour based on its value.
    ''' </summary>
    Private m_LanguageSpoken As String

    ''' <summary>
    ''' ApartmentNumber and the three properties after it store their values in underscore-prefixed
    ''' fields, each declared right after its property, unlike the m_-prefixed fields above.
    ''' </summary>
    Public Property ApartmentNumber() As String
        Get
            Return _ApartmentNumber
        End Get
        Set(ByVal value As String)
            _ApartmentNumber = value
        End Set
    End Property
    Private _ApartmentNumber As String

    ''' <summary>
    ''' AppointmentType can be set per instance and is independent of the read-only ApptType.
    ''' </summary>
    Public Property AppointmentType() As String
        Get
            Return _AppointmentType
        End Get
        Set(ByVal value As String)
            _AppointmentType = value
        End Set
    End Property
    Private _AppointmentType As String

    ''' <summary>
    ''' ApptDate is a String kept apart from AppointmentYear, AppointmentMonth and AppointmentDay.
    ''' Setting one never updates the others, so a loader must fill both forms if both are read.
    ''' </summary>
    Public Property ApptDate() As String
        Get
            Return _ApptDate
        End Get
        Set(ByVal value As String)
            _ApptDate = value
        End Set
    End Property
    Private _ApptDate As String

    ''' <summary>
    ''' CommunicationTypeID reads 0 until assigned, and the class does not check it against any list
    ''' of types.
    ''' </summary>
    Public Property CommunicationTypeID() As Integer
        Get
            Return _CommunicationTypeID
        End Get
        Set(ByVal value As Integer)
            _CommunicationTypeID = value
        End Set
    End Property
    Private _CommunicationTypeID As Integer

    Public Property QueueID() As Integer
        Get
            Return m_QueueID
        End Get
        Set(ByVal value As Integer)
            m_QueueID = value
        End Set
    End Property
    Public Property DateOfCall() As Date
        Get
            Return m_DateOfCall
        End Get
        Set(ByVal value As Date)
            m_DateOfCall = value
        End Set
    End Property
    Public Property TimeOfCall() As Integer
        Get
            Return m_TimeOfCall
        End Get
        Set(ByVal value As Integer)
            m_TimeOfCall = value
        End Set
    End Property
    Public Property WicID() As String
        Get
            Return m_WicID
        End Get
        Set(ByVal value As String)
            m_WicID = value
        End Set
    End Property
    Public Property ParentFirstName() As String
        Get
            Return m_ParentFirstName
        End Get
        Set(ByVal value As String)
            m_ParentFirstName = value
        End Set
    End Property
    Public Property Resched() As Integer
        Get
            Return m_Resched
        End Get
        Set(ByVal value As Integer)
            m_Resched = value
        End Set
    End Property
    Public Property SlotInf() As Integer
        Get
            Return m_SlotInf
        End Get
        Set(ByVal value As Integer)
            m_SlotInf = value
        End Set
    End Property
    Public Property Blocked() As String
        Get
            Return m_Blocked
        End Get
        Set(ByVal value As String)
            m_Blocked = value
        End Set
    End Property
    Public Property Site() As String
        Get
            Return m_Site
        End Get
        Set(ByVal value As String)
            m_Site = value
        End Set
    End Property
    Public Property Showed() As String
        Get
            Return m_Showed
        End Get
        Set(ByVal value As String)
            m_Showed = value
        End Set
    End Property
    Public Property HiPriority() As String
        Get
            Return m_HiPriority
        End Get
        Set(ByVal value As String)
            m_HiPriority = value
        End Set
    End Property
    Public Property PayID() As String
        Get
            Return m_PayID
        End Get
        Set(ByVal value As String)
            m_PayID = value
        End Set
    End Property
    Public Property ApptNumber() As Integer
        Get
            Return m_ApptNumber
        End Get
        Set(ByVal value As Integer)
            m_ApptNumber = value
        End Set
    End Property
    Public Property IMMflg() As String
        Get
            Return m_IMMflg
        End Get
        Set(ByVal value As String)
            m_IMMflg = value
        End Set
    End Property
    Public Property Comment() As String
        Get
            Return m_Comment
        End Get
        Set(ByVal value As String)
            m_Comment = value
        End Set
    End Property
    Public Property Slots() As Integer
        Get
            Return m_Slots
        End Get
        Set(ByVal value As Integer)
            m_Slots = value
        End Set
    End Property
    Public Property ApptEndTime() As String
        Get
            Return m_ApptEndTime
        End Get
        Set(ByVal value As String)
            m_ApptEndTime = value
        End Set
    End Property
    Public Property HiSlots() As Integer
        Get
            Return m_HiSlots
        End Get
        Set(ByVal value As Integer)
            m_HiSlots = value
        End Set
    End Property
    Public Property TimeInt() As Integer
        Get
            Return m_TimeInt
        End Get
        Set(ByVal value As Integer)
            m_TimeInt = value
        End Set
    End Property
    Public Property SLfrom() As String
        Get
            Return m_SLfrom
        End Get
        Set(ByVal value As String)
            m_SLfrom = value
        End Set
    End Property
    Public Property SLto() As String
        Get
            Return m_SLto
        End Get
        Set(ByVal value As String)
            m_SLto = value
        End Set
    End Property
    ''' <summary>
    ''' Has no backing field or setter, so every instance reports "C", and changing this literal
    ''' changes the value for all records.
    ''' </summary>
    Public ReadOnly Property ApptType() As String
        Get
            Return "C"
        End Get
    End Property
    Public Property Priority() As Integer
        Get
            Return m_Priority
        End Get
        Set(ByVal value As Integer)
            m_Priority = value
        End Set
    End Property
    Public Property PhoneID() As String
        Get
            Return m_PhoneID
        End Get
        Set(ByVal value As String)
            m_PhoneID = value
        End Set
    End Property
    Public Property UpdateUser() As String
        Get
            Return m_UpdateUser
        End Get
        Set(ByVal value As String)
            m_UpdateUser = value
        End Set
    End Property
    Public Property UpdateDate() As String
        Get
            Return m_UpdateDate
        End Get
        Set(ByVal value As String)
            m_UpdateDate = value
        End Set
    End Property
    Public Property UpdateTime() As String
        Get
            Return m_UpdateTime
        End Get
        Set(ByVal value As String)
            m_UpdateTime = value
        End Set
    End Property
    Public Property VersionDate() As String
        Get
            Return m_VersionDate
        End Get
        Set(ByVal value As String)
            m_VersionDate = value
        End Set
    End Property
    Public Property VersionUser() As String
        Get
            Return m_VersionUser
        End Get
        Set(ByVal value As String)
            m_VersionUser = value
        End Set
    End Property
    Public Property ASCIIFlag() As String
        Get
            Return m_ASCIIFlag
        End Get
        Set(ByVal value As String)
            m_ASCIIFlag = value
        End Set
    End Property
    Public Property PickUp() As String
        Get
            Return m_PickUp
        End Get
        Set(ByVal value As String)
            m_PickUp = value
        End Set
    End Property
    Public Property Time2() As String
        Get
            Return m_Time2
        End Get
        Set(ByVal value As String)
            m_Time2 = value
        End Set
    End Property
    Public Property WicCond() As String
        Get
            Return m_WicCond
        End Get
        Set(ByVal value As String)
            m_WicCond = value
        End Set
    End Property
    Public Property FirstName() As String
        Get
            Return m_FirstName
        End Get
        Set(ByVal value As String)
            m_FirstName = value
        End Set
    End Property
    Public Property LastName() As String
        Get
            Return m_LastName
        End Get
        Set(ByVal value As String)
            m_LastName = value
        End Set
    End Property
    Public Property FamilyID() As Integer
        Get
            Return m_FamilyID
        End Get
        Set(ByVal value As Integer)
            m_FamilyID = value
        End Set
    End Property
    Public Property AppointmentYear() As Integer
        Get
            Return m_AppointmentYear
        End Get
        Set(ByVal value As Integer)
            m_AppointmentYear = value
        End Set
    End Property
    Public Property AppointmentMonth() As Integer
        Get
            Return m_AppointmentMonth
        End Get
        Set(ByVal value As Integer)
            m_AppointmentMonth = value
        End Set
    End Property
    Public Property AppointmentDay() As Integer
        Get
            Return m_AppointmentDay
        End Get
        Set(ByVal value As Integer)
            m_AppointmentDay = value
        End Set
    End Property
    Public Property AppointmentTime() As String
        Get
            Return m_AppointmentTime
        End Get
        Set(ByVal value As String)
            m_AppointmentTime = value
        End Set
    End Property
    ''' <summary>
    ''' Returns m_IsHighRisk as a String, so callers comparing it must use the exact text the loader
    ''' stored.
    ''' </summary>
    Public Property ISHighRisk() As String
        Get
            Return m_IsHighRisk
        End Get
        Set(ByVal value As String)
            m_IsHighRisk = value
        End Set
    End Property
    Public Property HomePhone() As String
        Get
            Return m_HomePhone
        End Get
        Set(ByVal value As String)
            m_HomePhone = value
        End Set
    End Property
    Public Property MobilePhone() As String
        Get
            Return m_MobilePhone
        End Get
        Set(ByVal value As String)
            m_MobilePhone = value
        End Set
    End Property
    Public Property WorkPhone() As String
        Get
            Return m_WorkPhone
        End Get
        Set(ByVal value As String)
            m_WorkPhone = value
        End Set
    End Property
    Public Property FamilyMailingAddress() As String
        Get
            Return m_FamilyMailingAddress
        End Get
        Set(ByVal value As String)
            m_FamilyMailingAddress = value
        End Set
    End Property
    Public Property FamilyCity() As String
        Get
            Return m_FamilyCity
        End Get
        Set(ByVal value As String)
            m_FamilyCity = value
        End Set
    End Property
    Public Property FamilyState() As String
        Get
            Return m_FamilyState
        End Get
        Set(ByVal value As String)
            m_FamilyState = value
        End Set
    End Property
    Public Property FamilyZip() As String
        Get
            Return m_FamilyZip
        End Get
        Set(ByVal value As String)
            m_FamilyZip = value
        End Set
    End Property
    Public Property FamilyEmail() As String
        Get
            Return m_FamilyEmail
        End Get
        Set(ByVal value As String)
            m_FamilyEmail = value
        End Set
    End Property
    Public Property ClinicID() As Integer
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer)
            m_ClinicID = value
        End Set
    End Property
    Public Property ClinicName() As String
        Get
            Return m_ClinicName
        End Get
        Set(ByVal value As String)
            m_ClinicName = value
        End Set
    End Property
    Public Property ClinicAddress() As String
        Get
            Return m_ClinicAddress
        End Get
        Set(ByVal value As String)
            m_ClinicAddress = value
        End Set
    End Property
    Public Property ClinicPhone() As String
        Get
            Return m_ClinicPhone
        End Get
        Set(ByVal value As String)
            m_ClinicPhone = value
        End Set
    End Property
    Public Property ClinicEmail() As String
        Get
            Return m_ClinicEmail
        End Get
        Set(ByVal value As String)
            m_ClinicEmail = value
        End Set
    End Property
    Public Property PhoneInd() As String
        Get
            Return m_PhoneInd
        End Get
        Set(ByVal value As String)
            m_PhoneInd = value
        End Set
    End Property
    Public Property Partfn() As String
        Get
            Return m_Partfn
        End Get
        Set(ByVal value As String)
            m_Partfn = value
        End Set
    End Property
    Public Property NLfrom() As String
        Get
            Return m_NLfrom
        End Get
        Set(ByVal value As String)
            m_NLfrom = value
        End Set
    End Property
    Public Property NLto() As String
        Get
            Return m_NLto
        End Get
        Set(ByVal value As String)
            m_NLto = value
        End Set
    End Property
    Public Property NINDFIS() As String
        Get
            Return m_NINDFIS
        End Get
        Set(ByVal value As String)
            m_NINDFIS = value
        End Set
    End Property
    Public Property FamSize() As String
        Get
            Return m_FamSize
        End Get
        Set(ByVal value As String)
            m_FamSize = value
        End Set
    End Property

    Public Property LanguageSpoken() As String
        Get
            Return m_LanguageSpoken
        End Get
        Set(ByVal value As String)
            m_LanguageSpoken = value
        End Set
    End Property


    ''' <summary>
    ''' Sets nothing. A new instance has Nothing in every String, 0 in every Integer and
    ''' Date.MinValue in DateOfCall until its properties are assigned.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
