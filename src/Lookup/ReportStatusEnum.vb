' Numbers three report states: UnSubmitted 1, Active 2 and Submitted 3. The value 0 matches none
' of them.
Namespace Lookup
<Serializable>
Public Enum ReportStatusEnum
    UnSubmitted = 1
    Active = 2
    Submitted = 3
End Enum
End Namespace
