' Transfer request states with display strings, numbered 0 to 4.
Imports Tormevo.Framework.Attributes
Public Enum InventoryTransferRequestStatus
    ''' <summary>
    ''' RequestNull shares the "Request New" text with RequestNew, so display text alone cannot tell
    ''' them apart.
    ''' </summary>
    <StringEnumValue("Request New")> RequestNull = 0
    <StringEnumValue("Request New")> RequestNew = 1
    <StringEnumValue("Request Sent")> RequestSent = 2
    <StringEnumValue("Request Fulfilled")> RequestFulfilled = 3
    <StringEnumValue("Request Closed")> RequestClosed = 4
End Enum
