' Groups the numbered categories used in telehealth issuance: signature types, scanned and
' supporting document types, temporary-certification proofs and data sections.
#Region "Telehealth Issuance Enums"

''' <summary>
''' Counts up from 1, so BreastPumpIssuance is 6.
''' </summary>
Public Enum TelehealthSignatureType
    RightsAndResponsibilities = 1
    AffidavitforIdentity
    AffidavitforResidency
    AffidavitforIncome
    FoodBenefitsReceipt
    BreastPumpIssuance
End Enum

Public Enum TelehealthScannedDocumentType
    Contact = 0
    ChildHealth
    Pregnancy
    MedicalDocumentation
End Enum

''' <summary>
''' Starts at 1, so Other is 7.
''' </summary>
Public Enum TelehealthDocumentType
    ProofOfIdentity = 1
    ProofOfResidence
    ProofOfIncome
    FoodFormulaPrescription
    HtWtBloodworkFromDoctor
    ImmunizationRecord
    Other
End Enum

''' <summary>
''' Stored as a Byte and starts at 0.
''' </summary>
Public Enum TempCertificationToFullCertificationTypes As Byte
    ProofOfResidency = 0
    ProofOfIdentity
    ProofOfIncome
    ProofOfPregnancy
    PresumptiveRiskFactor
End Enum

Public Enum TelehealthDataType
    FamilyDemographics = 0
    FamilyAssessment
    ParticipantDemographics
    IncomeInformation
    AnthroLab
    HealthInformation
    EcoSocialAssessment
    DietaryAndHealth
    PrescribeFood
End Enum

#End Region
