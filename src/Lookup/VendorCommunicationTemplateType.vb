' Lookup entry for vendor communication template types; it adds no members.
Namespace Lookup
<Serializable()>
Public Class VendorCommunicationTemplateType
    Inherits LookupBase

End Class
End Namespace
