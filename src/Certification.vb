Imports System.Runtime.Serialization

''' <summary>
''' One certification period of an individual, with the contacts it was certified on. The cache
''' holds an individual's active certification keyed by the individual's ID. A temporary
''' certification carries a TemporaryEndDate before its full EndDate applies.
''' </summary>
<Serializable()>
<DataContract>
Public Class Certification
    Inherits ModelBase

#Region " Declaration "

    Private m_IndividualID As Integer
    Private m_StartDate As Date
    Private m_EndDate As Date
    Private m_TemporaryEndDate As Date?
    Private m_ctWICCategoryID As Integer
    Private m_ctPriorityLevelID As Integer
    Private m_IsActive As Boolean
    Private m_IsHighRisk As Boolean
    Private m_IsOnWaitList As Boolean
    Private m_PregnancyID As Integer?
    Private m_AnthropometricContactID As Integer?
    Private m_BloodworkContactID As Integer?
    Private m_LeadTestContactID As Integer?
    Private m_RiskContactID As Integer?
    Private m_IncomeContactID As Integer?

    <DataMember()>
    Public Property IndividualID As Integer
        Get
            Return m_IndividualID
        End Get
        Set(value As Integer)
            m_IndividualID = value
        End Set
    End Property

    <DataMember()>
    Public Property StartDate As Date
        Get
            Return m_StartDate
        End Get
        Set(value As Date)
            m_StartDate = value
        End Set
    End Property

    <DataMember()>
    Public Property EndDate As Date
        Get
            Return m_EndDate
        End Get
        Set(value As Date)
            m_EndDate = value
        End Set
    End Property

    ''' <summary>
    ''' Set while the certification is only temporary; it then ends on this date rather than on
    ''' EndDate.
    ''' </summary>
    <DataMember()>
    Public Property TemporaryEndDate As Date?
        Get
            Return m_TemporaryEndDate
        End Get
        Set(value As Date?)
            m_TemporaryEndDate = value
        End Set
    End Property

    ''' <summary>
    ''' The date the certification really ends: TemporaryEndDate when set, otherwise EndDate.
    ''' </summary>
    Public ReadOnly Property TheEffectiveEndDate As Date
        Get
            Return If(m_TemporaryEndDate.HasValue, m_TemporaryEndDate.Value, m_EndDate)
        End Get
    End Property

    ''' <summary>
    ''' The WicCategory value (P = 1 to C = 5) the individual was certified in.
    ''' </summary>
    <DataMember()>
    Public Property ctWICCategoryID As Integer
        Get
            Return m_ctWICCategoryID
        End Get
        Set(value As Integer)
            m_ctWICCategoryID = value
        End Set
    End Property

    <DataMember()>
    Public Property ctPriorityLevelID As Integer
        Get
            Return m_ctPriorityLevelID
        End Get
        Set(value As Integer)
            ' A new ID drops a level resolved for the old one.
            If m_PriorityLevel IsNot Nothing AndAlso m_PriorityLevel.ID <> value Then m_PriorityLevel = Nothing
            m_ctPriorityLevelID = value
        End Set
    End Property

    <DataMember()>
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            m_IsActive = value
        End Set
    End Property

    <DataMember()>
    Public Property IsHighRisk As Boolean
        Get
            Return m_IsHighRisk
        End Get
        Set(value As Boolean)
            m_IsHighRisk = value
        End Set
    End Property

    <DataMember()>
    Public Property IsOnWaitList As Boolean
        Get
            Return m_IsOnWaitList
        End Get
        Set(value As Boolean)
            m_IsOnWaitList = value
        End Set
    End Property

    <DataMember()>
    Public Property PregnancyID As Integer?
        Get
            Return m_PregnancyID
        End Get
        Set(value As Integer?)
            m_PregnancyID = value
        End Set
    End Property

    <DataMember()>
    Public Property BloodworkContactID As Integer?
        Get
            Return m_BloodworkContactID
        End Get
        Set(value As Integer?)
            m_BloodworkContactID = value
        End Set
    End Property

    <DataMember()>
    Public Property RiskContactID As Integer?
        Get
            Return m_RiskContactID
        End Get
        Set(value As Integer?)
            m_RiskContactID = value
        End Set
    End Property

#End Region

#Region " Related objects "

    ''' <summary>
    ''' Not loaded here: a certification read without its individual keeps Nothing until one is
    ''' assigned, which also sets IndividualID.
    ''' </summary>
    Private m_Individual As Individual
    Public Property Individual As Individual
        Get
            Return m_Individual
        End Get
        Set(value As Individual)
            m_Individual = value
            If m_Individual IsNot Nothing Then
                m_IndividualID = m_Individual.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolved once from configuration by ctPriorityLevelID; an ID of zero or less gives
    ''' Nothing.
    ''' </summary>
    Private m_PriorityLevel As Lookup.PriorityLevel
    Public Property PriorityLevel As Lookup.PriorityLevel
        Get
            If m_PriorityLevel Is Nothing AndAlso m_ctPriorityLevelID > 0 Then
                m_PriorityLevel = Configuration.Current.PriorityLevels.Where(Function(_P) _P.ID = m_ctPriorityLevelID).SingleOrDefault()
            End If
            Return m_PriorityLevel
        End Get
        Set(value As Lookup.PriorityLevel)
            m_PriorityLevel = value
            If value IsNot Nothing Then
                m_ctPriorityLevelID = value.ID
            End If
        End Set
    End Property

    ' The contacts follow Application: with an ID set each read takes the object from the cache
    ' again; with no ID the last assigned object is returned. Assigning an object sets its ID;
    ' assigning Nothing leaves the ID as it was.

    Private m_Pregnancy As Pregnancy
    Public Property Pregnancy As Pregnancy
        Get
            If m_PregnancyID.HasValue AndAlso m_PregnancyID.Value > 0 Then
                m_Pregnancy = Cache.Retrieve(Of Pregnancy)(m_PregnancyID.Value)
            End If
            Return m_Pregnancy
        End Get
        Set(value As Pregnancy)
            m_Pregnancy = value
            If value IsNot Nothing Then
                m_PregnancyID = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' A child's contact for categories I and C, a woman's contact otherwise.
    ''' </summary>
    Private m_AnthropometricContact As AnthropometricContact
    Public Property AnthropometricContact As AnthropometricContact
        Get
            If m_AnthropometricContactID.HasValue AndAlso m_AnthropometricContactID.Value > 0 Then
                If m_ctWICCategoryID = WicCategory.I OrElse m_ctWICCategoryID = WicCategory.C Then
                    m_AnthropometricContact = Cache.Retrieve(Of ChildAnthropometricContact)(m_AnthropometricContactID.Value)
                Else
                    m_AnthropometricContact = Cache.Retrieve(Of WomanAnthropometricContact)(m_AnthropometricContactID.Value)
                End If
            End If
            Return m_AnthropometricContact
        End Get
        Set(value As AnthropometricContact)
            m_AnthropometricContact = value
            If value IsNot Nothing Then
                m_AnthropometricContactID = value.ID
            End If
        End Set
    End Property

    Private m_BloodworkContact As BloodworkContact
    Public Property BloodworkContact As BloodworkContact
        Get
            If m_BloodworkContactID.HasValue AndAlso m_BloodworkContactID.Value > 0 Then
                m_BloodworkContact = Cache.Retrieve(Of BloodworkContact)(m_BloodworkContactID.Value)
            End If
            Return m_BloodworkContact
        End Get
        Set(value As BloodworkContact)
            m_BloodworkContact = value
            If value IsNot Nothing Then
                m_BloodworkContactID = value.ID
            End If
        End Set
    End Property

    Private m_LeadTestContact As LeadTestContact
    Public Property LeadTestContact As LeadTestContact
        Get
            If m_LeadTestContactID.HasValue AndAlso m_LeadTestContactID.Value > 0 Then
                m_LeadTestContact = Cache.Retrieve(Of LeadTestContact)(m_LeadTestContactID.Value)
            End If
            Return m_LeadTestContact
        End Get
        Set(value As LeadTestContact)
            m_LeadTestContact = value
            If value IsNot Nothing Then
                m_LeadTestContactID = value.ID
            End If
        End Set
    End Property

    Private m_RiskContact As RiskContact
    Public Property RiskContact As RiskContact
        Get
            If m_RiskContactID.HasValue AndAlso m_RiskContactID.Value > 0 Then
                m_RiskContact = Cache.Retrieve(Of RiskContact)(m_RiskContactID.Value)
            End If
            Return m_RiskContact
        End Get
        Set(value As RiskContact)
            m_RiskContact = value
            If value IsNot Nothing Then
                m_RiskContactID = value.ID
            End If
        End Set
    End Property

    Private m_IncomeContact As IncomeContact
    Public Property IncomeContact As IncomeContact
        Get
            If m_IncomeContactID.HasValue AndAlso m_IncomeContactID.Value > 0 Then
                m_IncomeContact = Cache.Retrieve(Of IncomeContact)(m_IncomeContactID.Value)
            End If
            Return m_IncomeContact
        End Get
        Set(value As IncomeContact)
            m_IncomeContact = value
            If value IsNot Nothing Then
                m_IncomeContactID = value.ID
            End If
        End Set
    End Property

#End Region

#Region " Shared Methods "

    Public Shared Function GetCertificationByID(ByVal CertificationID As Integer) As Certification
        Return DataServicesFactory.GetCertificationDataService().GetCertificationByID(CertificationID)
    End Function

    ''' <summary>
    ''' The individual's certifications, narrowed to one category and to active or inactive ones
    ''' where these are given (Nothing means any).
    ''' </summary>
    Public Shared Function GetCertificationsByIndividual(ByVal IndividualID As Integer, ByVal Category As WicCategory?, ByVal IsActive As Boolean?) As List(Of Certification)
        Dim Certifications As IEnumerable(Of Certification) = DataServicesFactory.GetCertificationDataService().GetAllPreviousCertificationsForIndividual(IndividualID)
        If Certifications Is Nothing Then Return New List(Of Certification)
        Return Certifications.Where(Function(_C) (Not Category.HasValue OrElse _C.ctWICCategoryID = Category.Value) AndAlso
                                                 (Not IsActive.HasValue OrElse _C.IsActive = IsActive.Value)).ToList()
    End Function

#End Region

End Class
