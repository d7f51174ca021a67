' Lookup entry for peer group assignment manual override reasons; it declares no extra members.
Namespace Lookup
<Serializable()>
Public Class PeerGroupAssignmentManualOverrideReason
    Inherits LookupBase

End Class
End Namespace
