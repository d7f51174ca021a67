' Carries the criteria for searching appointment types: a high-risk flag, the type ID, an expected
' appointment time and the IDs of required assets. Every field is a plain serialized data member
' with no checks or defaults beyond the language's own.
Imports System.Runtime.Serialization

<DataContract()>
Public Class AppointmentTypeSearchFilter
    Inherits Model.ModelBase

#Region " Fields "
    Private m_IsHighRisk As Boolean
    Private m_AppointmentTypeID As Integer
    Private m_ExpectedAppointmentTime As Integer
    ''' <summary>
    ''' No constructor creates this list, so it stays Nothing until assigned and readers can receive
    ''' Nothing rather than an empty list.
    ''' </summary>
    Private m_RequiredAssetIDs As List(Of Integer)
#End Region

#Region " Properties "
    <DataMember()>
    Public Property IsHighRisk As Boolean
        Get
            Return m_IsHighRisk
        End Get
        Set(ByVal value As Boolean)
            m_IsHighRisk = value
        End Set
    End Property
    <DataMember()>
    Public Property AppointmentTypeID As Integer
        Get
            Return m_AppointmentTypeID
        End Get
        Set(ByVal value As Integer)
            m_AppointmentTypeID = value
        End Set
    End Property
    <DataMember()>
    Public Property ExpectedAppointmentTime As Integer
        Get
            Return m_ExpectedAppointmentTime
        End Get
        Set(ByVal value As Integer)
            m_ExpectedAppointmentTime = value
        End Set
    End Property
    <DataMember()>
    Public Property RequiredAssetIDs As List(Of Integer)
        Get
            Return m_RequiredAssetIDs
        End Get
        Set(ByVal value As List(Of Integer))
            m_RequiredAssetIDs = value
        End Set
    End Property
#End Region


End Class
