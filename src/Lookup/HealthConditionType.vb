' Declares a lookup entry that adds a plain type code string, which is not a data member.
Namespace Lookup
<Serializable()> _
Public Class HealthConditionType
    Inherits LookupBase

    Public Sub New()
    End Sub

    Public Property TypeCode As String

End Class
End Namespace
