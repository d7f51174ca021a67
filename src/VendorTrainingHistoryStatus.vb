' Vendor training history states numbered 1 to 4, each with a matching StringEnumValue label.
Imports Tormevo.Framework.Attributes
Public Enum VendorTrainingHistoryStatus
    <StringEnumValue("Invited")>
    Invited = 1
    <StringEnumValue("Registered")>
    Registered
    <StringEnumValue("Missed")>
    Missed
    <StringEnumValue("Completed")>
    Completed
End Enum
