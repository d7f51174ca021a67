' Lookup entry for wait list removal reasons; it adds nothing beyond LookupBase.
Namespace Lookup
    <Serializable()> _
    Public Class WaitListRemovalReason
        Inherits LookupBase

    End Class
End Namespace
