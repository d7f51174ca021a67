' Lookup entry for training event types; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()> _
    Public Class TrainingEventType
        Inherits LookupBase
    End Class
End Namespace
