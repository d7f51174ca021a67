' Represents one individual's place on a clinic wait list, carrying contact details, priority and
' risk data, notification history and the dates that end the wait. Status is worked out on each
' read from CertificationDate and RemovalDate rather than stored, and Age is worked out from
' DateOfBirth and today's date. The termination reason is kept as an ID and looked up from the
' loaded configuration on first read. The cached object is dropped whenever the ID changes.
' Loading, saving, searching, notifying and activating are passed straight to the certification
' data service from DataServicesFactory, and Save also writes the returned ID onto the instance.
Imports System.Runtime.Serialization
Imports Microsoft.VisualBasic
Imports Tormevo.Model.Lookup

<DataContract()>
Partial Public Class WaitList
    Inherits ModelBase

    ''' <summary>
    ''' Every field keeps its default here, so a new instance reads Status as Waiting and Age as
    ''' Nothing until dates are set.
    ''' </summary>
    Public Sub New()
        'LINQ DTO
    End Sub

#Region "Properties"
    Private _CertificationID As Integer
    <DataMember()>
    Public Property CertificationID As Integer
        Get
            Return _CertificationID
        End Get
        Set(value As Integer)
            _CertificationID = value
        End Set
    End Property

    Private _CommunicationQueueID As Integer?
    <DataMember()>
    Public Property CommunicationQueueID As Integer?
        Get
            Return _CommunicationQueueID
        End Get
        Set(value As Integer?)
            _CommunicationQueueID = value
        End Set
    End Property

    ''' <summary>
    ''' Not a DataMember, so a receiver recomputes it from the two dates. CertificationDate wins
    ''' over RemovalDate: both set gives Certified, only RemovalDate gives Removed, and neither
    ''' gives Waiting.
    ''' </summary>
    Public ReadOnly Property Status As WaitListStatus
        Get
            If RemovalDate Is Nothing And CertificationDate Is Nothing Then
                Return WaitListStatus.Waiting
            ElseIf CertificationDate IsNot Nothing Then
                Return WaitListStatus.Certified
            Else
                Return WaitListStatus.Removed
            End If
        End Get

    End Property

    ''' <summary>
    ''' The date of entry onto the list; Status does not consider it.
    ''' </summary>
    Private _WaitListAddDate As Date
    <DataMember()>
    Public Property WaitListAddDate As Date
        Get
            Return _WaitListAddDate
        End Get
        Set(value As Date)
            _WaitListAddDate = value
        End Set
    End Property
    
    Private _IndividualID As Integer
    <DataMember()>
    Public Property IndividualID As Integer
        Get
            Return _IndividualID
        End Get
        Set(value As Integer)
            _IndividualID = value
        End Set
    End Property
    
    Private _IndividualName As String
    <DataMember()>
    Public Property IndividualName As String
        Get
            Return _IndividualName
        End Get
        Set(value As String)
            _IndividualName = value
        End Set
    End Property
    
    Private _ClinicID As Integer
    <DataMember()>
    Public Property ClinicID As Integer
        Get
            Return _ClinicID
        End Get
        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property
    
    Private _WicCategory As WICCategory
    <DataMember()>
    Public Property WicCategory As WICCategory
        Get
            Return _WicCategory
        End Get
        Set(value As WICCategory)
            _WicCategory = value
        End Set
    End Property
    
    Private _DateOfBirth As Date?
    <DataMember()>
    Public Property DateOfBirth As Date?
        Get
            Return _DateOfBirth
        End Get
        Set(value As Date?)
            _DateOfBirth = value
        End Set
    End Property
    
    Private _Priority As PriorityLevel
    <DataMember()>
    Public Property Priority As PriorityLevel
        Get
            Return _Priority
        End Get
        Set(value As PriorityLevel)
            _Priority = value
        End Set
    End Property
    
    Private _IsVoc As Boolean
    <DataMember()>
    Public Property IsVoc As Boolean
        Get
            Return _IsVoc
        End Get
        Set(value As Boolean)
            _IsVoc = value
        End Set
    End Property
    
    Private _IsHighRisk As Boolean
    <DataMember()>
    Public Property IsHighRisk As Boolean
        Get
            Return _IsHighRisk
        End Get
        Set(value As Boolean)
            _IsHighRisk = value
        End Set
    End Property
    
    Private _RiskScore As Integer?
    <DataMember()>
    Public Property RiskScore As Integer?
        Get
            Return _RiskScore
        End Get
        Set(value As Integer?)
            _RiskScore = value
        End Set
    End Property

    Private _ParentGuardianName As String
    <DataMember()>
    Public Property ParentGuardianName As String
        Get
            Return _ParentGuardianName
        End Get
        Set(value As String)
            _ParentGuardianName = value
        End Set
    End Property

    Private _Address As String
    <DataMember()>
    Public Property Address As String
        Get
            Return _Address
        End Get
        Set(value As String)
            _Address = value
        End Set
    End Property

    Private _Phone As String
    <DataMember()>
    Public Property Phone As String
        Get
            Return _Phone
        End Get
        Set(value As String)
            _Phone = value
        End Set
    End Property

    Private _Email As String
    <DataMember()>
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property

    Private _IsNotificationQueued As Boolean
    <DataMember()>
    Public Property IsNotificationQueued As Boolean
        Get
            Return _IsNotificationQueued
        End Get
        Set(value As Boolean)
            _IsNotificationQueued = value
        End Set
    End Property

    Private _LastNotificationDate As Date?
    <DataMember()>
    Public Property LastNotificationDate As Date?
        Get
            Return _LastNotificationDate
        End Get
        Set(value As Date?)
            _LastNotificationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Three separate nullable flags record the channels of the last notification; nothing here
    ''' ties them to LastNotificationDate or to each other.
    ''' </summary>
    Private _LastNotificationIsMail As Boolean?
    <DataMember()>
    Public Property LastNotificationIsMail As Boolean?
        Get
            Return _LastNotificationIsMail
        End Get
        Set(value As Boolean?)
            _LastNotificationIsMail = value
        End Set
    End Property

    Private _LastNotificationIsPhone As Boolean?
    <DataMember()>
    Public Property LastNotificationIsPhone As Boolean?
        Get
            Return _LastNotificationIsPhone
        End Get
        Set(value As Boolean?)
            _LastNotificationIsPhone = value
        End Set
    End Property

    Private _LastNotificationIsEmail As Boolean?
    <DataMember()>
    Public Property LastNotificationIsEmail As Boolean?
        Get
            Return _LastNotificationIsEmail
        End Get
        Set(value As Boolean?)
            _LastNotificationIsEmail = value
        End Set
    End Property

    Private _CertificationDate As Date?
    <DataMember()>
    Public Property CertificationDate As Date?
        Get
            Return _CertificationDate
        End Get
        Set(value As Date?)
            _CertificationDate = value
        End Set
    End Property

    Private _RemovalDate As Date?
    <DataMember()>
    Public Property RemovalDate As Date?
        Get
            Return _RemovalDate
        End Get
        Set(value As Date?)
            _RemovalDate = value
        End Set
    End Property

    Private _RemovalAppUserID As Integer?
    <DataMember()>
    Public Property RemovalAppUserID As Integer?
        Get
            Return _RemovalAppUserID
        End Get
        Set(value As Integer?)
            _RemovalAppUserID = value
        End Set
    End Property

    Private m_lkCertificationTerminationReasonID As Integer?
    <DataMember()>
    Public Property lkCertificationTerminationReasonID As Integer?
        Get
            Return m_lkCertificationTerminationReasonID
        End Get
        Set(value As Integer?)
            ' Assigning the same ID changes nothing and keeps the cache. A different ID, including
            ' Nothing, drops the cached reason, so the next read of CertificationTerminationReason
            ' looks it up again.
            If m_lkCertificationTerminationReasonID.Equals(value) = False Then
                m_lkCertificationTerminationReasonID = value
                m_CertificationTerminationReason = Nothing
            End If
        End Set
    End Property

    Private m_CertificationTerminationReason As CertificationTerminationReason
    Public Property CertificationTerminationReason As CertificationTerminationReason
        Get
            ' Looks up the reason only when nothing is cached and an ID is set. SingleOrDefault
            ' yields Nothing when no configured reason has that ID, and in that case the lookup
            ' repeats on every read. It throws if more than one reason has that ID.
            If m_CertificationTerminationReason Is Nothing And lkCertificationTerminationReasonID.HasValue = True Then
                m_CertificationTerminationReason = (From e In Configuration.Current.CertificationTerminationReasons Where e.ID = lkCertificationTerminationReasonID.Value).SingleOrDefault()
            End If
            Return m_CertificationTerminationReason
        End Get
        Set(value As CertificationTerminationReason)
            ' Writes the backing field directly rather than through
            ' lkCertificationTerminationReasonID, so the object just assigned stays cached, and
            ' Nothing clears the ID too. Only the ID is a DataMember, so after transfer the object
            ' is looked up again from configuration.
            m_CertificationTerminationReason = value
            If m_CertificationTerminationReason IsNot Nothing Then
                m_lkCertificationTerminationReasonID = value.ID
            Else
                m_lkCertificationTerminationReasonID = Nothing
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Completed years of age as of today. Returns Nothing when DateOfBirth is unknown.
    ''' </summary>
    Public ReadOnly Property Age As Integer?
        Get
            If DateOfBirth IsNot Nothing Then
                ' DateDiff by year counts the calendar-year boundaries crossed, which overstates
                ' the age until the birthday comes round. Example: someone born in August, with
                ' today in March nine calendar years later, gets 9 from DateDiff. The ninth
                ' birthday in August is still ahead, so 8 is returned. Both dates use the date
                ' part only.
                Dim years = CType(DateDiff(DateInterval.Year, DateOfBirth.Value, TormevoDate.Today.Date), Integer)
                Return If(DateOfBirth.Value.AddYears(years) > TormevoDate.Today.Date, years - 1, years)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function Save() As Integer
        ' The ID the service returns replaces the inherited ID on this instance, and the same
        ' value is returned.
        ID = DataServicesFactory.GetCertificationDataService.SaveWaitList(Me)
        Return ID
    End Function

    ''' <summary>
    ''' Each shared method fetches the certification data service from DataServicesFactory on every
    ''' call and returns its result unchanged; no checking or caching happens here.
    ''' </summary>
    Public Shared Function GetByID(ByVal waitListID As Integer) As WaitList
        Return DataServicesFactory.GetCertificationDataService.GetWaitListByID(waitListID)
    End Function

    ''' <summary>
    ''' firstName, lastName and the nullable status are passed through as given; how blank or
    ''' Nothing values filter the list is decided by the service.
    ''' </summary>
    Public Shared Function GetAllWithExtendedProperties(ByVal clinicID As Integer, ByVal firstName As String, ByVal lastName As String, ByVal waitListStatus As WaitListStatus?) As List(Of WaitList)
        Return DataServicesFactory.GetCertificationDataService.GetWaitListWithExtendedProperties(clinicID, firstName, lastName, waitListStatus)
    End Function

    Public Shared Function IsIndividualOnWaitList(ByVal individualID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService.IsIndividualOnWaitList(individualID)
    End Function

    Public Shared Sub NotifyForAppointment(ByVal waitListID As Integer)
        DataServicesFactory.GetCertificationDataService.WaitListNotifyForAppointment(waitListID)
    End Sub

    Public Shared Sub Activate(ByVal waitListID As Integer)
        DataServicesFactory.GetCertificationDataService.WaitListActivate(waitListID)
    End Sub
End Class
