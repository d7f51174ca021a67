''' <summary>
''' Valid is 0; the six failures pair implausible or impossible with Min, Max or Max_Min.
''' </summary>
Public Enum WICElementValidationResult
    Valid
    Failed_Implausable_Min
    Failed_Implausable_Max
    Failed_Implausable_Max_Min
    Failed_Impossible_Min
    Failed_Impossible_Max
    Failed_Impossible_Max_Min
End Enum
