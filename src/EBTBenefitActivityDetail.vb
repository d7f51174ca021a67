' One category and subcategory benefit quantity line, linked to its parent EBTBenefitActivity
' through EBTBenefitActivityID.
Imports System.Runtime.Serialization

Public Class EBTBenefitActivityDetail
    Inherits ModelBase

    <DataMember> Public Property EBTBenefitActivityID As Integer
    <DataMember> Public Property FoodCategoryCode As String
    <DataMember> Public Property FoodSubcategoryCode As String
    <DataMember> Public Property FoodSubcategoryID As Integer?
    <DataMember> Public Property BenefitQuantity As Decimal

End Class
