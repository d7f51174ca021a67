' Models a dated, reasoned amount adjustment to a state agency invoice, saved and totalled through
' the finance data service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class StateAgencyInvoiceAdjustment
    Inherits ModelBase


    <DataMember()>
    Public Property StateAgencyInvoiceID As Integer

    <DataMember()>
    Public Property AdjustmentDate As Date

    <DataMember()>
    Public Property Amount As Decimal

    <DataMember()>
    Public Property Reason As String

    ''' <summary>
    ''' Saves or updates this adjustment and returns the service's integer result.
    ''' </summary>
    Public Function SaveAdjustment() As Integer
        Return DataServicesFactory.GetFinanceDataService().SaveOrUpdateStateAgencyInvoiceAdjustment(Me)
    End Function

    ''' <summary>
    ''' The service sums all adjustments for one invoice ID.
    ''' </summary>
    Public Shared Function GetTotalAdjustmentAmount(StateAgencyInvoiceID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetStateAgencyInvoiceAdjustmentTotal(StateAgencyInvoiceID)
    End Function
End Class
