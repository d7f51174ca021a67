''' <summary>
''' Serializable lookup type whose read-only InventoryAuditPriceFactors member returns Nothing on
''' each read.
''' </summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class InventoryAuditPriceFactorLevel
    Inherits Lookup.LookupBase

    <Runtime.Serialization.DataMember()> _
    Public ReadOnly Property InventoryAuditPriceFactors() As List(Of InventoryAuditPriceFactorLevel)
        Get
            Return Nothing
        End Get
    End Property

End Class
