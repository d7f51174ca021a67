Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class ForecastComponentFoodCostInflation
    Inherits ForecastComponentBaseClass
#Region " Properties "
    <DataMember()>
    Public Property ForecastComponentID As Integer

    <DataMember()>
    Public Property OverallInflationRate As Decimal?

    <DataMember()>
    Public Property DurationInMonths As Integer?

    Dim m_ForecastComponentFoodCategoryInflations As List(Of ForecastComponentFoodCategoryInflation)
    <DataMember()>
    Public Property ForecastComponentFoodCategoryInflations As List(Of ForecastComponentFoodCategoryInflation)
        Get
            ' Loads only for a saved component (ID above 0) and only while the list is Nothing. An
            ' unsaved component returns whatever was set, possibly Nothing.
            If ID > 0 AndAlso m_ForecastComponentFoodCategoryInflations Is Nothing Then
                m_ForecastComponentFoodCategoryInflations = ForecastComponentFoodCategoryInflation.GetForecastComponentFoodCategoryInflationsByFoodCostInflationID(ID)
            End If
            Return m_ForecastComponentFoodCategoryInflations
        End Get
        Set(value As List(Of ForecastComponentFoodCategoryInflation))
            m_ForecastComponentFoodCategoryInflations = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by (month, start month). State agency, WIC category and food category are not part of
    ''' the key, because the rate computed below does not use them.
    ''' </summary>
    Private Property CachedFoodCostResults As Dictionary(Of Tuple(Of Integer, Integer), Decimal)

    ''' <summary>
    ''' Each participation month is fetched once per instance.
    ''' </summary>
    Private Property CachedParticipationMonths As Dictionary(Of Integer, ParticipationMonth)

#End Region

    Overrides Function AdjustmentToFoodCost(stateAgencyID As Integer, ParticipationMonthID As Integer, StartParticipationMonthID As Integer, Optional WicCategory As Byte? = Nothing, Optional FoodCategory As FoodCategory = Nothing) As Decimal
        If CachedFoodCostResults Is Nothing Then CachedFoodCostResults = New Dictionary(Of Tuple(Of Integer, Integer), Decimal)()
        If CachedParticipationMonths Is Nothing Then CachedParticipationMonths = New Dictionary(Of Integer, ParticipationMonth)()
        'Retrieve the participation months
        Dim key As New Tuple(Of Integer, Integer)(ParticipationMonthID, StartParticipationMonthID)
        If CachedFoodCostResults.ContainsKey(key) Then
            Return CachedFoodCostResults(key)
        Else

            ' Setting the anchor month to the start participation month assures that throughout the forecast, all adjustments will be against a constant which ensures that historical computations are always the same
            Dim CurrentParticipationMonth As ParticipationMonth = GetCachedParticipationMonth(ParticipationMonthID)
            Dim StartParticipationMonth As ParticipationMonth = GetCachedParticipationMonth(StartParticipationMonthID)
            ' Months at or before the anchor return 1 without being added to the result cache.
            If StartParticipationMonth.StartDate >= CurrentParticipationMonth.StartDate Then
                Return 1 'Don't start inflating before the anchor of Start Participation Month
            Else
                'Calculate the Inflation Rate
                Dim InflationRate As Decimal
                ' Category rates take priority. The overall rate alone applies only when there are
                ' no category rates.
                If ForecastComponentFoodCategoryInflations IsNot Nothing AndAlso ForecastComponentFoodCategoryInflations.Count > 0 Then
                    InflationRate = CalculateInflationRate(CurrentParticipationMonth, StartParticipationMonth)
                ElseIf OverallInflationRate.HasValue And DurationInMonths.HasValue Then
                    ' DateDiff counts calendar month boundaries crossed, so the start dates of
                    ' consecutive months give 1.
                    Dim DurationFromStartParticipationMonth As Integer = DateDiff(DateInterval.Month, StartParticipationMonth.StartDate, CurrentParticipationMonth.StartDate)
                    ' Past the duration the full rate is held. With 0.06 over 12 months: month 6
                    ' gives 1.03, month 18 gives 1.06.
                    If DurationFromStartParticipationMonth > DurationInMonths.Value Then
                        InflationRate = OverallInflationRate.Value + 1
                    Else
                        InflationRate = ((OverallInflationRate.Value / CDec(DurationInMonths.Value)) * DurationFromStartParticipationMonth) + 1
                    End If
                Else
                    InflationRate = 1
                End If
                CachedFoodCostResults.Add(key, InflationRate)
                Return InflationRate
            End If
        End If
    End Function

    ''' <summary>
    ''' These are filled for the start month passed in and are refilled when a later call passes a
    ''' different start month.
    ''' </summary>
    Dim m_CachedFoodCategoryUsage As Dictionary(Of Integer, Decimal)
    Dim m_CachedFoodCategoryPriceAverages As Dictionary(Of Integer, Decimal)
    Dim m_CachedFoodCategoryStartMonthID As Integer

    Private Function CalculateInflationRate(CurrentParticipationMonth As ParticipationMonth, StartParticipationMonth As ParticipationMonth) As Decimal
        'Calculate Inflation Rate
        If m_CachedFoodCategoryUsage Is Nothing OrElse m_CachedFoodCategoryPriceAverages Is Nothing OrElse m_CachedFoodCategoryStartMonthID <> StartParticipationMonth.ID Then
            m_CachedFoodCategoryUsage = GetFoodCategoryUsage(StartParticipationMonth.ID)
            ' Prices are looked up with the day after the start month's end date.
            m_CachedFoodCategoryPriceAverages = EBTRedemptionTransaction.GetAverageFoodPricesByCategory(StartParticipationMonth.EndDate.AddDays(1))
            m_CachedFoodCategoryStartMonthID = StartParticipationMonth.ID
        End If
        'The Anchor is the start participation month so the inflation factor should always be relative to the start participaton month value, regardless of what the current participation month is 
        Dim DurationFromStartParticipationMonth As Integer = DateDiff(DateInterval.Month, StartParticipationMonth.StartDate, CurrentParticipationMonth.StartDate)
        Dim ByFoodCategory As IEnumerable(Of Integer)
        Dim EstimatedCost As Decimal
        Dim ActualCost As Decimal

        ' A zero or negative month difference means no inflation.
        If DurationFromStartParticipationMonth > 0 Then
            ' Looks at all the food categories in use and calculates a percentage based inflation rate so that the changes in quantities purchased for different food categories from the reference month to the current do not impact the rate of inflation
            ' The calculation does the following:
            ' 1. At the time of the reference month (Start Participation Month) the total food costs are calculated from the usage by food category times the average cost by food category
            ' 2. For each food category, the inflated cost is calculated from the category inflation rate, or the overall inflation rate when the category has none, spread over the duration
            ' 3. The rate of inflation is the change of the total inflated cost against the total cost of the reference month

            EstimatedCost = 0 'All food category costs before Inflation
            ActualCost = 0 'All food category costs after Inflation
            ByFoodCategory = FoodCategory.GetAllFoodCategories.Select(Function(e) e.ID)
            For Each intFoodCategory In ByFoodCategory
                ' Categories lacking either usage or an average price are left out of both totals,
                ' so they carry no weight in the rate.
                If m_CachedFoodCategoryUsage.ContainsKey(intFoodCategory) And m_CachedFoodCategoryPriceAverages.ContainsKey(intFoodCategory) Then
                    Dim _CurrentCost As Decimal = m_CachedFoodCategoryUsage(intFoodCategory) * m_CachedFoodCategoryPriceAverages(intFoodCategory)
                    EstimatedCost = EstimatedCost + _CurrentCost
                    ' SingleOrDefault throws if two category rates share a FoodCategoryID, so
                    ' there must be at most one rate per category in this component.
                    Dim FoodCategoryInflation As ForecastComponentFoodCategoryInflation = ForecastComponentFoodCategoryInflations.Where(Function(e) e.FoodCategoryID = intFoodCategory).SingleOrDefault
                    If FoodCategoryInflation IsNot Nothing Then
                        'Calculate cost using the inflation rates for this food category
                        If FoodCategoryInflation.DurationInMonths < DurationFromStartParticipationMonth Then
                            'Inflation through the duration rather than extended for the life of the forecasting component
                            ActualCost = ActualCost + _CurrentCost + (_CurrentCost * FoodCategoryInflation.InflationRate)
                        Else
                            'Inflation over the duration
                            ActualCost = ActualCost + _CurrentCost + (_CurrentCost * ((FoodCategoryInflation.InflationRate / CDec(FoodCategoryInflation.DurationInMonths)) * CDec(DurationFromStartParticipationMonth)))
                        End If
                    ElseIf OverallInflationRate.HasValue And DurationInMonths.HasValue Then
                        'Calculate cost using the default inflation rate
                        If DurationInMonths.Value < DurationFromStartParticipationMonth Then
                            ActualCost = ActualCost + _CurrentCost + (_CurrentCost * OverallInflationRate.Value)
                        Else
                            ActualCost = ActualCost + _CurrentCost + (_CurrentCost * ((OverallInflationRate.Value / CDec(DurationInMonths.Value)) * CDec(DurationFromStartParticipationMonth)))
                        End If
                    Else
                        ' A category with no rate of its own and no overall rate keeps its cost
                        ' unchanged, which dilutes the combined rate.
                        ActualCost = ActualCost + _CurrentCost
                    End If
                End If
            Next

            ' Cost-weighted multiplier. Example: A costs 100 at a full 10%, and B costs 300 with
            ' no rate → (410 − 400) / 400 + 1 = 1.025. With no matching categories it gives 1.
            Return If(EstimatedCost <> 0, ((ActualCost - EstimatedCost) / EstimatedCost) + 1, 1)
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' CachedParticipationMonths must already exist, as AdjustmentToFoodCost ensures. Whatever the
    ''' lookup returns is cached, including Nothing.
    ''' </summary>
    Private Function GetCachedParticipationMonth(participationMonthID As Integer) As ParticipationMonth
        If CachedParticipationMonths.ContainsKey(participationMonthID) Then
            Return CachedParticipationMonths(participationMonthID)
        Else
            Dim participationMonth As ParticipationMonth = ParticipationMonth.GetParticipationMonth(participationMonthID)
            CachedParticipationMonths.Add(participationMonthID, participationMonth)
            Return participationMonth
        End If
    End Function

    Overrides Function AdjustmentToParticipation(stateAgencyID As Integer, ParticipationMonthID As Integer, StartParticipationMonthID As Integer, Optional WicCategory As Byte? = Nothing) As Decimal
        ' Food cost inflation does not change participation; 1 is the neutral multiplier.
        Return 1
    End Function

    Sub Save()
        ' Only the ID is taken from the returned object. Other values set by the service are not
        ' copied back onto this instance.
        ID = DataServicesFactory.GetFinanceDataService.SaveorUpdateForecastComponentFoodCostInflation(Me).ID
    End Sub

    Shared Function GetAllFoodCostInflationForecastComponents() As IList(Of ForecastComponentFoodCostInflation)
        Return DataServicesFactory.GetFinanceDataService.GetAllFoodCostInflationForecastComponents
    End Function

    Public Shared Function DeleteForecastComponentFoodCostInflation(forecastComponentFoodCostInflationID As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService.DeleteForecastComponentFoodCostInflationByID(forecastComponentFoodCostInflationID)
    End Function

    Shared Function GetFoodCategoryUsage(ForParticipationMonthID As Integer) As Dictionary(Of Integer, Decimal)
        Return DataServicesFactory.GetFinanceDataService.CalculateFoodCategoryUsage(ForParticipationMonthID)
    End Function

    Shared Function GetEstimatedOverallInflationRate() As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetEstimatedOverallInflationRate
    End Function
End Class
