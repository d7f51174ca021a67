' Numbers ten void reasons from 1 to 10. No member is 0, so an unset value matches no reason.
Namespace Lookup
<Serializable>
Public Enum FIVoidReasonEnum
    Damaged = 1
    Reprinted = 2
    Lost = 3
    Stolen = 4
    ClientMovedReturned = 5
    OfficeError = 6
    CustodyChange = 7
    FoodPrescriptionChange = 8
    ForcePay = 9
    NotUsedComplianceInvestigation = 10 '2.77
End Enum
End Namespace
