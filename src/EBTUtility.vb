''' <summary>Identifies the activity type of an EBT transaction.</summary>
Public Enum EBTTransActivityTypeEnum
    ''' <summary>
    ''' Values start at 1, so 0 matches no activity type.
    ''' </summary>
    EBTCardIssuance = 1
    EBTCardDeactivation = 2
    FIIssuance = 3
    Purchases = 4
End Enum

''' <summary>
''' These values are fixed transaction codes, not sequence positions, and are not in ascending
''' order. Keep each number exactly as written when you edit.
''' </summary>
Public Enum EBTRedemptionTransactionTypeEnum
    Purchase = 305
    ReversalOrCancellation = 411
    CurrentManualAutgorizationHold = 104
End Enum

Public Enum EBTRedemptionDiscrepancyId
    ''' <summary>
    ''' Values start at 1. New discrepancy kinds continue after 5.
    ''' </summary>
    BenefitActivityRedemptionCountMismatch = 1
    '' Purchase data from NSSP, MWS, or FM are verified that no purchase occurred while the EBT Card is not in redeemable benefits state. 
    PuchaseOutofTimeframe = 2
    '' Purchase data from NSSP, MWS, or FM are compared against previously entered authorized date range for particular individual food benefit.
    PuchaseInUnauthorizedVendors = 3
    '' Protype AuthorizedVendor table. Purchase data from NSSP, MWS, or FM are compared against verified (authorized) vendors.
    PuchasesAfterEBTCardDeactivated = 4
    '' Purchases that occured on a deactivated EBT card will result in a discrepancy regardless of date range.    
    ExceedsNTEAmount = 5
End Enum

''' <summary>
''' The FM-prefixed members repeat seven of the actions above, with their own numbers from 11 to
''' 17. New members should go after 17 so neither range moves.
''' </summary>
Public Enum EBTActivityMessageTypeEnum
    CreateEBA = 1
    IssueEBTCard = 2
    DeactivateEBTCard = 3
    VoidFI = 4
    ReplaceEBTCard = 5
    UnlockPIN = 6
    AdjustBenefits = 7
    PartialVoidFI = 8
    UpdateEBA = 9
    ReplacementTransaction = 10
    FMCreateEBA = 11
    FMIssueEBTCard = 12
    FMDeactivateEBTCard = 13
    FMVoidFI = 14
    FMReplaceEBTCard = 15
    FMUpdateEBA = 16
    FMAdjustBenefits = 17
End Enum
