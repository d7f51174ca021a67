' Data-contract record of one transaction against a sanction: the sanction it belongs to, a
' transaction type ID, an amount and a date. Sanction.SaveTransaction and
' Sanction.DeleteTransaction persist and remove it.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class SanctionToPayment
    Inherits ModelBase

    <DataMember()> _
    Public Property SanctionID() As Integer
        Get
            Return _SanctionID
        End Get
        Set(ByVal value As Integer)
            _SanctionID = value
        End Set
    End Property
    Private _SanctionID As Integer

    ''' <summary>
    ''' Type key kept as a raw integer, so nothing here ties it to a valid transaction type.
    ''' </summary>
    <DataMember()> _
    Public Property lkSanctionTransactionTypeID() As Integer
        Get
            Return _lkSanctionTransactionTypeID
        End Get
        Set(ByVal value As Integer)
            _lkSanctionTransactionTypeID = value
        End Set
    End Property
    Private _lkSanctionTransactionTypeID As Integer

    ''' <summary>
    ''' Decimal keeps money amounts free of binary rounding, and this class places no limit on the
    ''' sign.
    ''' </summary>
    <DataMember()> _
    Public Property AdjustmentAmount() As Decimal
        Get
            Return _AdjustmentAmount
        End Get
        Set(ByVal value As Decimal)
            _AdjustmentAmount = value
        End Set
    End Property
    Private _AdjustmentAmount As Decimal

    <DataMember()> _
    Public Property AdjustmentDate() As Date
        Get
            Return _AdjustmentDate
        End Get
        Set(ByVal value As Date)
            _AdjustmentDate = value
        End Set
    End Property
    Private _AdjustmentDate As Date

End Class
