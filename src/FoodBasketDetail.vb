' Holds one serializable food basket line that ties a basket to a food subcategory with quantity,
' size, a generic flag and a required redemption count. Save passes the whole object to the vendor
' data service and returns what that service gives back.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class FoodBasketDetail
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property FoodBasketID As Integer
    <DataMember()>
    Public Overridable Property FoodSubcategoryID As Integer
    <DataMember()>
    Public Overridable Property Quantity As Decimal
    <DataMember()>
    Public Overridable Property Size As Decimal
    <DataMember()>
    Public Overridable Property IsGeneric As Boolean
    <DataMember()>
    Public Overridable Property RequiredRedemptionCount As Integer

    Public Function Save() As FoodBasketDetail

        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateFoodBasketDetail(Me)

    End Function

End Class
