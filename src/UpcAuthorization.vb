' Holds one authorization record for a UPC as a data contract: a start date, an optional end date,
' a denied flag, and the UPC both as an object and as its integer ID. Every property passes
' straight through to its backing field with no checks, so no rule ties UpcID to Upc or orders the
' two dates.
Imports System.Runtime.Serialization

<DataContract()>
Public Class UpcAuthorization
    Inherits ModelBase

    Private m_Upc As UPC
    ''' <summary>
    ''' Here the UPC object itself is a DataMember, so it is serialized along with UpcID.
    ''' </summary>
    <DataMember()>
    Public Property Upc As UPC
        Get
            Return m_Upc
        End Get
        Set(value As UPC)
            m_Upc = value
        End Set
    End Property

    Private m_StartDate As Date
    <DataMember()>
    Public Property StartDate As Date
        Get
            Return m_StartDate
        End Get
        Set(value As Date)
            m_StartDate = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so it can be left as Nothing, while StartDate always holds a Date and reads as
    ''' Date.MinValue if never assigned.
    ''' </summary>
    Private m_EndDate As Nullable(Of Date)
    <DataMember()>
    Public Property EndDate As Nullable(Of Date)
        Get
            Return m_EndDate
        End Get
        Set(value As Nullable(Of Date))
            m_EndDate = value
        End Set
    End Property

    Private m_IsDenied As Boolean
    <DataMember()>
    Public Property IsDenied As Boolean
        Get
            Return m_IsDenied
        End Get
        Set(value As Boolean)
            m_IsDenied = value
        End Set
    End Property

    Private m_UpcID As Integer
    <DataMember()>
    Public Property UpcID As Integer
        Get
            Return m_UpcID
        End Get
        Set(value As Integer)
            m_UpcID = value
        End Set
    End Property


End Class
