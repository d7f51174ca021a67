' Lookup entry for price analysis exceptions; it declares no members of its own.
Namespace Lookup
<Serializable()>
Public Class PriceAnalysisException
    Inherits LookupBase

End Class
End Namespace
