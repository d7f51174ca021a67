' Numbers the same eight statuses from 1 to 8. Status n here is bit 2^(n-1) in
' FICreationStatusBitEnum, e.g. Issued is 3 here and 4 there, so a direct cast between the two
' does not keep names.
Namespace Lookup
<Serializable>
Public Enum FICreationStatusEnum
    Printing = 1
    Pending = 2
    Issued = 3
    Voided = 4
    VoidedNotInHand = 5
    Redeemed = 6
    RedeemedAfterLDTS = 7
    RedeemedAfterExpiration = 8
End Enum
End Namespace
