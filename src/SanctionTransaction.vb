Imports System.Runtime.Serialization
''' <summary>
''' Represents an Sanction Transaction.
''' </summary>
<DataContract>
Public Class SanctionTransaction

    ''' <summary>
    ''' Gets or sets the primary key of the Sanction Transaction.
    ''' </summary>
    ''' <value>
    ''' An integer containing the Id.
    ''' </value>
    ''' <remarks>
    ''' This property should only be set when creating new Sanction Transaction.
    ''' </remarks>
    <DataMember>
    Public Property ID As Integer
    ''' <summary>
    ''' Gets or sets a field indicating whether the quarterly sanction is claimed.
    ''' </summary>
    ''' <value>
    ''' A boolean that indicates whether the claimed date would be set.
    ''' </value>
    ''' <remarks>
    ''' Default value is False.
    ''' </remarks>
    <DataMember>
    Public Property IsClaimed As Boolean
    ''' <summary>
    ''' Gets or sets the Transaction Date.
    ''' </summary>
    <DataMember>
    Public Property TransactionDate As Date
    ''' <summary>
    ''' Gets or sets the Transaction Amount.
    ''' </summary>
    <DataMember>
    Public Property TransactionAmount As Decimal
    ''' <summary>
    ''' Gets or sets the Description.
    ''' </summary>
    <DataMember>
    Public Property Description As String
#Region "Data Retrieval"

    ''' <summary>
    ''' Gets a record count of the Sanction Transactions that match a filter.
    ''' </summary>
    ''' <returns>
    ''' An integer representing the total record count for the Sanction Transactions that match the filter.
    ''' </returns>
    Public Shared Function GetRecordCount(filter As SanctionTransactionFilter) As Integer
        ' The count and the page are separate service calls. The same filter must be passed to
        ' both, or the total will not match the pages.
        Return DataServicesFactory.GetFinanceDataService.GetSanctionTransactionRecordCount(filter)
    End Function

    ''' <summary>
    ''' Gets a page of Sanction Transactions.  If the page size is larger than the remaining number of Sanction Transactions, only those are returned.
    ''' </summary>
    ''' <param name="startRecord">
    ''' An integer indicating the first record to retrieve.
    ''' </param>
    ''' <param name="recordCount">
    ''' An integer indicating the size of the page to retrieve.
    ''' </param>
    ''' <returns>
    ''' A list of <see cref="SanctionTransaction">Sanction Transactions</see> that match the filter.
    ''' </returns>    
    Public Shared Function GetPage(ByVal startRecord As Integer, ByVal recordCount As Integer, sortFields As List(Of SortDescription), filter As SanctionTransactionFilter) As List(Of SanctionTransaction)
        ' startRecord, recordCount and sortFields are passed through unchanged. Their base, bounds
        ' and empty-list handling are decided by the finance data service, not checked here.
        Return DataServicesFactory.GetFinanceDataService.GetSanctionTransactionPage(startRecord, recordCount, sortFields, filter)
    End Function


#End Region

End Class
