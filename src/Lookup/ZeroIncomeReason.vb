Namespace Lookup
''' <summary>
''' A serializable subclass of LookupBase that adds only an empty public constructor.
''' </summary>
<Serializable()> _
Public Class ZeroIncomeReason
    Inherits LookupBase

    Public Sub New()
    End Sub

End Class
End Namespace
