''' <summary>
''' Which care plan of a pregnant woman the care plan service puts together.
''' </summary>
Public Enum CarePlanType
    Prenatal = 1
    Postpartum = 2
End Enum
