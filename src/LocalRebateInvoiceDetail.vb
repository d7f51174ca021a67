' Pairs a rebate invoice detail with its EBT and FI paid dates.
Option Explicit On
Option Strict On


Public Class LocalRebateInvoiceDetail
    Inherits ModelBase

    Public Property invoiceDetail As Model.RebateInvoiceDetail
    Public Property EBTPaidDate As Date
    Public Property FIPaidDate As Date?

End Class
