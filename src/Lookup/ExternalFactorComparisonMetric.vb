' Lookup entry for external factor comparison metrics; it declares no extra members.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    <DataContract()> _
    Public Class ExternalFactorComparisonMetric
        Inherits LookupBase

    End Class
End Namespace
