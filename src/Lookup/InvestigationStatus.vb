' Lookup entry for investigation statuses; it adds no extra members.
Namespace Lookup
    <Serializable()>
    Public Class InvestigationStatus
        Inherits LookupBase

    End Class
End Namespace
