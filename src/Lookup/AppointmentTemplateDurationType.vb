' Lookup entry for appointment template duration types; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()>
    Public Class AppointmentTemplateDurationType
        Inherits LookupBase

    End Class
End Namespace
