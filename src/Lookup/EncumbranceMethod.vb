' Lookup entry for encumbrance methods; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()>
    Public Class EncumbranceMethod
        Inherits LookupBase

    End Class
End Namespace
