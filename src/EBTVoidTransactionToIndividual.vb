' Serializable link record that pairs one EBT void transaction id with one individual id. Both are
' plain integers that default to 0 until set and are not validated.
Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class EBTVoidTransactionToIndividual
    Inherits ModelBase
    Private _EBTVoidTransactionID As Integer
    <DataMember()> _
    Public Property EBTVoidTransactionID() As Integer
        Get
            Return _EBTVoidTransactionID
        End Get
        Set(ByVal value As Integer)
            _EBTVoidTransactionID = value
        End Set
    End Property
    Private _IndividualID As Integer
    <DataMember()> _
    Public Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer)
            _IndividualID = value
        End Set
    End Property
End Class
