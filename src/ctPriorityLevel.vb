''' <summary>
''' Six priority levels, where each member's value equals its number.
''' </summary>
Public Enum ctPriorityLevel
    PriorityLevel1 = 1
    PriorityLevel2
    PriorityLevel3
    PriorityLevel4
    PriorityLevel5
    PriorityLevel6

End Enum
