' Carries EBCI calculation totals (counts plus redeemed and rebate costs, with EBT counterparts)
' and per-month food cost lists. The shared Get methods hand their arguments to the finance data
' service and return its result, and GetTotalFoodCostForMonth sums one month from either breakdown
' list.
Imports System.Runtime.Serialization

Public Class EBCICalculationResult
    Inherits ModelBase

    <DataMember> Public Property FoodInstrumentCount As Integer

    <DataMember> Public Property RedeemedFoodCost As Decimal

    <DataMember> Public Property RebatesInvoiceCost As Decimal

    <DataMember> Public Property CheckStockBoxCount As Integer

    <DataMember> Public Property EBTCardCount As Integer

    <DataMember> Public Property EBTRedeemedFoodCost As Decimal

    <DataMember> Public Property EBTRebatesInvoiceCost As Decimal

    <DataMember> Public Property HouseholdCount As Integer


    <DataMember> Public Property MonthlyFoodBreakdown() As List(Of FoodInstrumentCostByMonth)

    <DataMember> Public Property EBTMonthlyFoodBreakdown() As List(Of FoodInstrumentCostByMonth)

    Public Shared Function GetEBCICalculationResult(StartDate As Date, EndDate As Date, StateAgencyID As Integer, ParticipationMonthID As Integer) As EBCICalculationResult

        Return DataServicesFactory.GetFinanceDataService.GetEBCICalculationResult(StartDate, EndDate, StateAgencyID, ParticipationMonthID)

    End Function

    Public Shared Function GetEBTEBCICalculationResult(StartDate As Date, EndDate As Date, StateAgencyID As Integer, ParticipationMonthID As Integer) As EBCICalculationResult

        Return DataServicesFactory.GetFinanceDataService.GetEBTEBCICalculationResult(StartDate, EndDate, StateAgencyID, ParticipationMonthID)

    End Function

    ''' <summary>
    ''' Keeps entries whose ParticipationMonthID equals the ID of the participation month found for
    ''' StartDate and adds their MonthlyFoodCost; a Nothing list counts as empty, so the total is 0.
    ''' Example: entries (7, 100), (7, 25.5) and (8, 40), with StartDate in month 7, give 125.5.
    ''' </summary>
    Public Shared Function GetTotalFoodCostForMonth(MonthlyFoodCosts As List(Of FoodInstrumentCostByMonth), StartDate As DateTime) As Decimal
        Return (If(MonthlyFoodCosts, New List(Of FoodInstrumentCostByMonth)).Where(Function(fc) fc.ParticipationMonthID = Tormevo.Model.ParticipationMonth.GetByMonth(StartDate).ID).Select(Function(fc) fc.MonthlyFoodCost)).Sum
    End Function

End Class
