' Extends LookupBase with a Type string, marked as a data member and Nothing until set.
Namespace Lookup
    <Serializable()> Public Class IdentityDocumentType
        Inherits LookupBase
        Private _Type As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property

    End Class
End Namespace
