' Data-contract link record that pairs one ACH payment request ID with one redemption override ID.
' It has no behavior of its own, so callers set and read both keys.
Imports System.Runtime.Serialization

<DataContract()>
Public Class EBTACHPaymentRequestToEBTRedemptionOverride : Inherits ModelBase

    ''' <summary>
    ''' An Integer key defaults to 0 when never assigned, and that cannot be told apart from an
    ''' explicit zero.
    ''' </summary>
    <DataMember()>
    Public Property EBTACHPaymentRequestID() As Integer
        Get
            Return _EBTACHPaymentRequestID
        End Get
        Set(ByVal value As Integer)
            _EBTACHPaymentRequestID = value
        End Set
    End Property
    Private _EBTACHPaymentRequestID As Integer

    <DataMember()>
    Public Property EBTRedemptionOverrideID() As Integer
        Get
            Return _EBTRedemptionOverrideID
        End Get
        Set(ByVal value As Integer)
            _EBTRedemptionOverrideID = value
        End Set
    End Property
    Private _EBTRedemptionOverrideID As Integer

End Class
