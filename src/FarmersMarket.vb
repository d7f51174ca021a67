''' <summary>
''' Describes a farmers' market by code, name, active flag and optional effective and expiry dates.
''' Its shared methods fetch or import markets by delegating to the vendor data service.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class FarmersMarket
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region "Public Properties"

    <System.Runtime.Serialization.DataMember>
    Public Property Code As String

    <System.Runtime.Serialization.DataMember>
    Public Property Name As String

    ''' <summary>
    ''' Nullable, so a market may carry no active state at all.
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Property IsActive As Nullable(Of Boolean)

    <System.Runtime.Serialization.DataMember>
    Public Property EffectiveDate As Date?

    <System.Runtime.Serialization.DataMember>
    Public Property ExpiryDate As Date?

#End Region

#Region "Public methods"

    Public Shared Function GetFarmersMarketByID(ByVal FarmersMarketID As Integer) As FarmersMarket
        Return DataServicesFactory.GetVendorDataservice().GetFarmersMarketById(FarmersMarketID)
    End Function

    Public Shared Function GetAllFarmersMarkets() As Generic.List(Of FarmersMarket)
        Return DataServicesFactory.GetVendorDataservice().GetAllFarmersMarkets()
    End Function

    ''' <summary>
    ''' Passes the raw text unchanged to the vendor data service and returns the string that the
    ''' service produces; no parsing happens in this class.
    ''' </summary>
    Public Shared Function ImportFarmersAndMarkets(ByVal text As String) As String
        Return DataServicesFactory.GetVendorDataservice().ImportFarmersAndMarkets(text)
    End Function
#End Region

End Class
