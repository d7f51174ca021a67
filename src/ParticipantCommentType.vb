' Byte-backed comment categories numbered upward from 1, so Breastpump is 13. Each display string
' drops the underscore from its member name; for example, Family_Assessment shows as
' "FamilyAssessment".
Imports Tormevo.Framework.Attributes
Public Enum ParticipantCommentType As Byte
    ''' <summary>
    ''' All is an ordinary member at value 1, in the same range as the specific categories.
    ''' </summary>
    <StringEnumValue("All")> All = 1
    <StringEnumValue("Demographics")> Demographics
    <StringEnumValue("Income")> Income
    <StringEnumValue("FamilyAssessment")> Family_Assessment
    <StringEnumValue("DietaryAssessment")> Dietary_Assessment
    <StringEnumValue("HealthInformation")> Health_Information
    <StringEnumValue("AnthroLab")> Anthro_Lab
    <StringEnumValue("EcoSocial")> Eco_Social
    <StringEnumValue("AssignedRisk")> Assigned_Risk
    <StringEnumValue("CertificationSummary")> Certification_Summary
    <StringEnumValue("ReferralProgram")> Referral_Program
    <StringEnumValue("NutritionEducation")> Nutrition_Education
    <StringEnumValue("Breastpump")> Breastpump
End Enum
