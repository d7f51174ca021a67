' Pairs a participation month ID with its monthly food cost.
Imports System.Runtime.Serialization

Public Class FoodInstrumentCostByMonth

    <DataMember>
    Public Property ParticipationMonthID As Integer
    <DataMember>
    Public Property MonthlyFoodCost As Decimal
End Class
