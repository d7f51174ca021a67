' Lookup entry for hearing types; it adds nothing beyond LookupBase.
Namespace Lookup
<Serializable()>
Public Class HearingType
    Inherits LookupBase

End Class
End Namespace
