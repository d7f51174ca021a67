' Declares a lookup entry that adds two Boolean data members, IsResultDeath and
' IsDeathBecauseofSpontaneousAbortion, both False until set.
Imports System.Runtime.Serialization

Namespace Lookup
<Serializable()> _
Public Class PregnancyBirthResult
    Inherits LookupBase

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property IsDeathBecauseofSpontaneousAbortion As Boolean

    <DataMember()> _
    Public Property IsResultDeath As Boolean

End Class
End Namespace
