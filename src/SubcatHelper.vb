' Serializable pairing of a food subcategory with a quantity.
Imports System.Runtime.Serialization

<DataContract()>
Public Class SubcatHelper

    <DataMember()>
    Public Property FoodSubCategory As FoodSubcategory

    <DataMember()>
    Public Property SubCatQuantity As Decimal

    ''' <summary>
    ''' Not a data member, so it is rebuilt on each read from today's date and the current time
    ''' rather than serialized.
    ''' </summary>
    Public ReadOnly Property DisplayOfSubCatQuantity As String
        Get
            Return FoodSubCategory.GetQuantityStringbyCategoryCode(SubCatQuantity, TormevoDate.Today, TormevoDateTime.Now)
        End Get
    End Property

End Class
