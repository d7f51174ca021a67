Partial Public Class FoodBasketAnalysis

    ''' <summary>
    ''' The data an analysis compares: redemptions or price surveys.
    ''' </summary>
    Public Enum DataSourceEnum
        Redemption = 1
        PriceSurvey = 2
    End Enum

End Class
