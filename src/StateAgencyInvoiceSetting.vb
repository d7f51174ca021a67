' Holds per-item, check stock and EBT fee settings tied to a state agency invoice, and saves them
' either directly through the finance data service or by staging them in a caller's
' FinanceContext.
Imports System.Runtime.Serialization

<DataContract()>
Public Class StateAgencyInvoiceSetting
    Inherits ModelBase

#Region "Properies"

    <DataMember()>
    Public Property StateAgencyInvoiceID As Integer

    <DataMember()>
    Public Property PerItemFeeChargedByNC As Decimal

    <DataMember()>
    Public Property BankProcessingFeePerItem As Decimal

    <DataMember()>
    Public Property QuartelyCheckStockFee As Decimal

    <DataMember()>
    Public Property CostPerBoxOfCheckStock As Decimal

    <DataMember()>
    Public Property CheckStock As Integer

    <DataMember()>
    Public Property EBTFeePerMonth As Decimal

    <DataMember()>
    Public Property CostPerEBTCard As Decimal


#End Region

#Region "Public Methods"

    Public Function Save(Optional ByRef financeContext As FinanceContext = Nothing) As Integer
        If financeContext Is Nothing Then
            Return DataServicesFactory.GetFinanceDataService().SaveOrUpdateStateAgencyInvoiceSetting(Me)
        Else
            ' A positive ID marks an existing row as modified; otherwise the object is added as
            ' new. Nothing is written until the caller saves the context, which is why 0 is
            ' returned here.
            If Me.ID > 0 Then
                financeContext.StateAgencyInvoiceSettings.AttachAsModified(Me)
            Else
                financeContext.StateAgencyInvoiceSettings.AddObject(Me)
            End If
            Return 0
        End If
    End Function

#End Region

End Class
