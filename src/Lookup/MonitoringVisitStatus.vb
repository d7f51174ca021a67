' Lookup entry for monitoring visit statuses; it adds nothing to LookupBase.
Namespace Lookup
<Serializable()>
Public Class MonitoringVisitStatus
    Inherits LookupBase


End Class
End Namespace
