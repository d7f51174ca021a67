' Numbers eight forecast components from 1 to 8 and places CashOnHandEstimate at 10.
Namespace Lookup
<Serializable>
Public Enum ForecastComponentTypeEnum
    FoodCostInflationForecastComponent = 1
    FoodCostSeasonalityInflationForecastComponent = 2
    FoodPackageAlterForecastComponent = 3
    RebateContractChangeForecastComponent = 4
    ParticipationGrowthForecastComponent = 5
    ParticipationMonthlyTrendForecastComponent = 6
    WaitListForecastComponent = 7
    ExternalFactorForecastComponent = 8
    ''' <summary>
    ''' Value 9 is left without a member.
    ''' </summary>
    CashOnHandEstimate = 10
End Enum
End Namespace
