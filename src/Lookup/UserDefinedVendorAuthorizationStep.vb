' Extends LookupBase with an IsReauthorization flag, marked as a data member and False until set;
' nothing here validates it.
Namespace Lookup
    <Serializable()> Public Class UserDefinedVendorAuthorizationStep
        Inherits LookupBase

        Private _IsReauthorization As Boolean
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property IsReauthorization() As Boolean
            Get
                Return _IsReauthorization
            End Get
            Set(ByVal value As Boolean)
                _IsReauthorization = value
            End Set
        End Property
    End Class
End Namespace
