Imports System.Linq.Expressions
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Filters the result of a search on the UPC table.
''' </summary>
<DataContract>
Public Class UpcSearchFilter

    ''' <summary>
    ''' Identifier of Food Category.
    ''' </summary>
    <DataMember()>
    Public Property FoodCategoryID As Integer?

    ''' <summary>
    ''' Identifier of Food SubCategory.
    ''' </summary>
    <DataMember()>
    Public Property FoodSubCategoryID As Integer?


    ''' <summary>
    ''' Description of UPC.
    ''' </summary>
    <DataMember()>
    Public Property [Description] As String

    ''' <summary>
    ''' Universal Product Code.
    ''' </summary>
    <DataMember()>
    Public Property UPCCode As String

    ''' <summary>
    ''' Identifier of Manufacturer.
    ''' </summary>
    <DataMember()>
    Public Property ManufacturerID As Integer?

    ''' <summary>
    ''' Identifier of Pricing Tier.
    ''' </summary>
    <DataMember()>
    Public Property PricingTierID As Integer?


    ''' <summary>
    ''' start row, based on searched results
    ''' </summary>
    <DataMember()>
    Public Property StartRow As Integer

    ''' <summary>
    ''' Total records to be taken
    ''' </summary>
    <DataMember()>
    Public Property TakeRecordCount As Integer

    ''' <summary>
    ''' Count only.
    ''' </summary>
    <DataMember()>
    Public Property CountOnly As Boolean

    ''' <summary>
    ''' Sorting implemented
    ''' </summary>
    <DataMember()>
    Public Property SortFields As List(Of SortDescription)

End Class
