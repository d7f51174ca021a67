' Follows FIRejectedReasonEnum for the first two values, 1 for an unknown error and 2 for not
' rejected. From 3 upward the two enums name different reasons.
Namespace Lookup
<Serializable>
Public Enum FMRejectedReasonEnum
    UnknownError = 1
    NotRejected = 2
    MissingFarmerMarketStamp = 3
    UnreadableFarmerMarketVendor = 4
    FarmerMarketNumberNotAuthorized = 5
    DepositedLate = 6
    MissingFirstSignature = 7
    EncodingError = 8
    SecondPresentmentNotAllowed = 9
    OverAccountMax = 10
    MissingMarketManagerStamp = 11
End Enum
End Namespace
