Imports Tormevo.Framework.Attributes
''' <summary>
''' Enum for the status in the form of an ENUM
''' </summary>
Public Enum TrainingStatus
    ''' <summary>
    ''' Numbering starts at 1 and the rest follow implicitly, W = 2 through M = 7, so zero is
    ''' not a status. MC and M are distinct codes.
    ''' </summary>
    <StringEnumValue("Unknown")>
    U = 1

    <StringEnumValue("Waived")>
    W

    <StringEnumValue("Completed")>
    C

    <StringEnumValue("Pending")>
    P

    <StringEnumValue("Scheduled")>
    S

    <StringEnumValue("MissedClass")>
    MC

    <StringEnumValue("Missed")>
    M
End Enum
