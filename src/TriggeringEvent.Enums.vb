Imports Tormevo.Framework.Attributes

Partial Public Class TriggeringEvent

    ''' <summary>
    ''' What raised a vendor violation. ComplianceBuy and InventoryAudit are the names the
    ''' compliance buy and inventory audit use for CompliancePrice and Inventory.
    ''' </summary>
    Public Enum TriggeringEventType
        <StringEnumValue("Compliance Buy")> CompliancePrice = 1
        <StringEnumValue("Compliance Buy")> ComplianceBuy = 1
        <StringEnumValue("Inventory Audit")> Inventory = 2
        <StringEnumValue("Inventory Audit")> InventoryAudit = 2
        <StringEnumValue("Monitoring Visit")> MonitoringVisit = 3
    End Enum

End Class
