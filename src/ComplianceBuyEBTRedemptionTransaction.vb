' Links one compliance buy to one EBT redemption transaction for data-contract serialization,
' carrying the receipt total and a list of detail records. Each navigation setter copies the ID of
' a non-null object into the matching ID property, so assigning an object keeps its key in step,
' while assigning Nothing leaves the previous key in place. The detail list is created lazily on
' first read, so callers can add to it without a null check. ClearModelFields runs the base reset
' first, then drops both linked objects and the detail list.
Imports System.Runtime.Serialization
Imports System.Collections.Generic

<DataContract()>
Public Class ComplianceBuyEBTRedemptionTransaction
    Inherits ModelBase
    'Properties.
#Region "PROPERTIES DECLARATION"
    <DataMember()>
    Public Property ComplianceBuyID() As Integer
    <DataMember()>
    Public Property EBTRedemptionTransactionID() As Integer
    <DataMember()>
    Public Property ReceiptTotalAmount() As Nullable(Of Decimal)
    <DataMember()>
    Public Property ComplianceBuy() As ComplianceBuy
        Get
            Return m_ComplianceBuy
        End Get
        Set(ByVal value As ComplianceBuy)
            m_ComplianceBuy = value
            ' Only a non-null buy updates ComplianceBuyID; assigning Nothing keeps the old key, so
            ' an ID of 42 stays 42 after the reference is cleared.
            If (m_ComplianceBuy IsNot Nothing) Then
                Me.ComplianceBuyID = m_ComplianceBuy.ID
            End If
        End Set
    End Property
    Private m_ComplianceBuy As ComplianceBuy
    <DataMember()>
    Public Property EBTRedemptionTransaction() As EBTRedemptionTransaction
        Get
            Return m_EBTRedemptionTransaction
        End Get
        Set(ByVal value As EBTRedemptionTransaction)
            m_EBTRedemptionTransaction = value
            ' Same rule as ComplianceBuy: a Nothing assignment clears the reference but not
            ' EBTRedemptionTransactionID.
            If (m_EBTRedemptionTransaction IsNot Nothing) Then
                Me.EBTRedemptionTransactionID = m_EBTRedemptionTransaction.ID
            End If
        End Set
    End Property
    Private m_EBTRedemptionTransaction As EBTRedemptionTransaction
    <DataMember()>
    Public Property ComplianceBuyEBTRedemptionTransactionDetails() As List(Of ComplianceBuyEBTRedemptionTransactionDetail)
        Get
            ' Because of this check, reading the list after it was set to Nothing, as
            ' ClearModelFields does, returns a fresh empty list rather than Nothing.
            If (m_ComplianceBuyEBTRedemptionTransactionDetails Is Nothing) Then
                m_ComplianceBuyEBTRedemptionTransactionDetails = New List(Of ComplianceBuyEBTRedemptionTransactionDetail)()
            End If
            Return m_ComplianceBuyEBTRedemptionTransactionDetails
        End Get
        Set(ByVal value As List(Of ComplianceBuyEBTRedemptionTransactionDetail))
            m_ComplianceBuyEBTRedemptionTransactionDetails = value
        End Set
    End Property
#End Region

    Public Overrides Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
        MyBase.ClearModelFields(TreatAsNew)

        ' These setters ignore the ID properties when given Nothing, so ComplianceBuyID and
        ' EBTRedemptionTransactionID survive this step.
        Me.ComplianceBuy = Nothing
        Me.EBTRedemptionTransaction = Nothing
        Me.ComplianceBuyEBTRedemptionTransactionDetails = Nothing

    End Sub

    Private m_ComplianceBuyEBTRedemptionTransactionDetails As List(Of ComplianceBuyEBTRedemptionTransactionDetail)
End Class
