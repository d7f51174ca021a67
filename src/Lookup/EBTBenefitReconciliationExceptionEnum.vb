' Numbers four unmatched-record exception kinds from 1 to 4, so the default 0 names none of them.
Namespace Lookup
<Serializable>
Public Enum EBTBenefitReconciliationExceptionEnum
    UnmatchedEBTtransaction = 1
    UnmatchedTormevoIssuance = 2
    UnmatchedTormevoVoid = 3
    Unmatchedtransactiondetails = 4
End Enum
End Namespace
