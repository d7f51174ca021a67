''' <summary>
''' Holds a signee's name, title, capture date and the vendor authorization it belongs to as a
''' serializable data contract. It loads one such record through the vendor data service by
''' authorization ID.
''' </summary>
<Runtime.Serialization.DataContract()> _
Public Class VendorSignature
    Inherits ModelBase

#Region "Properties"

    <Runtime.Serialization.DataMember()>
    Public Property SigneeName() As String
        Get
            Return _SigneeName
        End Get
        Set(value As String)
            _SigneeName = value
        End Set
    End Property
    Private _SigneeName As String

    <Runtime.Serialization.DataMember()>
    Public Property SigneeTitle() As String
        Get
            Return _SigneeTitle
        End Get
        Set(value As String)
            _SigneeTitle = value
        End Set
    End Property
    Private _SigneeTitle As String

    <Runtime.Serialization.DataMember()>
    Public Property DateCaptured() As Date
        Get
            Return _DateCaptured
        End Get
        Set(value As Date)
            _DateCaptured = value
        End Set
    End Property
    Private _DateCaptured As Date

    <Runtime.Serialization.DataMember()>
    Public Property VendorAuthorizationID() As Integer
        Get
            Return _VendorAuthorizationID
        End Get
        Set(value As Integer)
            _VendorAuthorizationID = value
        End Set
    End Property
    Private _VendorAuthorizationID As Integer

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Shared functions"

    Public Shared Function GetVendorSignature(ByVal vendorauthorizationid As Integer) As VendorSignature

        ' For an Integer, comparing with Nothing means comparing with 0, so an ID of 0 returns
        ' Nothing without calling the service. Any other value, negatives included, goes through
        ' to the service.
        If vendorauthorizationid = Nothing Then Return Nothing

        ' Passes the ID unchanged to the service and returns its result.
        Return DataServicesFactory.GetVendorDataservice().GetVendorSignature(vendorauthorizationid)

    End Function

#End Region

End Class
