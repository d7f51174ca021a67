' Holds one category and subcategory quantity of an EBT benefit and renders it as a readable line.
' The codes are looked up in the cached food categories and subcategories to find a description
' and unit of measure.
Imports System.Runtime.Serialization

<DataContract()>
<Serializable()>
Public Class EBTFoodBenefit
    <DataMember()>
    Public Property CategoryCode As String

    <DataMember()>
    Public Property SubcategoryCode As String

    <DataMember()>
    Public Property BenefitQuantity As Double?
End Class


Public Module EBTFoodBenefitModule
    <Runtime.CompilerServices.Extension()>
    Public Function GetRequestString(request As EBTFoodBenefit) As String
        Dim result As New Text.StringBuilder()

        If request IsNot Nothing Then
            Dim cCode = request.CategoryCode
            Dim sCode = request.SubcategoryCode
            ' A Nothing quantity prints "0.00", and 2.5 prints "2.50".
            Dim benQty = request.BenefitQuantity.GetValueOrDefault.ToString("0.00")

            ' The subcategory code is matched together with its joined category's code, not on its
            ' own.
            Dim q = From fsc In Cache.RetrieveList(Of FoodSubcategory)(0)
                    Join fc In Cache.RetrieveList(Of FoodCategory)(0) On fsc.FoodCategoryID Equals fc.ID
                    Where fc.CategoryCode = cCode AndAlso fsc.SubcategoryCode = sCode

            Dim subCat = q.Select(Function(a) a.fsc).FirstOrDefault()

            Dim foodItem = "Unknown food item"
            Dim unitOfMeasure = "units"
            If subCat IsNot Nothing Then
                foodItem = subCat.Description

                ' System configuration decides between the abbreviated unit and the category-based
                ' unit.
                If SystemConfiguration.Current.TransmitEBTUnitOfMeasureAbbreviation() Then
                    unitOfMeasure = subCat.GetAbbreviatedUnitOfMeasure
                Else
                    unitOfMeasure = subCat.GetUnitOfMeasureByCategoryCode
                End If
            End If

            ' Codes that match nothing still produce a line reading "Unknown food item" and
            ' "units".
            result.AppendLine(String.Format("{0}/{1} - {2} quantity of {3} {4}.", cCode, sCode, foodItem, benQty, unitOfMeasure))

        End If

        Return result.ToString
    End Function

End Module
