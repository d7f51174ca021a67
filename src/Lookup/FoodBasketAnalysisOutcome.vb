' Lookup entry for food basket analysis outcomes; it adds no members.
Namespace Lookup
<Serializable()>
Public Class FoodBasketAnalysisOutcome
    Inherits LookupBase

End Class
End Namespace
