' Declares a lookup entry that keeps only the fields LookupBase provides.
Namespace Lookup
<Serializable()> _
Public Class MedicalHome
    Inherits LookupBase

    Public Sub New()
    End Sub

End Class
End Namespace
