' Extends LookupBase with a TIPCode string that, unlike most properties here, has no DataMember
' attribute.
Namespace Lookup
    <Serializable()> Public Class VendorStoreType
        Inherits LookupBase

        Private _TIPCode As String
        Public Property TIPCode() As String
            Get
                Return _TIPCode
            End Get
            Set(ByVal value As String)
                _TIPCode = value
            End Set
        End Property

    End Class
End Namespace
