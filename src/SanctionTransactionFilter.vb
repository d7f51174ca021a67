Imports System.Runtime.Serialization
''' <summary>
''' Represents a data filter of Sanction Transaction object.
''' </summary>
<DataContract>
Public Class SanctionTransactionFilter
    ''' <summary>
    ''' Gets or sets a field indicating whether the all the Sanction Transactions should be fetched. Default is to view the current compliance quarter.
    ''' </summary>
    ''' <value>
    ''' A boolean indicating whether the all the Sanction Transactions should be fetched. Default is to view the current compliance quarter.
    ''' </value>
    ''' <remarks>
    ''' Default value is False.
    ''' </remarks>
    <DataMember>
    Public Property ViewAll As Boolean

    ''' <summary>
    ''' Gets or sets the Transaction Date.
    ''' </summary>
    ''' <value>
    ''' A DateTime value indicating the Transaction Date.
    ''' </value>
    <DataMember>
    Public Property TransactionDate As Date?
End Class
