' Lookup entry for sources of drinking water; it adds nothing beyond LookupBase.
Namespace Lookup
<Serializable()>
Public Class SourceOfDrinkingWater
    Inherits LookupBase

End Class
End Namespace
