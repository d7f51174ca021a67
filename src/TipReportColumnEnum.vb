''' <summary>
''' Names the columns of the TIP report in order: agency and vendor identity, address, redemption
''' totals, the lettered redemption, volume, participant and other indicators, monitoring and
''' investigation counts, sanction reasons and types, and review details. AgencyCode is 1 and each
''' later member adds one, so StateAgencyViolationV is 65, and an inserted member shifts every value
''' after it.
''' </summary>
Public Enum TipReportColumnEnum
    AgencyCode = 1
    FiscalYear
    WICID
    NewVendor
    Training
    TypeofVendor
    RiskDesignation
    FNSNumber
    VendorName
    StreetNumber
    StreetName
    AdditionalAddress
    City
    State
    Zip
    ZipPlusFour
    AnnualWICRedemption
    RedemptionMonths
    RedemptionIndicatorA
    RedemptionIndicatorB
    RedemptionIndicatorC
    RedemptionIndicatorD
    VolumeIndicatorE
    VolumeIndicatorF
    VolumeIndicatorG
    VolumeIndicatorH
    VolumeIndicatorI
    VolumeIndicatorJ
    VolumeIndicatorK
    ParticipantIndicatorL
    ParticipantIndicatorM
    ParticipantIndicatorN
    ParticipantIndicatorO
    ParticipantIndicatorP
    OtherIndicatorQ
    OtherIndicatorR
    OtherIndicatorS
    OtherIndicatorT
    OtherIndicatorU
    OtherIndicatorV
    OtherIndicatorW
    OtherIndicatorX
    NumberofRoutineMonitoringVisits
    ComplianceInvestigations
    InvestigationsNotByState
    NumberofComplianceBuys
    NumberofInventoryAudits
    ReasonforSanctionsT
    ReasonforSanctionsA
    ReasonforSanctionsI
    ReasonforSanctionsO
    ReasonforSanctionsR
    ReasonforSanctionsF
    ReasonforSanctionsC
    ReasonforSanctionsU
    ReasonforSanctionsFSP
    TypeofSanctionD
    TypeofSanctionC
    TypeofSanctionF
    TypeofSanctionS
    TypeofSanctionNorW
    AdministrativeReview
    VendorAgreement
    DateReferredToFSP
    StateAgencyViolationV
End Enum
