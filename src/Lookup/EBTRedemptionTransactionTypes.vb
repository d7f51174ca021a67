Namespace Lookup
<Serializable>
Public Enum EBTRedemptionTransactionTypeEnum
    Purchase = 1 'This is the EBT equivalent to the AD stand-in process, money moved without exception process, waiting for VTid
    ReversalCancellation = 2 'Screen Clinic Purchase
    ReversalCancellationnonsettling = 3 'Screen Clinic Purchase
    CurrentManualAuthorizationHold = 4 'Screen Clinic Purchase waiting for issuance to be pushed through to MCH "waiting for EBT card activation"
End Enum

'CR_Financial_Transaction_type_Code
Public Enum EBTRedemptionTransactionTypeCode
    ''' <summary>
    ''' These are codes, not the ordinals of EBTRedemptionTransactionTypeEnum: Purchase is 1 there
    ''' and 305 here. Map between the two by member name. ReversalCancellationnonsettling has no
    ''' counterpart here.
    ''' </summary>
    Purchase = 305 'Secured comes as unallocated money, requested
    ReversalCancellation = 411 'does not require authorization. This void is secured even though it will try not to settle should the issuance become converted to a manual authorization.  So, void is secured currently in the 411 file.  Requires that MCH void the transaction within 24 hours.
    CurrentManualAuthorizationHold = 104 'The hold is automatically created when the manual approval comes through to MCH, money moves without exception process. No void coming thru yet for that transaction.
End Enum
End Namespace
