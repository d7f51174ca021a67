' Lookup entry for nutrition education class modes; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()> _
    Public Class NutritionEducationClassMode
        Inherits LookupBase

    End Class
End Namespace
