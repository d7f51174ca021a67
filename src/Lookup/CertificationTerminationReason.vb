' Extends LookupBase with a nullable IsSystemDefined flag, a data member with three states: True,
' False, or Nothing when never set.
Namespace Lookup
    <Serializable()> Public Class CertificationTerminationReason
        Inherits LookupBase
        Private _IsSystemDefined As Nullable(Of Boolean)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property IsSystemDefined() As Nullable(Of Boolean)
            Get
                Return _IsSystemDefined
            End Get
            Set(ByVal value As Nullable(Of Boolean))
                _IsSystemDefined = value
            End Set
        End Property

    End Class
End Namespace
