' Lookup entry for monitoring visit assessments; it declares no extra members.
Namespace Lookup
    <Serializable()>
    Public Class MonitoringVisitAssessment
        Inherits LookupBase

    End Class
End Namespace
