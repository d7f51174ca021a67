''' <summary>
''' The condition within a RiskFactorTypeEnum that a risk factor stands for. NONE is a type
''' that has no subtypes.
''' </summary>
Public Enum RiskFactorSubTypeEnum
    NONE = 0
    PRETERMBELOW38WEEKS_MEDASSISTED = 1
    LOWBIRTHWEIGHTBABY_NOT1STORPREVASSIST = 2
    MEDICAL_EXPLANATION = 3
    SEIZURE_DISORDER = 4
    RETAINED_PLACENTA = 5
    STILLBIRHT = 6
    AFTER13WEEKS = 7
    LESS18YEARSOLD = 8
    LESS18MONTHSFROMDELNEXTCONCEPTION = 9
    YES_SPINDICATED = 10
End Enum
