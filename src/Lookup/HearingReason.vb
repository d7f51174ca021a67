' Lookup entry for hearing reasons; it declares no extra members.
Namespace Lookup
    <Serializable()>
    Public Class HearingReason
        Inherits LookupBase

    End Class
End Namespace
