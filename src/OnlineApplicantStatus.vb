' Online applicant states with display strings; Pending is 1 and the rest follow, so Outdated is
' 4.
Imports Tormevo.Framework.Attributes
Public Enum OnlineApplicantStatus
    <StringEnumValue("Pending")> Pending = 1
    <StringEnumValue("Accepted")> Accepted
    <StringEnumValue("Denied")> Denied
    <StringEnumValue("Outdated")> Outdated
End Enum
