' Describes one row that joins a peer group to a food category, a subcategory and a UPC, each
' given as an ID, a code and a description. Because the class has DataContract and every property
' has DataMember, all twelve properties are part of its contract serialization.
Imports System.Runtime.Serialization

<DataContract>
Public Class VendorMinimumInventoryDetailSummary
    ''' <summary>
    ''' ID and PeerGroupID are nullable, while the category, subcategory and UPC IDs are not, so a
    ''' row can exist without a peer group.
    ''' </summary>
    <DataMember>
    Public Property ID As Integer?
    <DataMember>
    Public Property PeerGroupID As Integer?
    <DataMember>
    Public Property PeerGroupName As String
    <DataMember>
    Public Property FoodCategoryID As Integer
    <DataMember>
    Public Property CategoryCode As String
    <DataMember>
    Public Property CategoryDescription As String
    <DataMember>
    Public Property FoodSubcategoryID As Integer
    <DataMember>
    Public Property SubcategoryCode As String
    <DataMember>
    Public Property SubcategoryDescription As String
    <DataMember>
    Public Property UpcID As Integer
    <DataMember>
    Public Property UpcCode As String
    <DataMember>
    Public Property UpcDescription As String
End Class
