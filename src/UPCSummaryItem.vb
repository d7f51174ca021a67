' Bundles a UPC with its food category and subcategories for serialization, and exposes one
' subcategory for summaries.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class UPCSummaryItem

    <DataMember()>
    Public Property FoodCategory As FoodCategory

    <DataMember()>
    Public Property BroadbandFoodSubCategory As FoodSubcategory

    <DataMember()>
    Public Property FoodSubCategory As FoodSubcategory

    <DataMember()>
    Public Property UPC As UPC

    Public ReadOnly Property SummaryFoodSubCategory As FoodSubcategory
        Get
            ' Uses the broadband subcategory, falling back to FoodSubCategory only when it is
            ' Nothing. If both are Nothing, the result is Nothing.
            Return If(BroadbandFoodSubCategory, FoodSubCategory)
        End Get
    End Property
End Class
