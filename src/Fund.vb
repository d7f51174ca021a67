' Holds a fund's name and a flag saying whether it is based on a fiscal year. It also exposes
' shared lookups and a save, and each of them passes its arguments straight to the finance data
' service obtained from DataServicesFactory. No method filters, caches or validates anything
' itself, so results and empty or null cases are whatever that service returns. Name and
' IsBasedOnFiscalYear are DataMember properties backed by plain fields.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Security
Imports Tormevo.Common
''' <summary>
''' This model class represents the Fund used in the system.
''' </summary>
Public Class Fund : Inherits ModelBase
    Private _Name As String
    <DataMember()> Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _IsBasedOnFiscalYear As Boolean
    <DataMember()> Public Property IsBasedOnFiscalYear() As Boolean
        Get
            Return _IsBasedOnFiscalYear
        End Get
        Set(ByVal value As Boolean)
            _IsBasedOnFiscalYear = value
        End Set
    End Property


    Public Shared Function GetAllFunds() As IList(Of Fund)
        Return DataServicesFactory.GetFinanceDataService.GetAllFunds()
    End Function

    Public Shared Function GetFundByID(FundID As Integer) As Fund
        Return DataServicesFactory.GetFinanceDataService.GetFundByID(FundID)
    End Function

    Public Shared Function GetFederalCostPerParticipant(fundID As Integer, AsOfThisDate As DateTime) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetFederalCostPerParticipantByFund(fundID, AsOfThisDate)
    End Function

    Public Shared Function GetBreakdownByFiscalYear(fundID As Integer, fiscalYearID As Integer, stateAgencyID As Integer) As List(Of Tuple(Of String, Decimal))
        Return DataServicesFactory.GetFinanceDataService.GetFundBreakdownByFiscalYear(fundID, fiscalYearID, stateAgencyID)
    End Function
    ''' <summary>
    ''' Callers receive whatever instance the service returns, which need not be the object passed
    ''' in, so code that needs the stored state should keep the returned value.
    ''' </summary>
    Public Shared Function SaveorUpdateFund(ByVal fund As Fund) As Fund
        Return DataServicesFactory.GetFinanceDataService.SaveorUpdateFund(fund)
    End Function
    ''' <summary>
    ''' Gets FundID based on ExpenseRevenueCategoryID
    ''' </summary>
    Public Shared Function GetFundIDByExpenseRevenueCategory(ExpenseRevenueCategoryID As Integer, FiscalYearID As Integer) As Integer
        Return DataServicesFactory.GetFinanceDataService.GetFundIDByExpenseRevenueCategory(ExpenseRevenueCategoryID, FiscalYearID)
    End Function

    ''' <summary>
    ''' This overload differs from the one above only in the type of the second argument. Passing an
    ''' Integer fiscal-year ID runs the fiscal-year lookup, while passing a Date runs the date-based
    ''' service call instead.
    ''' </summary>
    Public Shared Function GetFundIDByExpenseRevenueCategory(expenseRevenueCategoryID As Integer, currentDate As Date) As Integer
        Return DataServicesFactory.GetFinanceDataService.GetFundIDByExpenseRevenueCategoryAndDate(expenseRevenueCategoryID, currentDate)
    End Function

    ''' <summary>
    ''' Unlike the two overloads above, which return a single fund ID, this returns every fund ID
    ''' linked to the category, with no year or date filter applied.
    ''' </summary>
    Public Shared Function GetAllFundIDsByExpenseRevenueCategory(expenseRevenueCategoryID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetFinanceDataService.GetAllFundIDsByExpenseRevenueCategory(expenseRevenueCategoryID)
    End Function

    Public Shared Function GetFundByLevelInfoID(LevelInfoID As Integer) As Fund
        Return DataServicesFactory.GetFinanceDataService.GetFundByLevelInfoID(LevelInfoID)
    End Function

    Public Shared Function GetFundsExclude() As List(Of Fund)
        Return DataServicesFactory.GetFinanceDataService.GetFundsExclude()
    End Function
End Class
