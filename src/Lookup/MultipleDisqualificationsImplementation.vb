' Lookup entry for multiple disqualifications implementations; it declares no members of its own.
Namespace Lookup
<Serializable()>
Public Class MultipleDisqualificationsImplementation
    Inherits LookupBase

End Class
End Namespace
