' Ties one detail line of an EBT redemption transaction to its parent compliance-buy link record,
' with the receipt quantity and item cost for that line. Both navigation setters copy the ID of a
' non-null object into the matching ID property, and ClearModelFields runs the base reset before
' dropping the two references.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ComplianceBuyEBTRedemptionTransactionDetail
    Inherits ModelBase
    'Properties.
    <DataMember()>
    Public Property ComplianceBuyEBTRedemptionTransactionID() As Integer
    <DataMember()>
    Public Property EBTRedemptionTransactionDetailID() As Integer
    ''' <summary>
    ''' Non-nullable, so a value that was never set reads as 0, unlike the parent's nullable
    ''' ReceiptTotalAmount.
    ''' </summary>
    <DataMember()>
    Public Property ReceiptQuantity() As Decimal
    <DataMember()>
    Public Property ItemCost() As Decimal
    <DataMember()>
    Public Property ComplianceBuyEBTRedemptionTransaction() As ComplianceBuyEBTRedemptionTransaction
        Get
            Return m_ComplianceBuyEBTRedemptionTransaction
        End Get
        Set(ByVal value As ComplianceBuyEBTRedemptionTransaction)
            m_ComplianceBuyEBTRedemptionTransaction = value
            ' A Nothing assignment keeps the existing ComplianceBuyEBTRedemptionTransactionID;
            ' only a non-null parent overwrites it.
            If (m_ComplianceBuyEBTRedemptionTransaction IsNot Nothing) Then
                Me.ComplianceBuyEBTRedemptionTransactionID = m_ComplianceBuyEBTRedemptionTransaction.ID
            End If
        End Set
    End Property
    Private m_ComplianceBuyEBTRedemptionTransaction As ComplianceBuyEBTRedemptionTransaction
    <DataMember()>
    Public Property EBTRedemptionTransactionDetail() As EBTRedemptionTransactionDetail
        Get
            Return m_EBTRedemptionTransactionDetail
        End Get
        Set(ByVal value As EBTRedemptionTransactionDetail)
            m_EBTRedemptionTransactionDetail = value
            If (m_EBTRedemptionTransactionDetail IsNot Nothing) Then
                Me.EBTRedemptionTransactionDetailID = m_EBTRedemptionTransactionDetail.ID
            End If
        End Set
    End Property
    Private m_EBTRedemptionTransactionDetail As EBTRedemptionTransactionDetail

    Public Overrides Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
        MyBase.ClearModelFields(TreatAsNew)

        ' Clearing through the setters leaves both ID properties unchanged, because neither setter
        ' touches its ID when given Nothing.
        Me.ComplianceBuyEBTRedemptionTransaction = Nothing
        Me.EBTRedemptionTransactionDetail = Nothing

    End Sub
End Class
