' Extends LookupBase with an integer PriorityLevel, a data member defaulting to zero; nothing here
' checks its range or order.
Namespace Lookup
    <Serializable()>
    Public Class WICTaskPriorityLevel
        Inherits LookupBase
        Private _PriorityLevel As Integer
        <Runtime.Serialization.DataMember()>
        Public Property PriorityLevel() As Integer
            Get
                Return _PriorityLevel
            End Get
            Set(ByVal value As Integer)
                _PriorityLevel = value
            End Set
        End Property
    End Class
End Namespace
