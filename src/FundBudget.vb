' Versioned budget header for one state agency, fund and fiscal year, carrying a list of
' per-agency allocations that each hold category detail lines. Saving and every lookup go through
' DataServicesFactory.GetFinanceDataService, so this class holds no query logic itself. Saving
' writes the object and takes back its stored ID. The shared lookups return a single budget, the
' versions kept for an agency, fund and year, or category amounts as of a date.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()> _
Public Class FundBudget
    Inherits ModelBase

    <DataMember()> _
    Public Property StateAgencyID() As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(ByVal value As Integer)
            _StateAgencyID = value
        End Set
    End Property
    Private _StateAgencyID As Integer

    <DataMember()> _
    Public Property FundID() As Integer
        Get
            Return _FundID
        End Get
        Set(ByVal value As Integer)
            _FundID = value
        End Set
    End Property
    Private _FundID As Integer

    <DataMember()> _
    Public Property FiscalYearID() As Integer
        Get
            Return _FiscalYearID
        End Get
        Set(ByVal value As Integer)
            _FiscalYearID = value
        End Set
    End Property
    Private _FiscalYearID As Integer

    ''' <summary>
    ''' GetVersions looks budgets up by state agency, fund and fiscal year, the same three keys held
    ''' above, so this number is what sets apart budgets that share those keys.
    ''' </summary>
    <DataMember()> _
    Public Property Version() As Integer
        Get
            Return _Version
        End Get
        Set(ByVal value As Integer)
            _Version = value
        End Set
    End Property
    Private _Version As Integer

    <DataMember()> _
    Public Property BudgetAppUserID() As Integer
        Get
            Return _BudgetAppUserID
        End Get
        Set(ByVal value As Integer)
            _BudgetAppUserID = value
        End Set
    End Property
    Private _BudgetAppUserID As Integer

    <DataMember()> _
    Public Property BudgetDateTime() As Date
        Get
            Return _BudgetDateTime
        End Get
        Set(ByVal value As Date)
            _BudgetDateTime = value
        End Set
    End Property
    Private _BudgetDateTime As Date

    ''' <summary>
    ''' Nullable, so a budget can exist with no comment thread attached.
    ''' </summary>
    <DataMember()> _
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return _CommentThreadID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _CommentThreadID = value
        End Set
    End Property
    Private _CommentThreadID As Nullable(Of Integer)

    ''' <summary>
    ''' Nothing in this class creates the list, so it can be Nothing and callers should check before
    ''' iterating.
    ''' </summary>
    <DataMember()> _
    Public Property Agencies() As List(Of FundBudgetAgency)
        Get
            Return _Agencies
        End Get
        Set(ByVal value As List(Of FundBudgetAgency))
            _Agencies = value
        End Set
    End Property
    Private _Agencies As List(Of FundBudgetAgency)

    ''' <summary>
    ''' SaveFundBudget returns the stored key directly, and it replaces this object's ID, so a new
    ''' budget learns its key on the first save.
    ''' </summary>
    Public Sub Save()

        ' Save the changes

        ID = DataServicesFactory.GetFinanceDataService.SaveFundBudget(Me)

    End Sub

    Public Shared Function GetByID(fundBudgetID As Integer) As FundBudget

        ' Return the object

        Return DataServicesFactory.GetFinanceDataService.GetFundBudget(fundBudgetID)

    End Function

    Public Shared Function GetVersions(stateAgencyID As Integer, fundID As Integer, fiscalYearID As Integer) As List(Of FundBudget)

        ' Return the object

        Return DataServicesFactory.GetFinanceDataService.GetFundBudgetVersions(stateAgencyID, fundID, fiscalYearID)

    End Function

    ''' <summary>
    ''' Returns amounts keyed by expense/revenue category rather than FundBudget objects.
    ''' localAgencyID is nullable so a caller can leave the local agency unspecified, and asOfDate
    ''' is passed straight to the data service.
    ''' </summary>
    Public Shared Function GetLatestBudgets(stateAgencyID As Integer, localAgencyID As Integer?, fundID As Integer, fiscalYearID As Integer, asOfDate As DateTime) As Dictionary(Of ExpenseRevenueCategory.Category, Decimal)

        ' Return the object

        Return DataServicesFactory.GetFinanceDataService.GetLatestFundBudgetAmounts(stateAgencyID, localAgencyID, fundID, fiscalYearID, asOfDate)

    End Function

End Class
