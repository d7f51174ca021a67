Imports Tormevo.Framework.Attributes

Partial Public Class PriceSurvey

    ''' <summary>
    ''' Price survey status IDs. Blank (1) is a survey not yet submitted, Submitted (2) an active
    ''' one, 3 to 5 the denials and 6 a survey deleted from the system. The other names are the
    ''' same IDs as the search results and validation read them.
    ''' </summary>
    Public Enum PriceSurveyStatuses
        Blank = 1
        Unsubmitted = 1
        Submitted = 2
        Active = 2
        Current = 2
        DeniedEarlySubmission = 3
        DeniedPriceOverage = 4
        DeniedResubmissionDenial = 5
        <StringEnumValue("Deleted")> DeletedFromSystem = 6
        <StringEnumValue("Deleted")> Deleted = 6
    End Enum

    ''' <summary>
    ''' The status text shown for a survey; a submitted one shows Expired, Pending or Current by its
    ''' dates.
    ''' </summary>
    Public Enum PriceSurveyStatusesDisplay
        <StringEnumValue("Unsubmitted")> Unsubmitted
        <StringEnumValue("Pending")> Pending
        <StringEnumValue("Current")> Current
        <StringEnumValue("Expired")> Expired
        <StringEnumValue("Denied Early Submission")> DeniedEarlySubmission
        <StringEnumValue("Denied Price Overage")> DeniedPriceOverage
        <StringEnumValue("Denied Resubmission")> DeniedResubmissionDenial
    End Enum

    ''' <summary>
    ''' The submission rule a PriceSurveyValidationException reports as broken.
    ''' </summary>
    Public Enum PriceSurveySubmissionRule
        MinimumInventoryViolated = 1
        ExceededMaximumActivePriceSurveys = 2
        DuplicateEffectiveDates = 3
    End Enum

    ''' <summary>
    ''' The rules a price survey validation result lists as broken.
    ''' </summary>
    Public Enum PriceSurveyValidationRules
        DuplicateEffectiveDateFound = 1
        MissingMinimumInventory = 2
        FutureSubmissionLimitExceeded = 3
        EarlySubmission = 4
        ExceedNTE = 5
    End Enum

End Class
