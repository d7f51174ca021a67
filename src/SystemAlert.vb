' Numbers the system alerts, from eligibility proofs to record updates, and gives each one a
' readable label through StringEnumValue.
Imports Tormevo.Framework.Types
Imports Tormevo.Framework.Attributes
#Region "System Alert"

''' <summary>
''' Every value is explicit, so each alert keeps its number wherever it is declared. The values
''' cover 1 to 17 with 9 skipped, which gives 16 alerts.
''' </summary>
Public Enum SystemAlert
    <StringEnumValue("Eligibility - Proof of Identity Required")>
    Eligibility_Proof_of_Identity_Required = 1
    <StringEnumValue("Eligibility - Proof of Residency Required")>
    Eligibility_Proof_of_Residency_Required = 2
    <StringEnumValue("Eligibility - Proof of Income Required")>
    Eligibility_Proof_of_Income_Required = 3
    <StringEnumValue("Eligibility - Proof of Pregnancy Required")>
    Eligibility_Proof_of_Pregnancy_Required = 4
    <StringEnumValue("Presumptive Eligibility for Pregnant Woman")>
    Presumptive_Eligibility_for_Pregnant_Woman = 5
    <StringEnumValue("Expired Prescription Alert")>
    Expired_Prescription_Alert = 6
    <StringEnumValue("Family Composition Change")>
    Family_Composition_Change = 7
    <StringEnumValue("Bloodwork Due")>
    Bloodwork_Due = 8
    ''' <summary>
    ''' Numbering resumes at 10. No member has the value 9, so casting 9 gives an unnamed value.
    ''' </summary>
    <StringEnumValue("Update Estimated Delivery Date")>
    Update_Estimated_Delivery_Date = 10
    <StringEnumValue("Update Gender")>
    Update_Gender = 11
    <StringEnumValue("Delete Pregnancy History")>
    Delete_Pregnancy_History = 12
    <StringEnumValue("Update Applicant Category")>
    Update_Applicant_Category = 13
    <StringEnumValue("Update Date of Birth")>
    Update_Date_of_Birth = 14
    <StringEnumValue("Delete Participation")>
    Delete_Participation = 15
    ''' <summary>
    ''' Labels are not always the member name with spaces; this one reads Height/Weight.
    ''' </summary>
    <StringEnumValue("Height/Weight Deferred")>
    Height_Weight_Deferred = 16
    ''' <summary>
    ''' The label spells out Certification, where the member name shortens it.
    ''' </summary>
    <StringEnumValue("Update Certification End Date")>
    Update_Cert_End_Date = 17
End Enum

#End Region
