Imports System.Runtime.Serialization

''' <summary>
''' The StateAccountingTransaction class provides a view of individual accounting transactions.
''' </summary>
<DataContract()>
Partial Public Class StateAccountingTransaction : Inherits ModelBase
    Private _AccountingString As String
    Private _Description As String

    ''' <summary>
    ''' A LevelInfoID of 0 means no level info. Levelinfo then returns Nothing without calling
    ''' the lookup.
    ''' </summary>
    <DataMember()> Public Overridable Property LevelInfoID As Integer
    ''' <summary>
    ''' The dollar amount of the reimbursement for the transaction.
    ''' </summary>
    <DataMember()> Public Overridable Property TransactionAmount As Decimal
    ''' <summary>
    ''' This is nullable, so a transaction can be held without a date and time.
    ''' </summary>
    <DataMember()> Public Overridable Property TransactionDateTime As DateTime?
    <DataMember()> Public Overridable Property FederalFiscalYearID() As Integer
    <DataMember()> Public Overridable Property AccountingString() As String
        Get
            Return _AccountingString
        End Get
        Set(ByVal value As String)
            _AccountingString = value
        End Set
    End Property
    <DataMember()> Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    <DataMember()> Public Overridable Property AccountingTransactionId() As String
    <DataMember()> Public Overridable Property StateAccountingPreTransactionID As Integer?

    ''' <summary>
    ''' The state and local agency IDs are separate nullable values. Nothing in this class
    ''' requires exactly one of them, or either, to be set.
    ''' </summary>
    <DataMember()> Public Property StateAgencyID As Integer?
    <DataMember()> Public Property LocalAgencyID As Integer?
    ''' <summary>
    ''' This is not a data member, so it is not serialized and is rebuilt from LevelInfoID.
    ''' Nothing is cached, so every read repeats the lookup.
    ''' </summary>
    Public ReadOnly Property Levelinfo As Model.LevelInfo
        Get
            If Not LevelInfoID = 0 Then
                Return LevelInfo.GetLevelInfoByID(LevelInfoID)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the total amount of accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <returns>Amount of accounting transactions for the specified StAg.</returns>
    Public Shared Function GetSpendingByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        ' The spending totals in this class pass the agency, fund or category filter and the
        ' date range straight to the finance data service. The summing, and whether the end
        ' date is inclusive, are decided there.
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgency(stateAgencyID, startDate, endDate)
    End Function

    Public Shared Function GetStateAccountingTransactionByAccountingString(AccountingString As String) As List(Of StateAccountingTransaction)
        ' This matches on the accounting string rather than an ID, so the result is a list.
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionByAccountingString(AccountingString)
    End Function

    Public Shared Function GetSpendingByLocalAgency(localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgency(localAgencyID, startDate, endDate)
    End Function

    Public Shared Function GetSpendingByStateAgencyAndFund(ByVal stateAgencyID As Integer, fundID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndFund(stateAgencyID, fundID, startDate, endDate)
    End Function

    Public Shared Function GetSpendingByLocalAgencyAndFund(localAgencyID As Integer, fundID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndFund(localAgencyID, fundID, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of food accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <returns>Amount of food spending for the specified StAg.</returns>
    Public Shared Function GetSpendingFoodByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        ' The food total is category 1 alone. The constructor argument is only an initial
        ' capacity, and the list still grows as IDs are added.
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(1)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of food accounting transactions by provided date range for the specified LocAg.
    ''' </summary>
    ''' <returns>Amount of food spending for the specified LocAg.</returns>
    Public Shared Function GetSpendingFoodByLocalAgency(ByVal localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(1)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndCategories(localAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of non-food accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of non-food spending financial transactions for the specified StAg.</returns>
    Public Shared Function GetSpendingNsaByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        ' The non-food total is categories 2 through 6. The admin, breastfeeding, nutrition
        ' education and client services methods below each fetch one of categories 3 to 6.
        ' Category 2 has no single-category method here. Keep this set, the local agency copy
        ' and those methods in step.
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(2)
        categoryIDs.Add(3)
        categoryIDs.Add(4)
        categoryIDs.Add(5)
        categoryIDs.Add(6)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of non-food accounting transactions by provided date range for the specified LocAg.
    ''' </summary>
    ''' <param name="localAgencyID">Identifier of the local agency.</param>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of non-food spending financial transactions for the specified LocAg.</returns>
    Public Shared Function GetSpendingNsaByLocalAgency(ByVal localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        ' This uses the same category set as GetSpendingNsaByStateAgency, so a change to one
        ' list must be made in the other.
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(2)
        categoryIDs.Add(3)
        categoryIDs.Add(4)
        categoryIDs.Add(5)
        categoryIDs.Add(6)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndCategories(localAgencyID, categoryIDs, startDate, endDate)
    End Function
    ''' <summary>
    ''' Returns the total amount of non-food administration accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of non-food administration spending financial transactions for the specified StAg.</returns>
    Public Shared Function GetSpendingNsaAdminByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        ' This is category 3 only, one of the five that make up the non-food total.
        categoryIDs.Add(3)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of non-food administration accounting transactions by provided date range for the specified LocAg.
    ''' </summary>
    ''' <param name="localAgencyID">Identifier of the local agency.</param>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of non-food administration spending financial transactions for the specified LocAg.</returns>
    Public Shared Function GetSpendingNsaAdminByLocalAgency(ByVal localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(3)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndCategories(localAgencyID, categoryIDs, startDate, endDate)
    End Function
    ''' <summary>
    ''' Returns the total amount of breastfeeding accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of breastfeeding spending financial transactions for the specified StAg.</returns>
    Public Shared Function GetSpendingNsaBreastfeedingByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        ' This is category 4 only, which is also part of the non-food total.
        categoryIDs.Add(4)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of breastfeeding accounting transactions by provided date range for the specified LocAg.
    ''' </summary>
    ''' <param name="localAgencyID">Identifier of the local agency.</param>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of breastfeeding spending financial transactions for the specified LocAg.</returns>
    Public Shared Function GetSpendingNsaBreastfeedingByLocalAgency(ByVal localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(4)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndCategories(localAgencyID, categoryIDs, startDate, endDate)
    End Function
    ''' <summary>
    ''' Returns the total amount of nutrition education accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of nutrition education spending financial transactions for the specified StAg.</returns>
    Public Shared Function GetSpendingNsaNutritionEdByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        ' This is category 5 only, which is also part of the non-food total.
        categoryIDs.Add(5)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of nutrition education accounting transactions by provided date range for the specified LocAg.
    ''' </summary>
    ''' <param name="localAgencyID">Identifier of the local agency.</param>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of nutrition education spending financial transactions for the specified LocAg.</returns>
    Public Shared Function GetSpendingNsaNutritionEdByLocalAgency(ByVal localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(5)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndCategories(localAgencyID, categoryIDs, startDate, endDate)
    End Function
    ''' <summary>
    ''' Returns the total amount of client services accounting transactions by provided date range for the specified StAg.
    ''' </summary>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of client services spending financial transactions for the specified StAg.</returns>
    Public Shared Function GetSpendingNsaClientServicesByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        ' This is category 6 only, which is also part of the non-food total.
        categoryIDs.Add(6)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Returns the total amount of client services accounting transactions by provided date range for the specified LocAg.
    ''' </summary>
    ''' <param name="localAgencyID">Identifier of the local agency.</param>
    ''' <param name="startDate">Start date of the date range.</param>
    ''' <param name="endDate">End date of the date range.</param>
    ''' <returns>Amount of client services spending financial transactions for the specified LocAg.</returns>
    Public Shared Function GetSpendingNsaClientServicesByLocalAgency(ByVal localAgencyID As Integer, startDate As DateTime, endDate As DateTime) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(6)
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByLocalAgencyAndCategories(localAgencyID, categoryIDs, startDate, endDate)
    End Function

    ''' <summary>
    ''' Rebates are category 11, outside the 1 to 6 range used by the food and non-food totals,
    ''' so they are not among the categories those totals request.
    ''' </summary>
    Public Shared Function GetRebatesByStateAgency(ByVal stateAgencyID As Integer, startDate As DateTime, endDate As DateTime, Optional ByRef financeContext As FinanceContext = Nothing) As Decimal
        Dim categoryIDs As New List(Of Integer)(1)
        categoryIDs.Add(11)
        ' Unlike the other totals, this does not call DataServicesFactory directly and passes
        ' financeContext on. The parameter is ByRef, so a context assigned during the call
        ' replaces the caller's variable. When the argument is omitted, it starts as Nothing.
        Return GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate, financeContext)
    End Function

    ''' <summary>
    ''' Total of the state agency's transactions dated from startDate through endDate whose level
    ''' info is in one of the expense or revenue categories. Without a context the finance data
    ''' service sums them; with one, they are summed in financeContext.
    ''' </summary>
    Private Shared Function GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID As Integer, categoryIDs As List(Of Integer), startDate As DateTime, endDate As DateTime, financeContext As FinanceContext) As Decimal
        If financeContext Is Nothing Then
            Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
        End If
        Return If((From t In financeContext.StateAccountingTransactions
                   Join l In financeContext.LevelInfoes On l.ID Equals t.LevelInfoID
                   Where t.StateAgencyID = stateAgencyID AndAlso l.ExpenseRevenueCategoryID.HasValue AndAlso categoryIDs.Contains(l.ExpenseRevenueCategoryID.Value) _
                       AndAlso t.TransactionDateTime >= startDate AndAlso t.TransactionDateTime <= endDate
                   Select CType(t.TransactionAmount, Decimal?)).Sum(), 0D)
    End Function

    ''' <summary>
    ''' This takes any category list the caller builds, for state agencies only. The named
    ''' spending methods above are fixed lists sent through the same service call.
    ''' </summary>
    Public Shared Function CalculateStateSpendingByCategories(stateAgencyID As Integer, categoryIDs As List(Of Integer), startDate As DateTime, endDate As DateTime) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionAmountByStateAgencyAndCategories(stateAgencyID, categoryIDs, startDate, endDate)
    End Function

    Public Function SaveTransaction() As Integer
        ' This returns the service's Integer result as is. It does not write ID or any other
        ' property of this instance.
        Return DataServicesFactory.GetFinanceDataService.SaveorUpdateStateAccountingTransaction(Me)
    End Function

    Public Shared Function GetExpenditureDetailsByLevelinfoes(stateAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As List(Of StateAccountingTransaction)
        ' The agency ID is passed as given. The local agency version below calls the same
        ' service method with a negated ID.
        Return DataServicesFactory.GetFinanceDataService.GetExpenditureDetailsByLevelinfoes(stateAgencyID, fundID, startDate, endDate)
    End Function

    Public Shared Function GetLocalAgencyExpenditureDetailsByLevelinfoes(localAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As List(Of StateAccountingTransaction)
        ' The sign is the only difference from the state agency call, since both use the same
        ' service method. For example, 42 and -42 both become -42. An ID of 0 stays 0, so it
        ' cannot be told apart from state agency 0. Math.Abs throws OverflowException for
        ' Integer.MinValue.
        Return DataServicesFactory.GetFinanceDataService.GetExpenditureDetailsByLevelinfoes(-Math.Abs(localAgencyID), fundID, startDate, endDate)
    End Function

    ''' <summary>
    ''' This shared method is used to acquire a state accounting transaction record based on the provided ID value.
    ''' </summary>
    ''' <param name="ID">State accounting transaction ID value to search all state accounting transactions with.</param>
    ''' <returns>Returns a single state accounting transaction record matching the provided ID value.</returns>
    Public Shared Function GetStateAccountingTransactionByID(ByVal ID As Integer) As StateAccountingTransaction
        Return DataServicesFactory.GetFinanceDataService.GetStateAccountingTransactionByID(ID)
    End Function


End Class
