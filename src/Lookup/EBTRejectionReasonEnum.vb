Namespace Lookup
''' <summary>
''' Only one reason exists; NoRejectionReason (0) is what a transaction carries until it is
''' rejected, and any other value matches no member.
''' </summary>
<Serializable>
Public Enum EBTRejectionReasonEnum
    NoRejectionReason = 0
    NTEAdjustment = 1
End Enum
End Namespace
