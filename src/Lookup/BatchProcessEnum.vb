' Gives each batch job step a fixed integer, from 1 to 137 and then 143 and 144. Most members come
' in runs of consecutive values that share a subject: a create step and then a transmit step, a
' retrieve step and then a process step, or a Select, Calculate and Update triple. Every value is
' written out, so reordering lines changes nothing, but renumbering a member changes what a
' serialized number maps to. No member has the value 0, so a variable of this type that is never
' assigned matches no member.
Namespace Lookup
<Serializable>
Public Enum BatchProcessEnum
    ''' <summary>
    ''' Create and Transmit members come in adjacent pairs, with the create step one below its
    ''' transmit step, e.g. CreateIssuanceFile at 7 and TransmitIssuanceFileViaFTP at 8.
    ''' </summary>
    CreateVendorFile = 1
    TransmitVendorFileViaFTP = 2
    CreateVendorStampFile = 3
    TransmitVendorStampFileViaFTP = 4
    CreateMaximumAllowablePriceFile = 5
    TransmitMaximumAllowablePriceFileViaFTP = 6
    CreateIssuanceFile = 7
    TransmitIssuanceFileViaFTP = 8
    ''' <summary>
    ''' Here the pair starts with retrieval: the retrieve step takes the lower value and the process
    ''' step the next one, as RetrieveFinanceFileViaFTP 34 and ProcessFinanceFileIntoTormevo 35 do
    ''' below.
    ''' </summary>
    RetrieveRedemptionFileViaFTP = 9
    ProcessRedemptionFile = 10
    CreateFoodInstrumentRejectionOverrideFile = 11
    TransmitFoodInstrumentRejectionOverrideFileViaFTP = 12
    ''' <summary>
    ''' From here members come in threes of Select, a middle step, then Update or Save for one
    ''' subject, 13 to 15 for NteUpc. The same shape recurs at 36 to 41, 63 to 65, 76 to 78, 81 to
    ''' 86, 115 to 117 and 127 to 129, where the middle verb is sometimes Perform or Process.
    ''' </summary>
    SelectForNteUpc = 13
    CalculateNteUpc = 14
    UpdateForNteUpc = 15
    SelectForFIType = 16
    CalculateFIType = 17
    UpdateForFIType = 18
    SelectForReprocessException = 19
    CalculateReprocessException = 20
    UpdateForReprocessException = 21
    SelectRedemptionProbabilities = 22
    CalculateRedemptionProbabilities = 23
    UpdateRedemptionProbabilities = 24
    SelectFIForRebateCalculation = 25
    CalculateRebateCans = 26
    SaveRebateCalculation = 27
    VendorHighRiskBatch = 28
    VendorReminderAlertGeneration = 29
    VendorMonitoringVisitRoutineNotification = 30
    VendorStatusUpdate = 31
    VendorSystemAlerts = 32
    ComplianceBuyUpdate = 33
    RetrieveFinanceFileViaFTP = 34
    ProcessFinanceFileIntoTormevo = 35
    SelectingRecordsForCertificationBatch = 36
    PerformingCertificationBatch = 37
    UpdatingRecordsForCertificationBatch = 38
    SelectingRecordsForAppointmentCheckOutBatch = 39
    PerformingAppointmentCheckOutBatch = 40
    UpdatingRecordsForAppointmentCheckOutBatch = 41
    DeActivateAppUsersWithExpiredAccounts = 42
    ''' <summary>
    ''' From 43 to 54 the EBT file members come in threes: Generate, then Transmit, then
    ''' Process…Exceptions, e.g. 46, 47 and 48 for the EBTUPCPLUNTE file.
    ''' </summary>
    GenerateEBTFoodCatSubcatBatchFile = 43 '2.68
    TransmitEBTFoodCatSubcatBatchFileviaFTP = 44
    ProcessEBTFoodCatSubcatBatchFileExceptions = 45
    GenerateEBTUPCPLUNTEBatchFile = 46
    TransmitEBTUPCPLUNTEBatchFile = 47
    ProcessEBTUPCPLUNTEFileExceptions = 48
    GenerateEBTWICCorporationBatchFile = 49
    TransmitEBTWICCorporationBatchFileviaFTP = 50
    ProcessEBTWICCorporationBatchFileExceptions = 51
    GenerateEBTWICVendorBatchFile = 52
    TransmitEBTWICVendorBatchFileviaFTP = 53
    ProcessEBTWICVendorBatchFileExceptions = 54
    RetrieveEBTRedemptionFileviaFTP = 55
    ProcessEBTRedemptionFile = 56
    RetrieveEBTDailyBenefitActivityFileviaFTP = 57
    ProcessEBTDailyBenefitActivityFileviaFTP = 58
    RetrieveWICVendorOperationalActivationFileviaFTP = 59
    ProcessWICVendorOperationalActivationFileviaFTP = 60
    RetrieveCardChangeBatchFileviaFTP = 61
    ProcessCardChangeBatchFileviaFTP = 62
    SelectEBTFailures = 63
    ProcessEBTFailures = 64
    UpdateEBTFailures = 65
    GettingExternalNutritionTrainingRecords = 66
    UpdateStaffTrainingRecords = 67
    RetrievePrirerelCustomerServiceIssueViaFTP = 68
    ProcessPrirerelCustomerServiceIssueFileIntoTormevo = 69
    GenerateRebateBatchFile = 70
    TransmitRebateBatchFile = 71 '2.70
    GenerateEBTACHRequestPayment = 72
    TransmitEBTACHRequestPayment = 73
    ProcessEBTACHRequestPaymentFileExceptions = 74
    UpdateAppointmentAutoDialer = 75
    SelectforReconcilingEBTBenefitActivity = 76
    CalculationforReconcilingEBTBenefitActivity = 77
    UpdatetheReconciledEBTBenefitActivityinformation = 78
    RetrieveGADLOCFile = 79
    ProcessGADLOCData = 80
    SelectReconcileEBTRedemption = 81
    PerformReconcileEBTRedemption = 82
    UpdateReconcileEBTRedemption = 83
    SelectClinicorLocalAgencyThresholdOverflowdata = 84
    CalculateClinicorLocalAgencyThresholdOverflowinformation = 85
    UpdateClinicorLocalAgencyThresholdOverflowInformation = 86
    ''' <summary>
    ''' These two share their verbs with the ReadFromMessageQueue (9) and ParseMessageQueueMessage
    ''' (10) members of BatchProcessSteps, but their numbers differ, so a cast between the two enums
    ''' does not keep the meaning.
    ''' </summary>
    ReadFromCNDSPublishMessageQueue = 87    '2.88
    ParseMQMessages = 88    '2.88
    UpdateIndividualAndFamilyRecords = 89
    CreateProgramCharacteristicsFile = 90
    TransmitProgramCharacteristicsFile = 91
    SummarizeAndUpdateWorkFlowReport = 92
    SummarizeAndUpdateStaffReportAndCertificationReport = 93
    CreateWICParticipationFile = 94
    TransmitWICParticipationFile = 95
    DownloadEnvironmentalHealthLabFile = 96
    ProcessLabRecords = 97
    CreateFarmersMarketIssuanceFile = 98
    TransmitFarmersMarketIssuanceFile = 99
    DownloadFarmersMarketRedemptionFile = 100
    ProcessFarmersMarketRedemptionFile = 101
    SendAutoDialerEmails = 102
    GenerateCAPOrders = 103
    SendCAPOrders = 104
    ReceiveCAPInvoices = 105
    ProcessCAPInvoices = 106
    SendAutoSMSMessages = 107
    CheckForLowInventory = 108
    DownloadMCHWarehouseInventory = 109
    UpdateMCHWarehouseInventory = 110
    DownloadMaroParticipationFile = 111
    ProcessMaroParticipationFile = 112
    DownloadExceptionFiles = 113
    ProcessExceptionFiles = 114 '2.63
    SelectUnallocatedTransactions = 115 '2.62
    ProcessUnallocatedTransactions = 116 '2.62
    UpdateUnallocatedTransactions = 117 '2.62
    RetrieveAidtoCountiesFile = 118 '2.65
    ProcessAidtoCountiesFile = 119  '2.65
    GenerateMedicaidClaims837File = 120 '2.65
    TransmitMedicaidClaims837FileViaFtp = 121 '2.65
    RetrieveMedicaidAdvice835FileViaFtp = 122 '2.65
    ProcessMedicaidAdvice835File = 123
    UpdateDualParticipationRecords = 124 '2.78
    MinimumAndSupplementalDataSetFileviaFTP = 125  '2.79
    DisqualifySanctionedIndividuals = 126 '2.64
    SelectForNteFI = 127 '2.66
    CalculateNteFI = 128 '2.66
    UpdateForNteFI = 129 '2.66
    CreateFarmersMarketVendorFile = 130 '2.67
    TransmitFarmersMarketVendorFile = 131 '2.67
    RequalifySanctionedIndividuals = 132 '2.82
    CleanUpMasterCalendarSlotData = 133 '2.86
    EndOfMonthProcess = 134
    ProcessTelehealthPortalDataCleanup = 135 '2.89
    GenerateEBTFMNPVendorBatchFile = 136 '2.91
    TransmitFMNPVendorFile = 137  '2.91
    ''' <summary>
    ''' Values 138 to 142 belong to no member. A number in that range still converts to this type
    ''' without error, but Enum.IsDefined returns False for it.
    ''' </summary>
    DeActivateFMNPEBTAccts = 143 '2.99
    ABIProcess = 144
End Enum
End Namespace
