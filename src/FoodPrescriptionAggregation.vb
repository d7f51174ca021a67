' Holds, for one individual and one prescription date, the food prescription details for that day;
' the shared method sends a list of individual IDs to the food data service and returns the
' aggregations it builds.
Imports System.Runtime.Serialization

<DataContract>
Public Class FoodPrescriptionAggregation
    Inherits ModelBase

    <DataMember>
    Public Property IndividualID As Integer
    <DataMember>
    Public Property FoodPrescriptionDate As Date
    <DataMember>
    Public Property FoodPrescriptionDetails As List(Of FoodPrescriptionDetail)

    Public Shared Function GetFoodPrescriptionAggregatedByIndividual(Individuals As List(Of Integer)) As List(Of FoodPrescriptionAggregation)
        Return DataServicesFactory.GetFoodDataService().GetFoodPrescriptionAggregatedByIndividual(Individuals)
    End Function
End Class
