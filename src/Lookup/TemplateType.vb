' Lookup entry for template types; it adds no members.
Namespace Lookup
    <Serializable()> _
    Public Class TemplateType
        Inherits LookupBase

    End Class
End Namespace
