' Three submission targets for a transfer request, numbered 1 to 3, with display strings.
Imports Tormevo.Framework.Attributes
Public Enum InventoryTransferRequestSubmitToType
    <StringEnumValue("Outside of Tormevo")> OutsideOfTormevo = 1
    <StringEnumValue("Tormevo Proxy")> TormevoProxy = 2
    <StringEnumValue("MCH")> MCH = 3
End Enum
