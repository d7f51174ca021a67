' Holds one history record that pairs a vendor ID with a vendor WIC ID string over a span of time,
' with a start date, an optional end date and a peer group ID. Each scalar property is an
' overridable data member whose setter stores the value without checks, so the class serves only
' as serializable data.
Imports System.Runtime.Serialization

<DataContract()>
Public Class VendorWICIdHistory
    Inherits Tormevo.Model.ModelBase
#Region "Scalar Properties"

    <DataMember()> _
    Public Overridable Property VendorID() As Integer
        Get
            Return _VendorID
        End Get
        Set(value As Integer)
            _VendorID = value
        End Set
    End Property
    Private _VendorID As Integer

    <DataMember()> _
    Public Overridable Property VendorWICId() As String
        Get
            Return _VendorWICId
        End Get
        Set(value As String)
            _VendorWICId = value
        End Set
    End Property
    Private _VendorWICId As String

    <DataMember()> _
    Public Overridable Property StartDate() As Date
        Get
            Return _StartDate
        End Get
        Set(value As Date)
            _StartDate = value
        End Set
    End Property
    Private _StartDate As Date

    ''' <summary>
    ''' The end date is nullable, so a record can be saved with no end date, and nothing here checks
    ''' that it falls after StartDate.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property EndDate() As Nullable(Of Date)
        Get
            Return _EndDate
        End Get
        Set(value As Nullable(Of Date))
            _EndDate = value
        End Set
    End Property
    Private _EndDate As Nullable(Of Date)

    <DataMember()> _
    Public Overridable Property VendorCurrentPeerGroupID() As Integer
        Get
            Return _VendorCurrentPeerGroupID
        End Get
        Set(value As Integer)
            _VendorCurrentPeerGroupID = value
        End Set
    End Property
    Private _VendorCurrentPeerGroupID As Integer

#End Region
End Class
