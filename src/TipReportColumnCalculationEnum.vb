''' <summary>
''' Names the calculations behind the TIP report's risk columns, from price variance and volume
''' checks to participant, sanction, inventory and monitoring findings. Numbering starts at 1 and
''' rises by one in declaration order, so TotalHighRiskAssessment is 35, and inserting a member
''' renumbers every member after it.
''' </summary>
Public Enum TipReportColumnCalculationEnum
    LowVarianceInPrice = 1
    LowVarianceComparedToMaximum
    HighPercentAtSamePrice
    HighVarianceInFormulaPrice
    HighAveragePriceInPeerGroup
    HighAveragePriceComparedToMAR
    RedeemedPriceHigherThanListPrice
    HighPercentOfHighPricedchecks
    HighVolumeOfWICBusiness
    LowVolumeOfWICBusiness
    VolumeOfWICBusiness
    InappropiateVolumeChange
    HighIncreaseInVolumeOverTime
    HighPercentOfGeographicAreaWICBusiness
    HighWICToTotalSalesRatio
    HighWICToSNAPRatio
    HighWICPlusSNAPToTotalSalesRatio
    MultipleParticipantComplaints
    CountOfSalesOutsideServiceArea
    TotalSalesOutsideServiceArea
    HighHealthRiskRedemption
    ConsecutiveCheckNumbers
    HighPercentOfManualFoodInstruments
    ExcessiveNumberOfCheckErrors
    VendorWithSanctions
    RecordedInvestigations
    AssociationsWithKnownViolators
    OwnershipsWithKnownViolators
    OccurencesWithInsufficientInventory
    NewVendor
    RandomlySelected
    MonitoringVisitIssues
    HighShelfPricesInPeerGroup
    MissedTraining
    TotalHighRiskAssessment
End Enum
