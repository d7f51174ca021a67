' Two ID kinds, numbered 1 and 2, whose display strings match their member names.
Imports Tormevo.Framework.Attributes
Public Enum NextUniqueIDType
    <StringEnumValue("ParticipantID")> ParticipantID = 1
    <StringEnumValue("WicID")> WicID = 2
End Enum
