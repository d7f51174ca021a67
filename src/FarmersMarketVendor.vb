''' <summary>
''' Describes a farmer selling at a market in a season, with contact IDs, county and an active flag.
''' The WIC ID is not a plain field: it lives in the Historys list of
''' FarmersMarketVendorWICIdHistory rows, and Stamp reads and writes only the first row of that
''' list. Lookups and searches are forwarded to the vendor data service.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class FarmersMarketVendor
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region "Public Properties"

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property Name As String

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property AddressID As Integer?

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property PhoneID As Integer?

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property FaxID As Integer?

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property EmailAddress As String

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property FarmersMarketSeasonID As Integer

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property FarmersMarketID As Integer

    <System.Runtime.Serialization.DataMember>
    Public Overridable Property CountyID As Integer


    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property IsActive As Nullable(Of Boolean)

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property FarmersMarketSeason As FarmersMarketSeason

    ''' <summary>
    ''' Starts as an empty list, so Stamp never meets Nothing. It is not a data member.
    ''' </summary>
    Public Overridable Property Historys As New List(Of FarmersMarketVendorWICIdHistory)

    ''' <summary>
    ''' The getter returns the first history row's WIC ID, or an empty string when the list is
    ''' empty. On an empty list, the setter first adds a row tied to this vendor's current ID; for
    ''' example, a vendor with ID 7 and no history, given Stamp = "A1", ends with one row holding
    ''' FarmersMarketVendorID 7 and WICId "A1". Otherwise the setter overwrites the first row only.
    ''' </summary>
    Public Property Stamp As String
        Get
            If Historys.Count = 0 Then
                Return ""
            End If
            Return Historys(0).WICId

        End Get
        Set(value As String)
            If Historys.Count = 0 Then
                Dim _FarmersMarketVendorWICIdHistory = New FarmersMarketVendorWICIdHistory()
                _FarmersMarketVendorWICIdHistory.FarmersMarketVendorID = ID
                Historys.Add(_FarmersMarketVendorWICIdHistory)

            End If
            Historys(0).WICId = value
        End Set
    End Property

#End Region

#Region "Public methods"

    Public Shared Function GetFarmersMarketVendorbyID(ByVal id As Integer) As FarmersMarketVendor
        Return DataServicesFactory.GetVendorDataservice().GetFarmersMarketVendorbyId(id)
    End Function



    Public Shared Function GetFarmersMarketInfoByCriteria(ByVal FarmerName As String, ByVal MarketName As String, SeasonID As Integer) As List(Of FarmersMarketSearch_Result)
        Dim farmersMarketVendorDetailList As List(Of FarmersMarketSearch_Result)
        farmersMarketVendorDetailList = DataServicesFactory.GetVendorDataservice().GetFarmersMarketInfoByCriteria(FarmerName, MarketName, SeasonID)
        Return farmersMarketVendorDetailList
    End Function

    Public Shared Function GetAllFarmersMarketVendors() As Generic.List(Of FarmersMarketVendor)
        Return DataServicesFactory.GetVendorDataservice().GetAllFarmersMarketVendors()

    End Function
#End Region

End Class
