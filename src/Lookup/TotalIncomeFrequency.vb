' Lookup type that adds no members of its own to LookupBase.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class TotalIncomeFrequency
        Inherits LookupBase

    End Class
End Namespace
