' Carries a family's food benefit spending window, prescribed food, medical reason and
' documentation expiry dates as a data contract, and loads a family's entries through the food
' data service.
Imports Tormevo.Framework.DataServices
Imports System.Runtime.Serialization

<DataContract>
Public Class FoodBenefitData : Inherits ModelBase
    <DataMember>
    Public Property FirstDateToSpend As Date
    <DataMember>
    Public Property LastDateToSpend As Date
    <DataMember>
    Public Property FoodPrescribed As String
    <DataMember>
    Public Property MedicalReason As String
    <DataMember>
    Public Property MedicalDocumentationExpirationDates As List(Of Date)

    Public Shared Function GetFoodBenefitData(FamilyID As Integer) As List(Of FoodBenefitData)
        Return DataServicesFactory.GetFoodDataService.GetFoodBenefitData(FamilyID)
    End Function
End Class
