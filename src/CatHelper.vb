' Holds one food category's total quantity with its subcategories, and turns that total into a
' display string or a decimal. Both read-only properties use only the first subcategory's food
' subcategory to choose the format, so the order of SubCats matters.
Imports System.Runtime.Serialization
Imports Tormevo.Utilities
Imports Tormevo.Utilities.Functions

<DataContract()>
Public Class CatHelper
    <DataMember()>
    Public Property CategoryName As String

    <DataMember()>
    Public Property CatQuantity As Decimal

    <DataMember()>
    Public Property SubCats As List(Of SubcatHelper)

    Public ReadOnly Property DisplayOfCatQuantity As String
        Get

            Dim returnQuantity As String = ""
            ' A formula subcategory shows the raw decimal. Any other kind is formatted by
            ' GetQuantityStringbyCategoryCode with today's date and the current time. With no
            ' subcategories, or no food subcategory, the result stays an empty string.
            Dim ToCheck As SubcatHelper = SubCats.FirstOrDefault
            If ToCheck IsNot Nothing AndAlso ToCheck.FoodSubCategory IsNot Nothing Then
                If ToCheck.FoodSubCategory.IsFormula Then
                    returnQuantity = CatQuantity.ToString
                Else
                    returnQuantity = ToCheck.FoodSubCategory.GetQuantityStringbyCategoryCode(CatQuantity, TormevoDate.Today, TormevoDateTime.Now)
                End If
            End If
            Return returnQuantity
        End Get
    End Property

    Public ReadOnly Property DecimalCatQuantity As Decimal
        Get

            Dim returnQuantity As Decimal
            ' Starts at zero, so a category without a usable first subcategory reports 0.
            returnQuantity = 0
            Dim ToCheck As SubcatHelper = SubCats.FirstOrDefault
            If ToCheck IsNot Nothing AndAlso ToCheck.FoodSubCategory IsNot Nothing Then
                If ToCheck.FoodSubCategory.IsFormula Then
                    returnQuantity = CatQuantity
                Else
                    returnQuantity = ToCheck.FoodSubCategory.GetQuantityStringbyCategoryCode(CatQuantity, TormevoDate.Today, TormevoDateTime.Now)
                End If
            End If
            Return returnQuantity
        End Get
    End Property
End Class
