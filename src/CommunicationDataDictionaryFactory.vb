' Picks and builds the data dictionary for one communication template type. The caller passes the
' vendor ID and every optional record ID at once, and each branch uses only the vendor ID and at
' most one of the others. Template types with no branch get Nothing, so callers must check the
' result before using it.
Option Explicit On
Option Strict On

Public Class CommunicationDataDictionaryFactory

    ''' <summary>
    ''' The nullable IDs go to the constructors as they are, with no null check here. A template
    ''' type whose needed ID was left Nothing still gets a dictionary, built with that empty ID.
    ''' </summary>
    Public Shared Function GetDataDictionary(
                            ByVal Type As CommunicationTemplateType,
                            ByVal VendorID As Integer,
                            ByVal VendorAuthorizationStepID As Integer?,
                            ByVal VendorPriceSurveyID As Integer?,
                            ByVal VendorMonitorVisitID As Integer?,
                            ByVal PeerGroupID As Integer?,
                            ByVal InvestigationID As Integer?,
                            ByVal PriceAnalysisID As Integer?,
                            ByVal VendorViolationCmpID As Integer?,
                            ByVal VendorDisqualificationID As Integer?,
                            ByVal VendorStaffEventID As Integer?,
                            ByVal VendorAppealID As Integer?,
                            Optional ByVal VendorPriceSurveyOverpayment As Decimal = 0) As ICommunicationDataDictionary

        Select Case Type
            Case CommunicationTemplateType.MassCommunication
                Return New MassCommunicationDataDictionary(VendorID)
            ' InviteToTraining and TrainingNotification build the same dictionary from the same
            ' staff event ID. They differ only in the template type the caller holds.
            Case CommunicationTemplateType.InviteToTraining
                Return New TrainingNotificationDataDictionary(VendorID, VendorStaffEventID)
            Case CommunicationTemplateType.ApplicationAcceptance
                Return New AuthorizationDataDictionary(VendorID, VendorAuthorizationStepID)
            Case CommunicationTemplateType.ApplicationRejection
                Return New AuthorizationDenialDataDictionary(VendorID, VendorAuthorizationStepID)
            Case CommunicationTemplateType.ApplicationWithdrawnAcknowledgement
                Return New ApplicationWithdrawnDataDictionary(VendorID, VendorAuthorizationStepID)
            Case CommunicationTemplateType.PriceSurveyRejected
                Return New PriceSurveyRejectDataDictionary(VendorID, VendorPriceSurveyID)
            Case CommunicationTemplateType.FoodBasketAnalysisRejected
                Return New FoodBasketRejectDataDictionary(VendorID, VendorPriceSurveyID)
            ' MonitoringVisit and MonitoringVisitFail give identical dictionaries, so nothing in
            ' the dictionary tells a pass from a fail.
            Case CommunicationTemplateType.MonitoringVisit
                Return New MonitoringVisitDataDictionary(VendorID, VendorMonitorVisitID)
            Case CommunicationTemplateType.MonitoringVisitFail
                Return New MonitoringVisitDataDictionary(VendorID, VendorMonitorVisitID)
            Case CommunicationTemplateType.PeerGroupAssignment
                Return New PeerGroupAssignmentDataDictionary(VendorID, PeerGroupID)
            ' Three template types share the investigation dictionary, all keyed by
            ' InvestigationID.
            Case CommunicationTemplateType.Investigation, CommunicationTemplateType.ViolationsAssessed, CommunicationTemplateType.ViolationWarningLetter
                Return New InvestigationDataDictionary(VendorID, InvestigationID)
            ' Inventory audit, high risk and high risk removal take only the vendor ID, so the
            ' other IDs have no effect for these types.
            Case CommunicationTemplateType.InventoryAudit
                Return New InventoryAuditDataDictionary(VendorID)
            Case CommunicationTemplateType.HighRisk
                Return New HighRiskDataDictionary(VendorID)
            Case CommunicationTemplateType.HighRiskRemoval
                Return New HighRiskDataDictionary(VendorID)
            Case CommunicationTemplateType.CMPAssessed
                Return New CMPAssessedDataDictionary(VendorID, VendorViolationCmpID)
            Case CommunicationTemplateType.DisqualificationAssessed
                Return New DisqualificationDataDictionary(VendorID, VendorDisqualificationID)
            Case CommunicationTemplateType.TrainingNotification
                Return New TrainingNotificationDataDictionary(VendorID, VendorStaffEventID)
            Case CommunicationTemplateType.CaseFileAppeal
                Return New CaseFileAppealDataDictionary(VendorID, VendorAppealID)
            Case CommunicationTemplateType.AppealOutcomeNotification
                Return New AppealOutcomeNotificationDataDictionary(VendorID, VendorAppealID)
            ' This is the only branch that uses the overpayment amount. If the caller leaves it
            ' out, the dictionary is built with 0.
            Case CommunicationTemplateType.PriceSurveyOverpayment
                Return New VendorPriceSurveyOverpaymentDataDictionary(VendorID, VendorPriceSurveyOverpayment)
            ' Unlisted types, including any added to the enum later, fall through to Nothing
            ' instead of raising an error.
            Case Else
                Return Nothing
        End Select
    End Function

End Class
