''' <summary>Identifies each of the Nutrition Service Areas</summary>
Public Enum FundEnum
    ''' <summary>
    ''' Values start at 1, so an unset Integer field (0) matches no fund and has to be handled
    ''' on its own.
    ''' </summary>
    NSA = 1
    Food = 2
    BFPC = 3
    FarmersMarket = 4
    Infrastructure = 5
End Enum

''' <summary>Identifies the issuance status of future food benefits</summary>
Public Enum FutureIssuanceStatusEnum
    ''' <summary>
    ''' Values start at 1, so the default 0 is not a valid issuance status.
    ''' </summary>
    PendingSignature = 1
    AlreadyIssued = 2
    NotCertified = 3
    AvailableForIssuance = 4
    NotEligible = 5
End Enum

''' <summary>
''' Identifies the different age categories for Food Benefit Rules.
''' </summary>
Public Enum FoodAgeCategoryEnum
    ''' <summary>
    ''' Each category has a fixed value, so you can reorder or insert members without shifting
    ''' the existing numbers. Keep new values after 13. None (0) is passed where no age
    ''' category applies, as for women.
    ''' </summary>
    None = 0
    Month0 = 1
    Months1To3 = 2
    Months4To5 = 3
    Months6To11 = 4
    Months12To23 = 5
    Years2To5 = 6
    Years8To65 = 7
    ''' <summary>
    ''' The categories FoodInstrumentQuantityValidator groups by: infants, medical exceptions under
    ''' and over 12 months, over 12 months, and the other WIC participants.
    ''' </summary>
    Months0To3 = 8
    Months6To12 = 9
    MedicalUnder12 = 10
    AgeOver12 = 11
    MedicalOver12 = 12
    WIC = 13
End Enum

''' <summary>
''' Identifies how the Formla Given question was answered
''' </summary>
Public Enum FormulaGivenAmountEnum
    ''' <summary>
    ''' Values start at 1, and NotApplicable is a real member, so 0 (the default) means the
    ''' question was never answered.
    ''' </summary>
    NotApplicable = 1
    FullyBreastfed = 2
    PartiallyBreastfedLessThan50 = 3
    PartiallyBreastfedMoreThan50 = 4
    FullyFormulaFed = 5
End Enum

''' <summary>
''' Identifies an Family as either a Household, a Compliance Buy Household, or a EducationBuy Household.
''' </summary>
Public Enum FamilyTypeEnum As Short
    ''' <summary>Identifies a Household family.</summary>
    Household = 1
    ''' <summary>Identifies a household that is being used exclusively to house Compliance Buy process data. Synthetic.</summary>
    ComplianceBuyHousehold = 2
    ''' <summary>Identifies a household that is being used exclusively to house Education Buy process data. Synthetic.</summary>
    EducationBuyHousehold = 3
End Enum

''' <summary>
''' to identify status of the Patient
''' </summary>
Public Enum FamilyStatusEnum As Short
    ''' <summary>
    ''' Backed by Short like FamilyTypeEnum. The default 0 is neither Active nor InActive.
    ''' </summary>
    Active = 1

    InActive = 2
End Enum
