' Extends LookupBase with a 16-bit CalculationFactor, auto-implemented and marked as a data
' member.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class IncomeFrequency
        Inherits LookupBase
        <DataMember()> Public Property CalculationFactor As Int16
    End Class
End Namespace
