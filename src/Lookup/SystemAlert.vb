' Declares a lookup entry that adds a title and a text string, neither of which is a data member.
Namespace Lookup
<Serializable()> _
Public Class SystemAlert
    Inherits LookupBase

    Public Sub New()
    End Sub

    Public Property Title As String

    Public Property Text As String


End Class
End Namespace
