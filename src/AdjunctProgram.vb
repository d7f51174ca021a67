' Holds an adjunct program record (name, system-defined, family-eligible, Medicaid and active
' flags, and an optional referral type) and loads one by ID through the certification data
' service. The referral type is kept two ways: as a nullable key and as a cached lookup object.
' The getter resolves the object lazily from the current configuration's referral types, and the
' setter keeps the key in step with whatever object is assigned.
Imports Tormevo.Utilities.Services
Imports System.Runtime.Serialization
<DataContract>
Public Class AdjunctProgram
    Inherits ModelBase

    Private m_ProgramName As String
    Private m_IsSystemDefined As Boolean
    Private m_IsFamilyEligible As Boolean
    Private m_IsMedicaid As Boolean
    Private m_IsActive As Boolean
    Private m_lkReferralTypeID As Integer?
    Private m_ReferralType As Lookup.ReferralType

    Public Sub New()
    End Sub


#Region "Properties"
    <DataMember>
    Public Overridable Property ProgramName As String
        Get
            Return m_ProgramName
        End Get
        Set(value As String)
            m_ProgramName = value
        End Set
    End Property
    <DataMember>
    Public Overridable Property IsSystemDefined As Boolean
        Get
            Return m_IsSystemDefined
        End Get
        Set(value As Boolean)
            m_IsSystemDefined = value
        End Set
    End Property
    <DataMember>
    Public Overridable Property IsFamilyEligible As Boolean
        Get
            Return m_IsFamilyEligible
        End Get
        Set(value As Boolean)
            m_IsFamilyEligible = value
        End Set
    End Property
    <DataMember>
    Public Property IsMedicaid As Boolean
        Get
            Return m_IsMedicaid
        End Get
        Set(value As Boolean)
            m_IsMedicaid = value
        End Set
    End Property
    <DataMember>
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            m_IsActive = value
        End Set
    End Property
    <DataMember>
    Public Property lkReferralTypeID As Integer?
        Get
            Return m_lkReferralTypeID
        End Get
        Set(value As Integer?)
            m_lkReferralTypeID = value
        End Set
    End Property

    Public Property ReferralType As Lookup.ReferralType
        Get
            ' The lookup runs only when the key has a nonzero value and nothing is cached yet.
            ' After that the cached object is returned as is. Single throws if the configuration
            ' holds no referral type with that ID, or more than one.
            If m_lkReferralTypeID.HasValue AndAlso lkReferralTypeID <> 0 AndAlso m_ReferralType Is Nothing Then
                m_ReferralType = Tormevo.Model.Configuration.Current.ReferralType.Single(Function(x) x.ID = lkReferralTypeID)
            End If
            Return m_ReferralType
        End Get
        Set(value As Lookup.ReferralType)
            m_ReferralType = value
            ' Assigning Nothing clears the key to an empty Integer?, so later reads return Nothing
            ' instead of reloading. Otherwise the key copies the object's ID, so a type with ID 4
            ' sets lkReferralTypeID to 4.
            m_lkReferralTypeID = If(m_ReferralType Is Nothing, New Integer?(), m_ReferralType.ID)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Each call goes to the data service; nothing is cached here.
    ''' </summary>
    Public Shared Function GetByID(ByVal adjunctProgramID As Integer) As AdjunctProgram
        Return DataServicesFactory.GetCertificationDataService().GetAdjunctProgramByID(adjunctProgramID)
    End Function
End Class
