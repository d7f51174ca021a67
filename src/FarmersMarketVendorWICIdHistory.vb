''' <summary>
''' Records one WIC ID held by a farmers' market vendor, with the date it took effect and an
''' optional expiry date. FarmersMarketVendor.Stamp creates and edits these rows.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class FarmersMarketVendorWICIdHistory
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region "Public Properties"

    <System.Runtime.Serialization.DataMember>
    Public Property FarmersMarketVendorID As Integer

    <System.Runtime.Serialization.DataMember>
    Public Property WICId As String

    <System.Runtime.Serialization.DataMember()>
    Public Property EffectiveDate As Date

    ''' <summary>
    ''' Nullable, unlike EffectiveDate, so a row may have no expiry set.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Property ExpiryDate As Date?

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Looks a row up by the WIC ID string itself and returns a single row, as the service gives
    ''' it.
    ''' </summary>
    Public Shared Function GetFarmersMarketVendorWICIdHistorybyWICId(ByVal FarmersmarketVendorWICId As String) As FarmersMarketVendorWICIdHistory
        Return DataServicesFactory.GetVendorDataservice().GetFarmersMarketVendorWICIdHistorybyWICId(FarmersmarketVendorWICId)
    End Function


    Public Shared Function GetAllFarmersMarketVendorWICIdHistory() As Generic.List(Of FarmersMarketVendorWICIdHistory)
        Return DataServicesFactory.GetVendorDataservice().GetAllFarmersMarketVendorWICIdHistory()

    End Function
#End Region

End Class
