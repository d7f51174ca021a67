' Carries a flat record of local agency details: the state agency it belongs to, an optional
' organization type and region, a billing code, and who created and last modified it and when. It
' has no behavior, and every property reads and writes a value with no checks or lookups. The
' class is marked both Serializable and DataContract, and each property is a DataMember, so both
' field-based and data-contract serialization apply.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class HistoryLocalAgency
    Inherits ModelBase

    <DataMember()> _
    Public Property LocalAgencyName As String
        Get
            Return m_LocalAgencyName
        End Get
        Set(value As String)
            m_LocalAgencyName = value
        End Set
    End Property
    Private m_LocalAgencyName As String
    <DataMember()> _
    Public Property AlternateId As String
        Get
            Return m_AlternateId
        End Get
        Set(value As String)
            m_AlternateId = value
        End Set
    End Property
    Private m_AlternateId As String

    <DataMember()> _
    Public Property EmailAddress As String
        Get
            Return m_EmailAddress
        End Get
        Set(value As String)
            m_EmailAddress = value
        End Set
    End Property
    Private m_EmailAddress As String

    <DataMember()> _
    Public Overridable Property StateAgencyID As Integer
        Get
            Return _stateAgencyID
        End Get
        Set(value As Integer)
            Me._stateAgencyID = value
        End Set
    End Property
    Private _stateAgencyID As Integer


    <DataMember()> _
    Public Overridable Property OrganizationTypeID As Nullable(Of Integer)
        Get
            Return m_OrganizationTypeID
        End Get
        Set(value As Nullable(Of Integer))
            m_OrganizationTypeID = value
        End Set
    End Property
    Private m_OrganizationTypeID As Nullable(Of Integer)

    <DataMember()> _
    Public Overridable Property RegionID As Nullable(Of Integer)
        Get
            Return m_RegionID
        End Get
        Set(value As Nullable(Of Integer))
            m_RegionID = value
        End Set
    End Property
    Private m_RegionID As Nullable(Of Integer)

    <DataMember()> _
    Public Property FinanceBillingCode As String
        Get
            Return m_FinanceBillingCode
        End Get
        Set(value As String)
            m_FinanceBillingCode = value
        End Set
    End Property
    Private m_FinanceBillingCode As String

    <DataMember()> _
    Public Overridable Property LocalAgencyCreatedDate As DateTime


    <DataMember()> _
    Public Overridable Property LocalAgencyModifiedDate As DateTime


    <DataMember()> _
    Public Overridable Property LocalAgencyCreatedByAppUserID As Integer
        Get
            Return m_LocalAgencyCreatedByAppUserID
        End Get
        Set(value As Integer)
            m_LocalAgencyCreatedByAppUserID = value
        End Set
    End Property
    Private m_LocalAgencyCreatedByAppUserID As Integer

    <DataMember()> _
    Public Overridable Property LocalAgencyModifiedByAppUserID As Integer
        Get
            Return m_LocalAgencyModifiedByAppUserID
        End Get
        Set(value As Integer)
            m_LocalAgencyModifiedByAppUserID = value
        End Set
    End Property
    Private m_LocalAgencyModifiedByAppUserID As Integer


End Class
