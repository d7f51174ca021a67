''' <summary>
''' Holds a serializable record of one adjustment to a rebate invoice: its date, amount, reason and
''' owning invoice ID. Two shared methods load and save it through the finance data service.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class RebateInvoiceAdjustment
    Inherits ModelBase


    <System.Runtime.Serialization.DataMember()>
    Public Property AdjustmentDate As DateTime


    <System.Runtime.Serialization.DataMember()>
    Public Property Amount As Decimal


    <System.Runtime.Serialization.DataMember()>
    Public Property Reason As String

    <System.Runtime.Serialization.DataMember()>
    Public Property RebateInvoiceID As Integer

    ''' <summary>
    ''' Called by RebateInvoice's ID setter whenever that ID is set to a nonzero value.
    ''' </summary>
    Public Shared Function GetRebateInvoiceAdjustmentByRebateInvoiceID(RebateInvoiceID As Integer) As RebateInvoiceAdjustment
        Dim FDS As IFinanceDataService = DataServicesFactory.GetFinanceDataService
        Dim adjustment = FDS.GetRebateInvoiceAdjustmentByRebateInvoiceID(RebateInvoiceID)
        Return adjustment
    End Function

    Public Shared Sub SaveRebateInvoiceAdjustment(rebateInvoiceAdjustment As RebateInvoiceAdjustment)
        Dim FDS As IFinanceDataService = DataServicesFactory.GetFinanceDataService
        FDS.SaveRebateInvoiceAdjustment(rebateInvoiceAdjustment)
    End Sub

End Class
