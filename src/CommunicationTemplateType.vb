''' <summary>
''' The vendor letter templates that CommunicationDataDictionaryFactory fills, numbered from 1 in the
''' order it lists them.
''' </summary>
Public Enum CommunicationTemplateType
    MassCommunication = 1
    InviteToTraining = 2
    ApplicationAcceptance = 3
    ApplicationRejection = 4
    ApplicationWithdrawnAcknowledgement = 5
    PriceSurveyRejected = 6
    FoodBasketAnalysisRejected = 7
    MonitoringVisit = 8
    MonitoringVisitFail = 9
    PeerGroupAssignment = 10
    Investigation = 11
    ViolationsAssessed = 12
    ViolationWarningLetter = 13
    InventoryAudit = 14
    HighRisk = 15
    HighRiskRemoval = 16
    CMPAssessed = 17
    DisqualificationAssessed = 18
    TrainingNotification = 19
    CaseFileAppeal = 20
    AppealOutcomeNotification = 21
    PriceSurveyOverpayment = 22
End Enum
