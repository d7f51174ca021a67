' Data contracts returned after saving a food prescription: its PrescriptionID plus a list pairing
' each SubcategoryID with the DetailID saved for it.
Imports System.Runtime.Serialization

<DataContractAttribute()>
Public Class FoodPrescriptionSaveResultObject
    <DataMember>
    Public Property PrescriptionID As Integer
    <DataMember>
    Public Property Details As List(Of FoodPrescriptionDetailSaveResultObject)
End Class

<DataContractAttribute()>
Public Class FoodPrescriptionDetailSaveResultObject
    <DataMember>
    Public Property SubcategoryID As Integer
    <DataMember>
    Public Property DetailID As Integer
End Class
