' Lookup entry for monitoring visit observations; it adds no members.
Namespace Lookup
    <Serializable()> _
    Public Class MonitoringVisitObservation
        Inherits LookupBase


    End Class
End Namespace
