' Numbers assessment outcomes by position: Pass is 1, Fail is 2 and Abandoned is 3.
Namespace Lookup
<Serializable>
Public Enum ctAssessmentTypeEnum
    Pass = 1
    Fail
    Abandoned
End Enum
End Namespace
