' Holds an inflation rate and a duration in months for one food category. The row is linked to a
' ForecastComponentFoodCostInflation through ForecastComponentFoodCostInflationID. Rows are read,
' saved and deleted through the finance data service, and Save keeps the returned ID.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ForecastComponentFoodCategoryInflation
    Inherits ModelBase
#Region " Properties "

    <DataMember()>
    Public Overridable Property ForecastComponentFoodCostInflationID As Integer
    <DataMember()>
    Public Overridable Property FoodCategoryID As Integer
    ''' <summary>
    ''' The rate covers the whole duration. ForecastComponentFoodCostInflation adds cost ×
    ''' InflationRate / DurationInMonths × months elapsed. For example, 0.06 over 12 months adds
    ''' 0.03 after 6 months, and the full 0.06 once elapsed months exceed the duration.
    ''' </summary>
    <DataMember()>
    Public Overridable Property InflationRate As Decimal
    <DataMember()>
    Public Overridable Property DurationInMonths As Integer
#End Region

    Public Sub Save()
        ' Delegates to the shared save method. ID is replaced by the value the service returns.
        ID = SaveorUpdateForecastComponentFoodCategoryInflation(Me)
    End Sub

    Public Shared Function GetForecastComponentFoodCategoryInflationsByFoodCostInflationID(foodCostInflationID As Integer) As List(Of ForecastComponentFoodCategoryInflation)
        Return DataServicesFactory.GetFinanceDataService.GetForecastComponentFoodCategoryInflationsByFoodCostInflationID(foodCostInflationID)
    End Function

    Shared Function SaveorUpdateForecastComponentFoodCategoryInflation(forecastComponentFoodCategoryInflation As ForecastComponentFoodCategoryInflation) As Integer
        Return DataServicesFactory.GetFinanceDataService.SaveorUpdateForecastComponentFoodCategoryInflation(forecastComponentFoodCategoryInflation)
    End Function

    Public Shared Function DeleteForecastComponentFoodCategoryInflation(forecastComponentFoodCategoryInflationID As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService.DeleteForecastComponentFoodCategoryInflationByID(forecastComponentFoodCategoryInflationID)
    End Function
End Class
