' Serializable link row joining a billing detail to a food instrument, with the food subcategory
' and a decimal quantity.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MedicaidBillingDetailToFoodInstrument
    Inherits ModelBase

    <DataMember()>
    Public Property MedicaidBillingDetailID As Integer

    <DataMember()>
    Public Property FoodInstrumentID As Integer

    <DataMember()>
    Public Property FoodSubcategoryID As Integer

    <DataMember()>
    Public Property Quantity As Decimal

End Class
