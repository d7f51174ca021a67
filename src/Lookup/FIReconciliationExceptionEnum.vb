' Numbers five reconciliation exception kinds from 1 to 5. No member uses 0.
Namespace Lookup
<Serializable>
Public Enum FIReconciliationExceptionEnum
    SerialNumberNotfound = 1
    VendorWicIdnotfound = 2
    DuplicateRedemption = 3
    FoodInstrumentTypeIdnotfound = 4
    PaidwithoutIssuance = 5
End Enum
End Namespace
