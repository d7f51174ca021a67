' Lookup entry for inventory survey statuses; it adds nothing to LookupBase.
Namespace Lookup
<Serializable()>
Public Class InventorySurveyStatus
    Inherits LookupBase

End Class
End Namespace
