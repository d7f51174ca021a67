' Extends LookupBase with a Description string, a data-member property over a private field that
' is Nothing until set.
Namespace Lookup
    <Serializable()> Public Class FoodDistributionRule
        Inherits LookupBase

        Private _Description As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

    End Class
End Namespace
