' Extends LookupBase with a single Boolean IsWICClinic flag, marked as a data member, which is
' False until set.
Namespace Lookup
    <Serializable()> Public Class LengthWeightReferralSource
        Inherits LookupBase

        Private _IsWICClinic As Boolean
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property IsWICClinic() As Boolean
            Get
                Return _IsWICClinic
            End Get
            Set(ByVal value As Boolean)
                _IsWICClinic = value
            End Set
        End Property

    End Class
End Namespace
