Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class WaitListCriteriaSetting
    Inherits ModelBase

#Region "Constructor"
    ''' <summary>
    ''' The constructor sets nothing, so a new instance starts with every Active flag False, every
    ''' Priority Nothing and EffectiveDate at Date.MinValue until a caller or deserializer fills
    ''' them.
    ''' </summary>
    Public Sub New()
        'LINQ DTO
    End Sub
#End Region 'Constructor

#Region "Properties"

    ''' <summary>
    ''' This flag belongs to the setting as a whole and is stored apart from the five per-factor
    ''' Active flags, so turning it off leaves each factor's own flag and Priority as they were.
    ''' </summary>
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

    Private _EffectiveDate As Date
    ''' <summary>
    ''' Not nullable, so an unset effective date is Date.MinValue.
    ''' </summary>
    <DataMember()>
    Public Property EffectiveDate As Date
        Get
            Return _EffectiveDate
        End Get
        Set(value As Date)
            _EffectiveDate = value
        End Set
    End Property

    Private _PriorityLevelActive As Boolean
    ''' <summary>
    ''' Each of the five factors pairs an Active flag with a nullable Priority. The setters
    ''' store them independently, so an active factor can carry no Priority.
    ''' </summary>
    <DataMember()>
    Public Property PriorityLevelActive As Boolean
        Get
            Return _PriorityLevelActive
        End Get
        Set(value As Boolean)
            _PriorityLevelActive = value
        End Set
    End Property

    ''' <summary>
    ''' The setter takes any Integer or Nothing without a range check, so zero, negative and
    ''' duplicate priorities across factors are all kept exactly as given.
    ''' </summary>
    Private _PriorityLevelPriority As Integer?
    <DataMember()>
    Public Property PriorityLevelPriority As Integer?
        Get
            Return _PriorityLevelPriority
        End Get
        Set(value As Integer?)
            _PriorityLevelPriority = value
        End Set
    End Property

    ''' <summary>
    ''' The WIC category pair follows the same pattern as the priority-level pair: the flag and the
    ''' number are separate DataMembers and are serialized independently.
    ''' </summary>
    Private _WICCategoryActive As Boolean
    <DataMember()>
    Public Property WICCategoryActive As Boolean
        Get
            Return _WICCategoryActive
        End Get
        Set(value As Boolean)
            _WICCategoryActive = value
        End Set
    End Property

    Private _WICCategoryPriority As Integer?
    <DataMember()>
    Public Property WICCategoryPriority As Integer?
        Get
            Return _WICCategoryPriority
        End Get
        Set(value As Integer?)
            _WICCategoryPriority = value
        End Set
    End Property

    Private _RiskScoreActive As Boolean
    <DataMember()>
    Public Property RiskScoreActive As Boolean
        Get
            Return _RiskScoreActive
        End Get
        Set(value As Boolean)
            _RiskScoreActive = value
        End Set
    End Property

    ''' <summary>
    ''' A RiskScorePriority can be set while RiskScoreActive is False; this class does not clear or
    ''' ignore the number in that case.
    ''' </summary>
    Private _RiskScorePriority As Integer?
    <DataMember()>
    Public Property RiskScorePriority As Integer?
        Get
            Return _RiskScorePriority
        End Get
        Set(value As Integer?)
            _RiskScorePriority = value
        End Set
    End Property

    Private _AgeActive As Boolean
    <DataMember()>
    Public Property AgeActive As Boolean
        Get
            Return _AgeActive
        End Get
        Set(value As Boolean)
            _AgeActive = value
        End Set
    End Property

    ''' <summary>
    ''' AgePriority, like the other Priority fields, is a nullable Integer, so an unset value
    ''' travels through serialization as null rather than as 0.
    ''' </summary>
    Private _AgePriority As Integer?
    <DataMember()>
    Public Property AgePriority As Integer?
        Get
            Return _AgePriority
        End Get
        Set(value As Integer?)
            _AgePriority = value
        End Set
    End Property

    Private _HighRiskActive As Boolean
    <DataMember()>
    Public Property HighRiskActive As Boolean
        Get
            Return _HighRiskActive
        End Get
        Set(value As Boolean)
            _HighRiskActive = value
        End Set
    End Property

    ''' <summary>
    ''' HighRiskPriority is the last of the five nullable priorities; whatever ordering they express
    ''' is applied outside this class.
    ''' </summary>
    Private _HighRiskPriority As Integer?
    <DataMember()>
    Public Property HighRiskPriority As Integer?
        Get
            Return _HighRiskPriority
        End Get
        Set(value As Integer?)
            _HighRiskPriority = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The service's return value becomes ID, so a first save takes the new key.
    ''' </summary>
    Public Function Save() As Integer
        ' The whole instance is passed in one call, so all twelve property values go to the
        ' service together, and ID is overwritten with the service's result on updates as well as
        ' on first saves.
        ID = DataServicesFactory.GetCertificationDataService.SaveOrUpdateWaitListCriteriaSetting(Me)
        ' The method returns the field it has just assigned, so the caller's return value and the
        ' object's ID always agree.
        Return ID
    End Function

    ''' <summary>
    ''' Takes no argument, so the service alone decides which setting counts as current.
    ''' </summary>
    Public Shared Function GetCurrentWaitListCriteriaSetting() As WaitListCriteriaSetting
        Return DataServicesFactory.GetCertificationDataService().GetCurrentWaitListCriteriaSetting()
    End Function

    ''' <summary>
    ''' Despite its name, the parameter is the setting's integer ID.
    ''' </summary>
    Public Shared Function GetWaitListCriteriaSettingByID(ByVal WaitListCriteriaSetting As Integer) As WaitListCriteriaSetting
        ' The integer goes straight to the service with no check here, so handling of zero or
        ' unknown IDs is left to that call.
        Return DataServicesFactory.GetCertificationDataService().GetWaitListCriteriaSettingByID(WaitListCriteriaSetting)
    End Function
End Class
