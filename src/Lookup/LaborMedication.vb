' Declares a lookup entry whose ToString returns Name, so it displays as its name.
Namespace Lookup
<Serializable()> _
Public Class LaborMedication
    Inherits LookupBase

    Public Sub New()
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
End Namespace
