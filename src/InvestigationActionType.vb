' Members have no explicit values, so InventoryAudit is 0 and ComplianceBuy is 1.
Imports Tormevo.Framework.Attributes

Public Enum InvestigationActionType
    <StringEnumValue("Inventory Audit")> InventoryAudit
    <StringEnumValue("Compliance Buy")> ComplianceBuy
End Enum
