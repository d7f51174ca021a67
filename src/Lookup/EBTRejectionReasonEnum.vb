Namespace Lookup
''' <summary>
''' Only one reason exists, and any value other than 1 matches no member.
''' </summary>
<Serializable>
Public Enum EBTRejectionReasonEnum
    NTEAdjustment = 1
End Enum
End Namespace
