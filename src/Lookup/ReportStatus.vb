' Lookup entry for report statuses; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()> _
    Public Class ReportStatus
        Inherits LookupBase

    End Class
End Namespace
