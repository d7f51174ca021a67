' Referral kinds numbered upward from 1, so MH is 8. Display strings replace underscores with
' spaces; for example, Low_Hemoglobin shows as "Low Hemoglobin".
Imports Tormevo.Framework.Attributes
Public Enum ReferralType
    <StringEnumValue("Immunization")> Immunization = 1
    <StringEnumValue("Low Hemoglobin")> Low_Hemoglobin
    <StringEnumValue("Homeless")> Homeless
    <StringEnumValue("SNAP")> SNAP
    <StringEnumValue("Medicaid")> Medicaid
    <StringEnumValue("TANF")> TANF
    <StringEnumValue("School Lunch")> School_Lunch
    <StringEnumValue("MH")> MH
End Enum
