' Extends LookupBase with a ShortName string, a data-member property over a private field that is
' Nothing until set.
Namespace Lookup
    <Serializable()> Public Class RiskFactorAssignmentType
        Inherits LookupBase
        Private _ShortName As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property ShortName() As String
            Get
                Return _ShortName
            End Get
            Set(ByVal value As String)
                _ShortName = value
            End Set
        End Property

    End Class
End Namespace
