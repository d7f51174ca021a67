' Holds one client's entry on a clinic's call list. It carries the identifying keys, the removal
' and certification fields that decide the entry's status, and display fields such as name,
' contact details and last-notification flags. Status and Age are computed from those fields on
' every read and are never stored. The removal reason is kept both as an ID and as a looked-up
' object: setting the ID clears the cached object, and reading the object resolves it from the
' configured reason list. Save and the shared methods hand all persistence to the certification
' data service.
Imports System.Runtime.Serialization

Partial Public Class CallList
    Inherits ModelBase

#Region "Properties"

    ''' <summary>
    ''' ID of the clinic where the client is waiting.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property ClinicID() As Integer
        Get
            Return _ClinicID
        End Get
        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property
    Private _ClinicID As Integer

    ''' <summary>
    ''' ID of the client who is waiting.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property IndividualID As Integer
        Get
            Return _IndividualID
        End Get
        Set(value As Integer)
            _IndividualID = value
        End Set
    End Property
    Private _IndividualID As Integer

    ''' <summary>
    ''' ID of the Application in which the client was added to the call list.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property ApplicationID As Integer
        Get
            Return _ApplicationID
        End Get
        Set(value As Integer)
            _ApplicationID = value
        End Set
    End Property
    Private _ApplicationID As Integer


    <DataMember()> _
    Public Property IsVOC As Boolean
        Get
            Return _IsVOC
        End Get
        Set(value As Boolean)
            _IsVOC = value
        End Set
    End Property
    Private _IsVOC As Boolean

    ''' <summary>
    ''' Date the client was added to the call list.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property CallListAddDate As Date
        Get
            Return _CallListAddDate
        End Get
        Set(value As Date)
            _CallListAddDate = value
        End Set
    End Property
    Private _CallListAddDate As Date

    ''' <summary>
    ''' Nullable, so an entry with no queue link carries Nothing here rather than 0.
    ''' </summary>
    <DataMember()> _
    Public Property CommunicationQueueID As Integer?
        Get
            Return _CommunicationQueueID
        End Get
        Set(value As Integer?)
            _CommunicationQueueID = value
        End Set
    End Property
    Private _CommunicationQueueID As Integer?

    ''' <summary>
    ''' ID of the certification that was created for the client if the client has been certified.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property CertificationID As Integer?
        Get
            Return _CertificationID
        End Get
        Set(value As Integer?)
            _CertificationID = value
        End Set
    End Property
    Private _CertificationID As Integer?

    ''' <summary>
    ''' Date the client was removed from the waiting list.  Either (1) held certification appointment (CertificationID populated), or (2) manually removed from list (RemovalReasonID populated.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property RemovalDate As Date?
        Get
            Return _RemovalDate
        End Get
        Set(value As Date?)
            _RemovalDate = value
        End Set
    End Property
    Private _RemovalDate As Date?

    ''' <summary>
    ''' ID of the AppUser that manually removed the client from the waiting list.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property RemovalAppUserID As Integer?
        Get
            Return _RemovalAppUserID
        End Get
        Set(value As Integer?)
            _RemovalAppUserID = value
        End Set
    End Property
    Private _RemovalAppUserID As Integer?

    <DataMember()> _
    Public Property lkWaitListRemovalReasonID As Integer?
        Get
            Return m_lkWaitListRemovalReasonID
        End Get
        Set(ByVal value As Integer?)
            m_lkWaitListRemovalReasonID = value
            ' Dropping the cached object here keeps the pair consistent: without it, RemovalReason
            ' would keep returning the reason for the previous ID after the ID changed.
            m_RemovalReason = Nothing ' Reset the reason.
        End Set
    End Property
    Private m_lkWaitListRemovalReasonID As Integer?

    ''' <summary>
    ''' CertificationID takes precedence over RemovalDate. An entry with both set reads as
    ''' Certified, and one with only RemovalDate reads as Removed. Only an entry with neither set
    ''' reads as Waiting. No backing field exists, so changing either property changes Status at
    ''' once.
    ''' </summary>
    Public ReadOnly Property Status As WaitListStatus
        Get
            If (Not RemovalDate.HasValue And Not CertificationID.HasValue) Then
                Return WaitListStatus.Waiting

            ElseIf (CertificationID.HasValue) Then
                Return WaitListStatus.Certified

            Else
                Return WaitListStatus.Removed

            End If
        End Get
    End Property

    <DataMember()> _
    Public Property IndividualName As String
        Get
            Return _IndividualName
        End Get
        Set(value As String)
            _IndividualName = value
        End Set
    End Property
    Private _IndividualName As String

    <DataMember()> _
    Public Property WicCategory As Lookup.WICCategory
        Get
            Return _WicCategory
        End Get
        Set(value As Lookup.WICCategory)
            _WicCategory = value
        End Set
    End Property
    Private _WicCategory As Lookup.WICCategory

    ''' <summary>
    ''' Nullable; Age returns Nothing whenever this is unset.
    ''' </summary>
    <DataMember()> _
    Public Property DateOfBirth As Date?
        Get
            Return _DateOfBirth
        End Get
        Set(value As Date?)
            _DateOfBirth = value
        End Set
    End Property
    Private _DateOfBirth As Date?

    <DataMember()> _
    Public Property ParentGuardianName As String
        Get
            Return _ParentGuardianName
        End Get
        Set(value As String)
            _ParentGuardianName = value
        End Set
    End Property
    Private _ParentGuardianName As String

    <DataMember()> _
    Public Property Address As String
        Get
            Return _Address
        End Get
        Set(value As String)
            _Address = value
        End Set
    End Property
    Private _Address As String

    <DataMember()> _
    Public Property Phone As String
        Get
            Return _Phone
        End Get
        Set(value As String)
            _Phone = value
        End Set
    End Property
    Private _Phone As String

    <DataMember()> _
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property
    Private _Email As String

    <DataMember()> _
    Public Property IsNotificationQueued As Boolean
        Get
            Return _IsNotificationQueued
        End Get
        Set(value As Boolean)
            _IsNotificationQueued = value
        End Set
    End Property
    Private _IsNotificationQueued As Boolean

    <DataMember()> _
    Public Property LastNotificationDate As Date?
        Get
            Return _LastNotificationDate
        End Get
        Set(value As Date?)
            _LastNotificationDate = value
        End Set
    End Property
    Private _LastNotificationDate As Date?

    ''' <summary>
    ''' The three LastNotificationIs flags are nullable, so an entry can leave all of them Nothing
    ''' rather than False. Callers need HasValue or GetValueOrDefault before testing them.
    ''' </summary>
    <DataMember()> _
    Public Property LastNotificationIsMail As Boolean?
        Get
            Return _LastNotificationIsMail
        End Get
        Set(value As Boolean?)
            _LastNotificationIsMail = value
        End Set
    End Property
    Private _LastNotificationIsMail As Boolean?

    <DataMember()> _
    Public Property LastNotificationIsPhone As Boolean?
        Get
            Return _LastNotificationIsPhone
        End Get
        Set(value As Boolean?)
            _LastNotificationIsPhone = value
        End Set
    End Property
    Private _LastNotificationIsPhone As Boolean?

    <DataMember()> _
    Public Property LastNotificationIsEmail As Boolean?
        Get
            Return _LastNotificationIsEmail
        End Get
        Set(value As Boolean?)
            _LastNotificationIsEmail = value
        End Set
    End Property
    Private _LastNotificationIsEmail As Boolean?
    Public Property RemovalReason As Lookup.WaitListRemovalReason
        Get
            ' The object is resolved lazily from Configuration.Current.WaitListRemovalReasons on
            ' first read and then cached. If no reason has this ID, SingleOrDefault gives Nothing
            ' and the lookup repeats on every read. If two reasons share the ID, SingleOrDefault
            ' throws InvalidOperationException.
            If m_RemovalReason Is Nothing And _
                lkWaitListRemovalReasonID IsNot Nothing Then
                m_RemovalReason = Configuration.Current.WaitListRemovalReasons.Where(Function(e) e.ID = lkWaitListRemovalReasonID.Value).SingleOrDefault
            End If
            Return m_RemovalReason
        End Get
        Set(ByVal value As Lookup.WaitListRemovalReason)
            m_RemovalReason = value
            ' Assigning Nothing clears only the cached object and leaves the ID as it was, so the
            ' next read resolves the reason from that ID again. To clear the reason, set
            ' lkWaitListRemovalReasonID to Nothing instead.
            If value IsNot Nothing Then
                ' Sync the Corresponding ID
                m_lkWaitListRemovalReasonID = value.ID
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache behind RemovalReason, filled by its getter and cleared by the ID setter.
    ''' </summary>
    Private m_RemovalReason As Lookup.WaitListRemovalReason
    ''' <summary>
    '''                Utility Property Age function for entity
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Age() As Integer?
        Get
            ' Counts completed birthdays, so a year is added only once this year's birthday has
            ' been reached. Age is Nothing when DateOfBirth is unknown.
            If (Me.DateOfBirth.HasValue) Then
                ' Today comes from TormevoDate.Today, trimmed with .Date to a whole day so the
                ' birthday comparison below ignores time of day.
                Dim today As Date = TormevoDate.Today.Date
                Dim years As Integer = today.Year - Me.DateOfBirth.Value.Year
                ' Example: someone born on 15 June is checked on 1 March fourteen calendar years
                ' later. years starts at 14, and today moved back 14 years is 1 March of the birth
                ' year. That is before 15 June, so years drops to 13. A 29 February birthday
                ' counts from 1 March in non-leap years, because AddYears lands on 28 February,
                ' which is earlier.
                If Me.DateOfBirth.Value.Date > today.AddYears(-years) Then years -= 1
                Age = years
            Else
                Age = Nothing
            End If
        End Get
    End Property

#End Region



#Region "CallList Entity Methods based on Store Procedures"

    Public Function Save() As Integer
        ' The key returned by CallListSave is copied into ID before being returned, so a new entry
        ' has its ID set on this same object after the call.
        ID = DataServicesFactory.GetCertificationDataService().CallListSave(Me)
        Return Me.ID
    End Function


    Public Shared Function GetByID(callListID As Integer) As CallList
        Return DataServicesFactory.GetCertificationDataService().GetCallListByID(callListID)
    End Function

    Public Shared Function GetAllWithExtendedProperties(clinicID As Integer, firstName As String, lastName As String, callListStatus As WaitListStatus?) As List(Of CallList)
        ' All four filters go to the data service unchanged; how empty names or a Nothing status
        ' are handled is decided there.
        Return DataServicesFactory.GetCertificationDataService().GetCallListWithExtendedProperties(clinicID, firstName, lastName, callListStatus)
    End Function

    Public Shared Function IsIndividualOnCallList(individualID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsIndividualOnCallList(individualID)
    End Function

    Public Shared Sub NotifyForAppointment(callListID As Integer)
        DataServicesFactory.GetCertificationDataService().CallListNotifyForAppointment(callListID)
    End Sub

    ''' <summary>
    ''' Like NotifyForAppointment, this works by ID only. Any CallList already loaded keeps its old
    ''' removal fields and Status until it is fetched again with GetByID.
    ''' </summary>
    Public Shared Sub Remove(callListID As Integer, appUserID As Integer, reasonID As Integer)
        DataServicesFactory.GetCertificationDataService().CallListRemove(callListID, appUserID, reasonID)
    End Sub

#End Region

End Class
