' Describes one call-list rule: where it applies (state agency, local agency, clinic), its
' effective date, its priority level, its WIC category and age, and whether it is active. The
' class holds no matching logic of its own. Its shared methods and Save pass values to the
' certification data service, which does the matching, conflict checking and storage. Save writes
' the returned key back into ID.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class CallListCriteria
    Inherits ModelBase

#Region "Properties"

    <DataMember()> _
    Public Property EffectiveDate As Date
        Get
            Return _EffectiveDate
        End Get
        Set(value As Date)
            _EffectiveDate = value
        End Set
    End Property
    Private _EffectiveDate As Date

    ''' <summary>
    ''' The three location IDs are nullable, so a rule can leave any of them unset; they are
    ''' forwarded to the repeat check unchanged.
    ''' </summary>
    <DataMember()> _
    Public Property StateAgencyID As Integer?
        Get
            Return _StateAgencyID
        End Get
        Set(value As Integer?)
            _StateAgencyID = value
        End Set
    End Property
    Private _StateAgencyID As Integer?

    <DataMember()> _
    Public Property LocalAgencyID As Integer?
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer?)
            _LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Integer?

    <DataMember()> _
    Public Property ClinicID As Integer?
        Get
            Return _ClinicID
        End Get
        Set(value As Integer?)
            _ClinicID = value
        End Set
    End Property
    Private _ClinicID As Integer?

    <DataMember()> _
    Public Property PriorityLevelID As Integer?
        Get
            Return _PriorityLevelID
        End Get
        Set(value As Integer?)
            _PriorityLevelID = value
        End Set
    End Property
    Private _PriorityLevelID As Integer?

    ''' <summary>
    ''' Unlike the location and age fields this is not nullable, so an unset category reads as 0.
    ''' </summary>
    <DataMember()> _
    Public Property WICCategoryID As Integer
        Get
            Return _WICCategoryID
        End Get
        Set(value As Integer)
            _WICCategoryID = value
        End Set
    End Property
    Private _WICCategoryID As Integer

    ''' <summary>
    ''' Age is split into year, month and day parts, each nullable, so a rule can give any
    ''' combination of them.
    ''' </summary>
    <DataMember()> _
    Public Property AgeInYear As Integer?
        Get
            Return _AgeInYear
        End Get
        Set(value As Integer?)
            _AgeInYear = value
        End Set
    End Property
    Private _AgeInYear As Integer?

    <DataMember()> _
    Public Property AgeInMonth As Integer?
        Get
            Return _AgeInMonth
        End Get
        Set(value As Integer?)
            _AgeInMonth = value
        End Set
    End Property
    Private _AgeInMonth As Integer?

    <DataMember()> _
    Public Property AgeInDay As Integer?
        Get
            Return _AgeInDay
        End Get
        Set(value As Integer?)
            _AgeInDay = value
        End Set
    End Property
    Private _AgeInDay As Integer?

    <DataMember()> _
    Public Property IsActive As Boolean
        Get
            Return _IsActive
        End Get
        Set(value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

#End Region

#Region "Entity methods based on StoreProcedures"

    Public Shared Function IsCallListActive(clinicID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsCallListActive(clinicID)
    End Function

    ''' <summary>
    ''' Given the item criteria (for example: active or not), it will return a collection of items meet this criteria.
    ''' Usally used for getting a collection for display purpose.
    ''' </summary>
    ''' <param name="includeActive">Specifies whether items with active flag should returned or not.</param>
    ''' <returns>a collection of items meet the criteria.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCallListCriterias(includeActive As Boolean) As List(Of CallListCriteria)
        Return DataServicesFactory.GetCertificationDataService().GetCallListCriterias(includeActive)
    End Function

    Public Shared Function MeetsCallListCriteria(clinicID As Integer, wicCategoryID As Integer, dateOfBirth As Date) As Boolean
        ' Takes a date of birth rather than an age, so the comparison against the age fields
        ' happens in the data service.
        Return DataServicesFactory.GetCertificationDataService().MeetsCallListCriteria(clinicID, wicCategoryID, dateOfBirth)
    End Function

    Public Shared Function DeleteCallListCriteria(CallListCriteriaID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().DeleteCallListCriteria(CallListCriteriaID)
    End Function

    ''' <summary>
    ''' Returns true if there is a conflict of CallListCriterias in which the priority level is repeated for State Agency ID, Local Agency ID, Clinic, EffectiveDate, isForecastModel.
    ''' </summary>
    ''' <returns>True or false</returns>
    ''' <remarks></remarks>
    Public Shared Function CallListCriteriaRepeated(ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?, ByVal EffectiveDate As Date, isForecastModel As Boolean) As Boolean
        ' Always passes False as the last argument of WaitListCriteriaRepeated, so only the five
        ' given values vary between calls. PriorityLevelID is not among the values sent.
        Return DataServicesFactory.GetCertificationDataService().WaitListCriteriaRepeated(StateAgencyID, LocalAgencyID, ClinicID, EffectiveDate, isForecastModel, False)
    End Function

    Public Function Save() As Integer
        ' Same pattern as CallList.Save: the key from SaveOrUpdateCallListCriteria replaces ID and
        ' is returned.
        ID = DataServicesFactory.GetCertificationDataService().SaveOrUpdateCallListCriteria(Me)
        Return Me.ID
    End Function

#End Region
End Class
