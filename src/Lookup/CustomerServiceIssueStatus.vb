' Lookup entry for customer service issue statuses; it adds no members.
Namespace Lookup
<Serializable()>
Public Class CustomerServiceIssueStatus
    Inherits LookupBase

End Class
End Namespace
