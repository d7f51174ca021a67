' Numbers the two override payment reasons as 1 and 2, leaving 0 unnamed.
Namespace Lookup
<Serializable>
Public Enum FIOverridePaymentReasonEnum
    Incorrectchecknumber = 1
    WrongVendor = 2
End Enum
End Namespace
