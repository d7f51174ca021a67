Imports System.Runtime.Serialization
''' <summary>
''' The lists are Nothing unless assigned. A list left out of the message also deserializes as
''' Nothing, so code reading a filter has to handle both Nothing and an empty list. List(Of Integer)
''' allows duplicate IDs, and no ordering is implied.
''' </summary>
<DataContract()>
Public Class FoodAnalysisFilter

    ''' <summary>
    ''' The state agency that this price survey is linked to.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property StateAgencyIDs As List(Of Integer)
    ''' <summary>
    ''' The local agency that this price survey is linked to.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property LocalAgencyIDs As List(Of Integer)
    ''' <summary>
    ''' The clinic this is related to (if clinic level).
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property ClinicIDs As List(Of Integer)

    ''' <summary>
    ''' The group of vendors used for analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PeerGroupIDs As List(Of Integer)
    ''' <summary>
    ''' The vendor for vendor-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property VendorIDs As List(Of Integer)
    ''' <summary>
    ''' The county for county-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property CountyIDs As List(Of Integer)

    ''' <summary>
    ''' The food instrument type for category-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property FoodInstrumentTypeIDs As List(Of Integer)
    ''' <summary>
    ''' The food instrument subcategory for subcategory-level analysis.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property FoodSubCategoryIDs As List(Of Integer)

    ''' <summary>
    ''' Nothing here checks that PaidStartDate is on or before PaidEndDate, and either bound may be
    ''' Nothing.
    ''' </summary>
    <DataMember()> Public Property PriceSurveyStatusIDs As List(Of Integer)
    ''' <summary>
    ''' Fitlers for all prices aff
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PaidStartDate As Date?
    ''' <summary>
    ''' Fitlers for all prices aff
    ''' </summary>
    ''' <returns></returns>
    <DataMember()> Public Property PaidEndDate As Date?
End Class
