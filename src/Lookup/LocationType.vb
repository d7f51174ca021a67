' Lookup entry for location types; it adds nothing beyond LookupBase.
Namespace Lookup
    <Serializable()>
    Public Class LocationType
        Inherits LookupBase


    End Class
End Namespace
