' Declares a data-contract lookup entry that holds a month count in a backing field. The count
' defaults to 0, and the setter accepts any integer, negatives included.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class IssuanceFrequency
    Inherits LookupBase

    Private m_NumberOfMonths As Integer

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property NumberOfMonths As Integer
        Get
            Return m_NumberOfMonths
        End Get
        Set
            m_NumberOfMonths = Value
        End Set
    End Property
End Class

End Namespace
