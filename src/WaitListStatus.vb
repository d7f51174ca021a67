''' <summary>
''' Where an entry of a wait list or a call list stands, worked out from its dates.
''' </summary>
Public Enum WaitListStatus
    Waiting = 1
    Certified = 2
    Removed = 3
End Enum
