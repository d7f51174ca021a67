' Models a transaction that has come in from state accounting without an allocation yet, carrying
' its level codes, amount, accounting string and an optional link to a pre-transaction. Shared
' functions search, list by fiscal year and bulk-delete these records through the finance data
' service. The instance method saves one record through the same service.
Imports System.Runtime.Serialization

''' <summary>
''' Every property is marked DataMember, so the whole record crosses the serialization boundary.
''' </summary>
<DataContract()>
Public Class StateAccountingUnallocatedTransaction
    Inherits ModelBase

    <DataMember()>
    Public Property AccountingPreTransactionCategoryID As Integer

    ''' <summary>
    ''' Level1Code to Level4Code hold the four level codes as separate strings, next to the full
    ''' AccountingString.
    ''' </summary>
    <DataMember()>
    Public Property Level1Code As String

    <DataMember()>
    Public Property Level2Code As String

    <DataMember()>
    Public Property Level3Code As String

    <DataMember()>
    Public Property Level4Code As String

    <DataMember()>
    Public Property TransactionAmount As Decimal

    <DataMember()>
    Public Property TransactionDateTime As Nullable(Of DateTime)

    <DataMember()>
    Public Property AccountingString As String

    <DataMember()>
    Public Property Description As String

    ''' <summary>
    ''' Nullable soft-delete flag; a record may hold no value at all.
    ''' </summary>
    <DataMember()>
    Public Property IsDeleted As Nullable(Of Boolean)

    <DataMember()>
    Public Property AccountingTransactionId As String

    <DataMember()>
    Public Property FederalFiscalYearID As Integer

    <DataMember()>
    Public Property StateAgencyID As Nullable(Of Integer)

    <DataMember()>
    Public Property LocalAgencyID As Nullable(Of Integer)

    ''' <summary>
    ''' Set when the transaction has been matched to a pre-transaction; empty otherwise.
    ''' </summary>
    <DataMember()>
    Public Property StateAccountingPreTransactionID As Nullable(Of Integer)

    ''' <summary>
    '''   Single tracking data (CC#, POW, REAL, Contract number, etc)
    ''' </summary>
    <DataMember()>
    Public Property TrackingData As String

    ''' <summary>
    ''' Searches by category, optional date bounds and amount. SearchAllUnallocatedTransactions
    ''' takes the same arguments but calls a different service method.
    ''' </summary>
    Public Shared Function SearchUnallocatedTransactions(AccountingPreTransactionCategory As Integer, FromDate As Nullable(Of DateTime), ToDate As Nullable(Of DateTime), TransactionAmount As Decimal) As List(Of StateAccountingUnallocatedTransaction)
        Return DataServicesFactory.GetFinanceDataService().SearchUnallocatedTransactions(AccountingPreTransactionCategory, FromDate, ToDate, TransactionAmount)
    End Function

    ''' <summary>
    ''' Hands the whole selected list to the service in one call and returns its Boolean result.
    ''' </summary>
    Public Shared Function DeleteUnallocatedTransacions(SelectedUnallocatedTransactions As List(Of StateAccountingUnallocatedTransaction)) As Boolean
        Return DataServicesFactory.GetFinanceDataService().DeleteUnallocatedTransacions(SelectedUnallocatedTransactions)
    End Function

    Public Shared Function SearchAllUnallocatedTransactions(AccountingPreTransactionCategory As Integer, FromDate As Nullable(Of DateTime), ToDate As Nullable(Of DateTime), TransactionAmount As Decimal) As List(Of StateAccountingUnallocatedTransaction)
        Return DataServicesFactory.GetFinanceDataService().SearchAllUnallocatedTransactions(AccountingPreTransactionCategory, FromDate, ToDate, TransactionAmount)
    End Function

    ''' <summary>
    ''' Passes the FiscalYear object itself, not its ID, to the service.
    ''' </summary>
    Public Shared Function GetUnallocatedTransactionsByFiscalYear(UnallocatedTransactionCategory As Integer, FiscalYear As FiscalYear) As List(Of StateAccountingUnallocatedTransaction)
        Return DataServicesFactory.GetFinanceDataService().GetUnallocatedTransactionsByFiscalYear(UnallocatedTransactionCategory, FiscalYear)
    End Function

    ''' <summary>
    ''' Saves or updates this record through the service and returns its integer result.
    ''' </summary>
    Public Function SaveTransaction() As Integer
        Return DataServicesFactory.GetFinanceDataService().SaveorUpdateStateAccountingUnallocatedTransaction(Me)
    End Function
End Class
