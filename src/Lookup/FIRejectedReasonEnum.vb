' Numbers rejection reasons from 1 to 17. Notrejected is the explicit value 2 rather than 0, so
' "not rejected" is stored as 2 and a default 0 matches no member.
Namespace Lookup
<Serializable>
Public Enum FIRejectedReasonEnum
    UnKnownError = 1
    Notrejected = 2
    MisingVendor = 3
    UnreadableVendor = 4
    InvalidVendorNumber = 5
    StaleDate = 6
    EarlyCashing = 7
    StaleDatevoid30days = 8
    Missing1stsignature = 9
    Missingcountersignature = 10
    Signaturesdonotmatch = 11
    Altered = 12
    Unreasonabledollaramount = 13
    Secondpresentment = 14
    Overaccountmaximum = 15
    Purchasepricemissing = 16
    Stoppayment = 17
End Enum
End Namespace
