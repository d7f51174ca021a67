' Gives each status its own bit, from 1 to 128, so statuses can be combined with Or, e.g. Issued
' Or Voided gives 12.
Namespace Lookup
<Serializable>
Public Enum FICreationStatusBitEnum
    Printing = 1
    Pending = 2
    Issued = 4
    Voided = 8
    VoidedNotInHand = 16
    Redeemed = 32
    RedeemedAfterLDTS = 64
    RedeemedAfterExpiration = 128
End Enum
End Namespace
