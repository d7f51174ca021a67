' Adjusts only food cost. AdjustmentToParticipation returns 1, so the product of factors built
' across components is left unchanged for participation. The food-cost factor is the basket's
' inflated cost for a month, fetched from the finance data service. It is cached per month and WIC
' category, for one state agency at a time. Save writes through the same service and keeps the
' returned ID.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ForecastComponentFoodBasket
    Inherits ForecastComponentBaseClass

#Region "Properties"
    <DataMember()>
    Public Property ForecastComponentID As Integer


    <DataMember()>
    Public Property StartDate As Date


    <DataMember()>
    Public Property EndDate As Date

    ''' <summary>
    ''' Private and not a DataMember, so the cache is not serialized. It is created lazily on the
    ''' first call.
    ''' </summary>
    Private Property AdjustmentToFoodCostResults As Dictionary(Of Tuple(Of Integer, Byte?), Decimal)

    ''' <summary>
    ''' State agency whose values are held in AdjustmentToFoodCostResults.
    ''' </summary>
    Private _adjustmentToFoodCostStateAgencyID As Integer

#End Region

    Overrides Function AdjustmentToFoodCost(stateAgencyID As Integer, ParticipationMonthID As Integer, StartParticipationMonthID As Integer, Optional WicCategory As Byte? = Nothing, Optional FoodCategory As FoodCategory = Nothing) As Decimal
        ' Changing agency discards the whole cache. For example, calls for agency 5, then 7, then
        ' 5 again leave the third call starting from an empty cache.
        If AdjustmentToFoodCostResults Is Nothing OrElse _adjustmentToFoodCostStateAgencyID <> stateAgencyID Then
            AdjustmentToFoodCostResults = New Dictionary(Of Tuple(Of Integer, Byte?), Decimal)()
            _adjustmentToFoodCostStateAgencyID = stateAgencyID
        End If
        ' The key holds only month and WIC category; the cache is reset when the state agency changes.
        ' A later call with the same pair but another start month gets the first cached value.
        Dim key As New Tuple(Of Integer, Byte?)(ParticipationMonthID, WicCategory)
        If Not AdjustmentToFoodCostResults.ContainsKey(key) Then
            ' The service receives the agency, this component's ID and the month. WicCategory
            ' appears only in the key, so each category caches its own copy of the same request.
            AdjustmentToFoodCostResults.Add(key, DataServicesFactory.GetFinanceDataService.GetForecastComponentFoodBasketInflatedCostbyParticipationMonthId(stateAgencyID, ID, ParticipationMonthID))
        End If
        Return AdjustmentToFoodCostResults(key)
    End Function

    Overrides Function AdjustmentToParticipation(stateAgencyID As Integer, ParticipationMonthID As Integer, StartParticipationMonthID As Integer, Optional WicCategory As Byte? = Nothing) As Decimal
        Return 1
    End Function

    Sub Save()
        ' ID takes the value the service returns, so a new basket holds its assigned ID after
        ' saving.
        ID = DataServicesFactory.GetFinanceDataService.SaveorUpdateForecastComponentFoodBasket(Me)
    End Sub

    Shared Function GetAllFoodBasketForecastComponents() As IList(Of ForecastComponentFoodBasket)
        Return DataServicesFactory.GetFinanceDataService.GetAllFoodBasketForecastComponents
    End Function

    Shared Function GetByID(forecastcomponentFoodBasketId As Integer) As ForecastComponentFoodBasket
        Return DataServicesFactory.GetFinanceDataService.GetForecastComponentFoodBasketbyID(forecastcomponentFoodBasketId)
    End Function
End Class
