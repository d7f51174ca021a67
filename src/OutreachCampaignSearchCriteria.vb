' Carries search filters for outreach campaigns: a state agency ID, lists of local agency and
' clinic IDs, a name, a description and an optional start date. Each property is a plain get/set
' over its own private field, marked DataMember so the whole set serializes under the
' DataContract.
Imports System.Runtime.Serialization

<DataContract()>
Public Class OutreachCampaignSearchCriteria
    Inherits ModelBase

    Private m_StateAgencyID As Integer

    <DataMember()>
    Public Property StateAgencyID() As Integer
        Get
            Return m_StateAgencyID
        End Get
        Set(ByVal value As Integer)
            m_StateAgencyID = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing because neither the field nor the constructor creates a list. Callers must
    ''' assign a list before adding IDs, and check for Nothing when reading.
    ''' </summary>
    Private m_LocalAgencyIDs As List(Of Integer)

    <DataMember()>
    Public Property LocalAgencyIDs() As List(Of Integer)
        Get
            Return m_LocalAgencyIDs
        End Get
        Set(ByVal value As List(Of Integer))
            m_LocalAgencyIDs = value
        End Set
    End Property

    ''' <summary>
    ''' Like LocalAgencyIDs, this stays Nothing until a list is assigned.
    ''' </summary>
    Private m_ClinicIDs As List(Of Integer)

    <DataMember()>
    Public Property ClinicIDs() As List(Of Integer)
        Get
            Return m_ClinicIDs
        End Get
        Set(ByVal value As List(Of Integer))
            m_ClinicIDs = value
        End Set
    End Property

    Private m_Name As String

    <DataMember()>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Private m_Description As String

    <DataMember()>
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so the start date can be left unset instead of holding a default Date.
    ''' </summary>
    Private m_StartDate As Date?

    <DataMember()>
    Public Property StartDate() As Date?
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As Date?)
            m_StartDate = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its default: 0 for StateAgencyID and Nothing for the lists, strings
    ''' and StartDate.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
