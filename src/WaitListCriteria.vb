' Describes one wait-list criteria setting. Its scope is given by optional state agency, local
' agency and clinic IDs, and it has a date from which it applies. It also holds the priority,
' category, risk and age values it concerns and an IsNoWaitList flag. The properties are plain
' fields with no checks between them. Shared functions and Save hand every lookup, test, delete
' and write to the certification data service from DataServicesFactory and return its answer
' unchanged, so whether criteria are met is decided by that service.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class WaitListCriteria
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        'LINQ DTO
    End Sub
#End Region 'Constructor

#Region "Properties"

    Private _WaitListCriteriaSettingID As Integer
    <DataMember()>
    Public Property WaitListCriteriaSettingID As Integer
        Get
            Return _WaitListCriteriaSettingID
        End Get
        Set(value As Integer)
            _WaitListCriteriaSettingID = value
        End Set
    End Property

    Private _EffectiveDate As Date
    <DataMember()>
    Public Property EffectiveDate As Date
        Get
            Return _EffectiveDate
        End Get
        Set(value As Date)
            _EffectiveDate = value
        End Set
    End Property

    ''' <summary>
    ''' IsNoWaitList and IsActive are separate flags; nothing here derives one from the other.
    ''' </summary>
    Private _IsNoWaitList As Boolean
    <DataMember()>
    Public Property IsNoWaitList As Boolean
        Get
            Return _IsNoWaitList
        End Get
        Set(value As Boolean)
            _IsNoWaitList = value
        End Set
    End Property

    Private _PriorityLevelID As Integer?
    <DataMember()>
    Public Property PriorityLevelID As Integer?
        Get
            Return _PriorityLevelID
        End Get
        Set(value As Integer?)
            _PriorityLevelID = value
        End Set
    End Property

    Private _WICCategoryID As Integer?
    <DataMember()>
    Public Property WICCategoryID As Integer?
        Get
            Return _WICCategoryID
        End Get
        Set(value As Integer?)
            _WICCategoryID = value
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

    ''' <summary>
    ''' Age is held as three separate nullable parts. This class neither combines nor checks them,
    ''' so any of them may be Nothing independently.
    ''' </summary>
    Private _AgeInYear As Integer?
    <DataMember()>
    Public Property AgeInYear As Integer?
        Get
            Return _AgeInYear
        End Get
        Set(value As Integer?)
            _AgeInYear = value
        End Set
    End Property

    Private _AgeInMonth As Integer?
    <DataMember()>
    Public Property AgeInMonth As Integer?
        Get
            Return _AgeInMonth
        End Get
        Set(value As Integer?)
            _AgeInMonth = value
        End Set
    End Property

    Private _AgeInDay As Integer?
    <DataMember()>
    Public Property AgeInDay As Integer?
        Get
            Return _AgeInDay
        End Get
        Set(value As Integer?)
            _AgeInDay = value
        End Set
    End Property

    Private _HighRisk As Boolean?
    <DataMember()>
    Public Property HighRisk As Boolean?
        Get
            Return _HighRisk
        End Get
        Set(value As Boolean?)
            _HighRisk = value
        End Set
    End Property

    ''' <summary>
    ''' The three scope IDs are all nullable and independent; nothing here requires a narrower one
    ''' to belong to a wider one.
    ''' </summary>
    Private _StateAgencyID As Integer?
    <DataMember()>
    Public Property StateAgencyID As Integer?
        Get
            Return _StateAgencyID
        End Get
        Set(value As Integer?)
            _StateAgencyID = value
        End Set
    End Property

    Private _LocalAgencyID As Integer?
    <DataMember()>
    Public Property LocalAgencyID As Integer?
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer?)
            _LocalAgencyID = value
        End Set
    End Property

    Private _ClinicID As Integer?
    <DataMember()>
    Public Property ClinicID As Integer?
        Get
            Return _ClinicID
        End Get
        Set(value As Integer?)
            _ClinicID = value
        End Set
    End Property

    Private _IsActive As Boolean
    <DataMember()>
    Public Property IsActive As Boolean
        Get
            Return _IsActive
        End Get
        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' includeActive is forwarded as is; which rows it selects is up to the service.
    ''' </summary>
    Public Shared Function GetWaitListCriterias(ByVal includeActive As Boolean) As List(Of WaitListCriteria)
        Return DataServicesFactory.GetCertificationDataService().GetWaitListCriterias(includeActive)
    End Function

    ''' <summary>
    ''' Returns the service's Boolean as is; this class does not act on a False result.
    ''' </summary>
    Public Shared Function DeleteWaitListCriteria(ByVal WaitListCriteriaID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().DeleteWaitListCriteria(WaitListCriteriaID)
    End Function

    ''' <summary>
    ''' This overload sends only the clinic and an application ID. The next one sends individual
    ''' values to a separate service method, MeetsWaitListCriteriaByCriteria, with a date of birth
    ''' in place of the three age parts.
    ''' </summary>
    Public Shared Function MeetsWaitListCriteria(ByVal clinicID As Integer, ByVal applicationID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().MeetsWaitListCriteria(clinicID, applicationID)
    End Function

    Public Shared Function MeetsWaitListCriteria(ByVal clinicID As Integer, ByVal priorityLevelID As Integer?, ByVal wicCategoryID As Integer?, ByVal highRisk As Boolean?, ByVal riskScore As Integer?, ByVal dateOfBirth As Date?) As Boolean
        Return DataServicesFactory.GetCertificationDataService().MeetsWaitListCriteriaByCriteria(clinicID, priorityLevelID, wicCategoryID, highRisk, riskScore, dateOfBirth)
    End Function

    Public Shared Function IsWaitListActive(ByVal clinicID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsWaitListActive(clinicID)
    End Function

    Public Shared Function GetWaitListCriteriaByID(ByVal waitListCriteriaId As Integer) As WaitListCriteria
        Return DataServicesFactory.GetCertificationDataService().GetWaitListCriteriaByID(waitListCriteriaId)
    End Function

    Public Shared Function WaitListCriteriaRepeated(ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?, ByVal EffectiveDate As Date, ByVal isForecastModel As Boolean) As Boolean
        ' The sixth argument is always True here, so this method never passes the service any
        ' other value for it; EffectiveDate and isForecastModel pass straight through.
        Return DataServicesFactory.GetCertificationDataService().WaitListCriteriaRepeated(StateAgencyID, LocalAgencyID, ClinicID, EffectiveDate, isForecastModel, True)
    End Function

    Public Function Save() As Integer
        ' The ID the service returns overwrites the inherited ID, so an unsaved instance carries
        ' its new key after the call; the same value is returned.
        ID = DataServicesFactory.GetCertificationDataService.SaveOrUpdateWaitListCriteria(Me)
        Return ID
    End Function
End Class
