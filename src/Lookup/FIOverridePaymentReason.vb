' Extends LookupBase with an overridable, nullable SelectVendor flag whose getter reports an unset
' value as False.
Namespace Lookup
    <Serializable()> Public Class FIOverridePaymentReason
        Inherits LookupBase
        Private m_SelectVendor As Nullable(Of Boolean)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property SelectVendor() As Nullable(Of Boolean)
            Get
                ' Callers therefore read False, never Nothing, even though the setter can still
                ' store Nothing.
                If Not m_SelectVendor.HasValue Then Return False
                Return m_SelectVendor.Value
            End Get
            Set(ByVal value As Boolean?)
                m_SelectVendor = value
            End Set
        End Property
    End Class
End Namespace
