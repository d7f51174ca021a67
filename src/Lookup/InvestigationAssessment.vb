' Lookup entry for investigation assessments; it declares no members of its own.
Namespace Lookup
<Serializable()>
Public Class InvestigationAssessment
    Inherits LookupBase

End Class
End Namespace
