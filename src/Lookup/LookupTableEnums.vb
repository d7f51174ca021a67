Namespace Lookup
#Region "Non-ID Support"

    ''' <summary>
    ''' Each number identifies an EBT processor and is a stored value, so keep every number fixed
    ''' when adding or reordering members.
    ''' </summary>
    Public Enum WICEBTSystemEnum
        JPMorgan = 1
        ACSXerox = 2
        CDPFIS = 3
        CSC = 4 ' CSC Global Payments
        Solutran = 5
        Gilbarco = 6
        DXC = 7
        Auxilium = 8
        Indiana = 9
        SPIRIT = 10
        TexasEPPICard = 11
        EPPICard = 12
        Florida = 13
    End Enum

    ''' <summary>
    ''' Values start at 1 and zero is not a member, so an unset Integer converts to an undefined
    ''' user type rather than to a real one.
    ''' </summary>
    Public Enum AppUserTypes
        [SystemUser] = 1
        [WICStaff] = 2
        [ExternalParticipant] = 3
        [ExternalVendor] = 4
    End Enum

    ''' <summary>
    ''' Numbers are not contiguous: 6 is skipped, and 42 to 44 and 67 are out of declaration order.
    ''' A new group must take an unused number, not one more than the line above it.
    ''' </summary>
    Public Enum BatchGroups
        'data mapped to TormeVoDB.BatchGroup
        VendorFile = 1 'VendorFileBatch
        StampFile = 2 'VendorFileBatch
        PriceFile = 3 'VendorFileBatch
        IssuanceFile = 4 'IssueFileBatch
        RedemptionFile = 5 'RedeemFileBatch
        NteCalculation = 7 'PrepayFileBatch
        FITypeCalculation = 8 'VendorBatch
        ReProcessExceptions = 9 'VendorBatch
        ObligationCalculation = 10 'VendorBatch
        HighRiskUpdate = 11 'FimsBatch
        ReminderAlertGeneration = 12 'AlertBatch
        MonitoringVisitRoutineNotification = 13 'AlertBatch
        VendorStatusUpdate = 14 'AlertBatch
        VendorSystemAlert = 15 'AddressAlertBatch
        ComplianceBuyUpdate = 16 'FimsBatch
        RebateInvoice = 17 'FinanceSystemFile
        FinanceSystemTransactionFile = 18 'FinanceSystemFile
        GadLocData = 19 'FinanceSystemFile
        ReprocessUnallocatedTransactions = 20 'ReprocessUnallocatedTx
        ClinicCertification = 21 'ClinicCertificationBatch
        InactivateExpiredUserAccounts = 22 'CRDSBatch (not used anymore)
        WICVendorBatchFile = 23 'OSVendorBatchFile
        WICCorporationBatchFile = 24 'OSVendorBatchFile
        CategorySubcategoryBatchFile = 25 'OSVendorBatchFile
        UPCPLUNTEBatchFile = 26 'OSVendorBatchFile
        RequestACHPaymentFile = 27 'ACHPayment
        CardChangeFile = 28 'EbtProcessFiles
        WICVendorOperationalActivationFile = 29 'EbtProcessFiles
        DailyBenefitActivityFile = 30 'EbtProcessFiles
        RedemptionFileEBT = 31 'EbtProcessFiles
        EbtFailures = 32 'EbtProcessFiles
        StaffTraining = 33 'StaffTrainingBatchFile
        ClinicNutritionEducation = 34 ' ClinicBatchFile
        FoodInstrumentRebateCalculation = 35 'OSCalculateFIRebate
        VirginiaCustomerServiceIssueFile = 36 'VirginiaCustomerServiceIssueFile
        ClinicAutoDialer = 37 ' ClinicBatchFile
        ClinicCheckOut = 38  'ClinicBatchFile
        ReconcileEBTBenefitActivity = 39 'ReconcileEBTBenefitActivityBatchFile
        ReconcileEBTRedemption = 40 'ReconcileEBTRedemptionBatchFile
        ClinicorLocalAgencyThresholdOverflow = 41
        'CDS (Comodity Distribution System)
        CndsNightlyBatchProcess = 42 'CndsBatchProcess.vb
        FamilyWorkFlowBatchProcess = 44 'CndsBatchProcess.vb
        ProgramCharacteristicsFTP = 43 'ProgramCharacteristicsFTP
        MasterCalendarCleanup = 67 'CndsBatchProcess.vb, must be spawned after CndsNightlyBatchProcess
        
        StaffAndCertificationReportsBatchProcess = 45 'StaffAndCertificationReportsBatchProcess
        WICtoMARODualParticipation = 46
        EnvironmentalHealthLab = 47
        FarmersMarketRedemptionFile = 48
        FarmersMarketIssuanceFile = 49
        AutoEMailer = 50
        MCHProductInventoryUpdate = 51
        PerformCAPOrderFTPTransfer = 52 'PerformCAPOrderFTPTransfer
        AutoSMS = 53
        InventoryMaintenance = 54
        MAROtoWICDualParticipation = 55
        ProcessExceptions = 56
        ProcessAidtoCountiesFile = 57
        VaMedicaidClaims837File = 58
        VaMedicaidAdvice835File = 59
        DualParticipation = 60
        MinimumAndSupplementalDataSet = 61
        SanctionedIndividualsDisqualify = 62
        FarmersMarketVendorFile = 63
        SanctionedIndividualsRequalify = 64
        OperationsSystem = 65
        ClinicSystem = 66
        TelehealthPortalDataCleanup = 68
        FMNPVendorBatchFile = 69
        InactivateFMNPEBTAccts = 70

        AutoBenefitsProcess = 71
        ''' <summary>
        ''' The EBT scheme, participant account, instrument and cross-reference files that the EBT
        ''' end-of-day run sends. EbtParticipantSchemeXrefFile is the highest value in use.
        ''' Declaration order is not value order, because 67 sits among the 40s, so find the next
        ''' free number from the largest value.
        ''' </summary>
        EbtSchemeFile = 72
        EbtParticipantAccountFile = 73
        EbtInstrumentFile = 74
        EbtParticipantSchemeXrefFile = 75
    End Enum

#End Region

End Namespace
