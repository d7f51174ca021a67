''' <summary>
''' Requires implementers to provide a parameterless Close method with no return value.
''' </summary>
Public Interface IViolationTriggeringEvent
    Sub Close()
End Interface
