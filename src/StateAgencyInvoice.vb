' Models a state agency invoice tied to a pre-transaction, with optional paid and EBT flags.
' Saving and fetching the latest invoice go through the finance data service.
Imports System.Data.Entity
Imports System.Runtime.Serialization

<DataContract()>
Public Class StateAgencyInvoice
    Inherits ModelBase

    <DataMember()>
    Public Property StateAccountingPreTransactionID As Integer

    <DataMember()>
    Public Property StateAgencyID As Integer

    <DataMember()>
    Public Property LastRedemptionDate As DateTime

    <DataMember()>
    Public Property IsPaid As Nullable(Of Boolean)

    <DataMember()>
    Public Property IsEBT As Nullable(Of Boolean)

    ''' <summary>
    ''' One call handles both insert and update, returning the service's integer result.
    ''' </summary>
    Public Function SaveOrUpdateStateAgencyInvoice() As Integer
        Return DataServicesFactory.GetFinanceDataService().SaveOrUpdateStateAgencyInvoice(Me)
    End Function

    ''' <summary>
    ''' Returns the latest invoice that matches the given EBT flag.
    ''' </summary>
    Public Shared Function GetLastStateAgencyInvoiceTransaction(IsEBT As Boolean) As StateAgencyInvoice
        Return DataServicesFactory.GetFinanceDataService().GetLastStateAgencyInvoiceTransaction(IsEBT)
    End Function
End Class
