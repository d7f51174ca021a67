Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.Core.Objects
Imports System.Linq

#Region "Context"
Partial Public Class VendorContext
    Inherits ContextBase


#Region "Constructors"
    Public Sub New()
        MyBase.New("name=VendorContext")

        '    Load the configurations from app.config or web.config if this constructor is used
        Me.Configuration.LazyLoadingEnabled = False
    End Sub

    Public Sub New(DataService As IDataService)
        MyBase.New("name=VendorContext")
        Me.DataService = DataService

        '    Load the configurations from app.config or web.config if this constructor is used
        Me.Configuration.LazyLoadingEnabled = False
    End Sub

    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

#End Region

#Region "DBSets"
    Public Overloads Overridable Property VendorTrainingEventHistories As DbSet(Of VendorTrainingEventHistory)
    Public Overloads Overridable Property Addresses As DbSet(Of Address)
    Public Overloads Overridable Property People As DbSet(Of Person)
    Public Overloads Overridable Property Phones As DbSet(Of Phone)
    Public Overloads Overridable Property Vendors As DbSet(Of Vendor)
    Public Overloads Overridable Property VendorAuthorizations As DbSet(Of VendorAuthorization)

    Public Overloads Overridable Property VendorAuthorizationSteps As DbSet(Of VendorAuthorizationStep)

    Public Overloads Overridable Property VendorContactPersons As DbSet(Of VendorContactPerson)
    Public Overloads Overridable Property VendorOperations As DbSet(Of VendorOperation)
    Public Overloads Overridable Property VendorOwners As DbSet(Of VendorOwner)
    Public Overloads Overridable Property VendorParents As DbSet(Of VendorParent)
    Public Overloads Overridable Property VendorParentOwners As DbSet(Of VendorParentOwner)
    Public Overloads Overridable Property VendorToPhysicalAddresses As DbSet(Of VendorToPhysicalAddress)

    Public Overloads Overridable Property VendorToVendorOwners As DbSet(Of VendorToVendorOwner)

    Public Overloads Overridable Property FarmersMarketSeason As DbSet(Of FarmersMarketSeason)

    Public Overloads Overridable Property AssessmentAnswers As DbSet(Of AssessmentAnswer)

    Public Overloads Overridable Property HoursOfOperations As DbSet(Of HoursOfOperation)

    Public Overloads Overridable Property ScannedDocuments As DbSet(Of ScannedDocument)

    Public Overloads Overridable Property FoodSubcategories As DbSet(Of FoodSubcategory)

    Public Overloads Overridable Property FoodInstrumentVoids As DbSet(Of FoodInstrumentVoid)

    Public Overloads Overridable Property PriceSurveys As DbSet(Of PriceSurvey)

    Public Overloads Overridable Property PriceSurveyUpcs As DbSet(Of PriceSurveyUpc)

    Public Overloads Overridable Property UPCs As DbSet(Of UPC)

    Public Overloads Overridable Property GeographicAreas As DbSet(Of GeographicArea)

    Public Overloads Overridable Property GeographicAreaDefinitions As DbSet(Of GeographicAreaDefinition)

    Public Overloads Overridable Property ZipCodes As DbSet(Of ZipCode)

    Public Overloads Overridable Property VendorWICIdHistories As DbSet(Of VendorWICIdHistory)

    Public Overridable Property PeerGroups As DbSet(Of PeerGroup)

    Public Overridable Property PeerGroupAssignments As DbSet(Of PeerGroupAssignment)

    Public Overridable Property PeerGroupCriterias As DbSet(Of PeerGroupCriteria)

    Public Overridable Property PeerGroupCriteriaSettings As DbSet(Of PeerGroupCriteriaSetting)

    Public Overridable Property FoodInstrumentForcePays As DbSet(Of FoodInstrumentForcePay)

    Public Overridable Property FoodInstrumentOverrides As DbSet(Of FoodInstrumentOverride)

    Public Overloads Overridable Property FoodBaskets As DbSet(Of FoodBasket)

    Public Overloads Overridable Property FoodBasketDetails As DbSet(Of FoodBasketDetail)

    Public Overloads Overridable Property MonitoringVisits As DbSet(Of MonitoringVisit)

    Public Overloads Overridable Property VendorViolations As DbSet(Of VendorViolation)

    Public Overloads Overridable Property MonitoringVisitReviewPeriods As DbSet(Of MonitoringVisitReviewPeriod)

    Public Overloads Overridable Property Violations As DbSet(Of Violation)

    Public Overloads Overridable Property ViolationPenalties As DbSet(Of ViolationPenalty)

    Public Overloads Overridable Property VendorManageForms As DbSet(Of VendorManageForm)

    Public Overloads Overridable Property VendorManageFormDetails As DbSet(Of VendorManageFormDetail)

    Public Overloads Overridable Property FormulaSuppliers As DbSet(Of FormulaSupplier)

    Public Overloads Overridable Property FormulaSupplierToAutomatedProcesses As DbSet(Of FormulaSupplierToAutomatedProcess)

    Public Overloads Overridable Property MockParticipants As DbSet(Of MockParticipant)

    Public Overloads Overridable Property EducationalBuys As DbSet(Of EducationalBuy)

    Public Overloads Overridable Property EducationalBuyDetails As DbSet(Of EducationalBuyDetail)

    Public Overloads Overridable Property EducationalBuyFoodInstrumentDetails As DbSet(Of EducationalBuyFoodInstrumentDetail)

    Public Overloads Overridable Property VendorOperationToStates As DbSet(Of VendorOperationToState)

    Public Overridable Property GrocerySuppliers As DbSet(Of GrocerySupplier)

    Public Overridable Property CustomerServiceIssues As DbSet(Of CustomerServiceIssue)

    Public Overridable Property CustomerServiceIssueParties As DbSet(Of CustomerServiceIssueParty)
    Public Overridable Property Investigations As DbSet(Of Investigation)

    Public Overridable Property FoodBasketAnalysises As DbSet(Of FoodBasketAnalysis)

    Public Overridable Property FoodInstrumentRejections As DbSet(Of FoodInstrumentRejection)

    Public Overridable Property VendorCommunications As DbSet(Of VendorCommunication)


    Public Overridable Property VendorCommunicationTemplates As DbSet(Of VendorCommunicationTemplate)

    Public Overridable Property InventorySurveys As DbSet(Of InventorySurvey)

    Public Overridable Property InventorySurveyDetails As DbSet(Of InventorySurveyDetail)

    Public Overridable Property VendorRiskAnalysis1 As DbSet(Of VendorRiskAnalysis)

    Public Overridable Property VendorDisqualifications As DbSet(Of VendorDisqualification)

    Public Overridable Property LocalAgencies As DbSet(Of LocalAgency)

    Public Overridable Property TIPReports As DbSet(Of TIPReport)

    Public Overridable Property VendorRiskAnalysisSettings As DbSet(Of VendorRiskAnalysisSetting)

    Public Overridable Property VendorToVendorRiskAnalysis As DbSet(Of VendorToVendorRiskAnalysis)

    Public Overridable Property Clinics As DbSet(Of Clinic)

    Public Overridable Property ClinicToAddresses As DbSet(Of ClinicToAddress)

    Public Overridable Property FoodInstrumentReconciliationExceptions As DbSet(Of FoodInstrumentReconciliationException)

    Public Overridable Property FoodInstruments As DbSet(Of FoodInstrument)

    Public Overridable Property FoodInstrumentOverpaymentComms As DbSet(Of FoodInstrumentOverpaymentComm)

    Public Overridable Property FoodInstrumentOverpaymentCommDetails As DbSet(Of FoodInstrumentOverpaymentCommDetail)

    Public Overridable Property VendorRiskAnalysisFISettings As DbSet(Of VendorRiskAnalysisFISetting)

    Public Overridable Property InventoryAudits As DbSet(Of InventoryAudit)

    Public Overridable Property InventoryAuditDetails As DbSet(Of InventoryAuditDetail)

    Public Overridable Property VendorHighRisks As DbSet(Of VendorHighRisk)

    Public Overridable Property VendorHighRiskReasons As DbSet(Of VendorHighRiskReason)

    Public Overridable Property VendorRiskAnalysisFISettingsToFoodInstrumentTypes As DbSet(Of VendorRiskAnalysisFISettingsToFoodInstrumentType)

    Public Overridable Property ComplianceBuys As DbSet(Of ComplianceBuy)

    Public Overridable Property ComplianceBuyDetails As DbSet(Of ComplianceBuyDetail)

    Public Overridable Property ComplianceBuyFoodInstrumentDetails As DbSet(Of ComplianceBuyFoodInstrumentDetail)

    Public Overridable Property VendorAppeals As DbSet(Of VendorAppeal)

    Public Overridable Property VendorAppealHearings As DbSet(Of VendorAppealHearing)

    Public Overridable Property VendorAppealViolationsReverseds As DbSet(Of VendorAppealViolationsReversed)

    Public Overridable Property VendorRepresentatives As DbSet(Of VendorRepresentative)
    Public Overridable Property InventoryAuditReports As DbSet(Of InventoryAuditReport)
    Public Overridable Property InventoryAuditInvoices As DbSet(Of InventoryAuditInvoice)
    Public Overridable Property MonitoringVisitObservations As DbSet(Of MonitoringVisitObservation)
    Public Overridable Property FoodInstrumentDetails As DbSet(Of FoodInstrumentDetail)


    Public Overridable Property TIPReportDetails As DbSet(Of TIPReportDetail)

    Public Overridable Property PriceSurveyUploadLogs As DbSet(Of PriceSurveyUploadLog)
    Public Overridable Property VendorBankInfoes As DbSet(Of VendorBankInfo)
    Public Overridable Property VendorMinimumInventories As DbSet(Of VendorMinimumInventory)

    Public Overridable Property VendorMinimumInventoryDetails As DbSet(Of VendorMinimumInventoryDetail)

    Public Overridable Property CustomerServiceIssueAssignments As DbSet(Of CustomerServiceIssueAssignment)

    Public Overridable Property VendorSignatures As DbSet(Of VendorSignature)

    Public Overridable Property VendorTerminations As DbSet(Of VendorTermination)

    Public Overridable Property FarmersMarketVendor As DbSet(Of FarmersMarketVendor)

    Public Overridable Property FarmersMarket As DbSet(Of FarmersMarket)


    Public Overridable Property FarmersMarketVendorWICIdHistory As DbSet(Of FarmersMarketVendorWICIdHistory)

    Public Overridable Property PeerGroupCriteriaStoreTypes As DbSet(Of PeerGroupCriteriaStoreType)

    Public Overridable Property AlternateUnitOfMeasures As DbSet(Of AlternateUnitOfMeasure)

    Public Overridable Property ComplianceBuyEBTRedemptionTransactions As DbSet(Of ComplianceBuyEBTRedemptionTransaction)

    Public Overridable Property ComplianceBuyEBTRedemptionTransactionDetails As DbSet(Of ComplianceBuyEBTRedemptionTransactionDetail)

    Public Overridable Property CorporateBankInfoes As DbSet(Of CorporateBankInfo)

#End Region

#Region "Stored Procedures/Functions"
    Public Overridable Function VendorPriceSurveyOverpaymentSearch(ByVal redemptionDateBegin As Nullable(Of Date), ByVal redemptionDateEnd As Nullable(Of Date)) As ObjectResult(Of FoodInstrumentOverpayment)
        Dim redemptionDateBeginParameter As ObjectParameter = If(redemptionDateBegin.HasValue, New ObjectParameter("RedemptionDateBegin", redemptionDateBegin), New ObjectParameter("RedemptionDateBegin", GetType(Date)))
        Dim redemptionDateEndParameter As ObjectParameter = If(redemptionDateEnd.HasValue, New ObjectParameter("RedemptionDateEnd", redemptionDateEnd), New ObjectParameter("RedemptionDateEnd", GetType(Date)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of FoodInstrumentOverpayment)("VendorPriceSurveyOverpaymentSearch", redemptionDateBeginParameter, redemptionDateEndParameter)
    End Function

    Public Overridable Function VendorTrainingComplianceSearch(ByVal annualTrainingDueDays As Nullable(Of Integer), ByVal mandatoryTrainingDueDays As Nullable(Of Integer)) As ObjectResult(Of VendorTrainingComplianceSearchResult)
        Dim annualTrainingDueDaysParameter As ObjectParameter = If(annualTrainingDueDays.HasValue, New ObjectParameter("AnnualTrainingDueDays", annualTrainingDueDays), New ObjectParameter("AnnualTrainingDueDays", GetType(Integer)))
        Dim mandatoryTrainingDueDaysParameter As ObjectParameter = If(mandatoryTrainingDueDays.HasValue, New ObjectParameter("MandatoryTrainingDueDays", mandatoryTrainingDueDays), New ObjectParameter("MandatoryTrainingDueDays", GetType(Integer)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of VendorTrainingComplianceSearchResult)("VendorTrainingComplianceSearch", annualTrainingDueDaysParameter, mandatoryTrainingDueDaysParameter)
    End Function

    Public Overridable Function CreateTIPReportDetail(ByVal fiscalYear As String, ByVal tIPReportID As Nullable(Of Integer), ByVal agencyCode As String) As Integer
        Dim fiscalYearParameter As ObjectParameter = If(fiscalYear IsNot Nothing, New ObjectParameter("FiscalYear", fiscalYear), New ObjectParameter("FiscalYear", GetType(String)))
        Dim tIPReportIDParameter As ObjectParameter = If(tIPReportID.HasValue, New ObjectParameter("TIPReportID", tIPReportID), New ObjectParameter("TIPReportID", GetType(Integer)))
        Dim agencyCodeParameter As ObjectParameter = If(agencyCode IsNot Nothing, New ObjectParameter("AgencyCode", agencyCode), New ObjectParameter("AgencyCode", GetType(String)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction("CreateTIPReportDetail", fiscalYearParameter, tIPReportIDParameter, agencyCodeParameter)
    End Function

    Public Overridable Function FarmersMarketSearch(farmerName As String, marketName As String, farmersMarketSeasonID As Nullable(Of Integer)) As ObjectResult(Of FarmersMarketSearch_Result)
        Dim farmerNameParameter As ObjectParameter = If(farmerName IsNot Nothing, New ObjectParameter("FarmerName", farmerName), New ObjectParameter("FarmerName", GetType(String)))
        Dim marketNameParameter As ObjectParameter = If(marketName IsNot Nothing, New ObjectParameter("MarketName", marketName), New ObjectParameter("MarketName", GetType(String)))
        Dim farmersMarketSeasonIDParameter As ObjectParameter = If(farmersMarketSeasonID.HasValue, New ObjectParameter("FarmersMarketSeasonID", farmersMarketSeasonID), New ObjectParameter("FarmersMarketSeasonID", GetType(Integer)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of FarmersMarketSearch_Result)("FarmersMarketSearch", farmerNameParameter, marketNameParameter, farmersMarketSeasonIDParameter)
    End Function

    Public Overridable Function ManageVendorFormByStatus(ByVal isActive As Nullable(Of Boolean)) As ObjectResult(Of ManageVendorFormStatus)
        Dim isActiveParameter As ObjectParameter = If(isActive.HasValue, New ObjectParameter("IsActive", isActive), New ObjectParameter("IsActive", GetType(Boolean)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of ManageVendorFormStatus)("ManageVendorFormByStatus", isActiveParameter)
    End Function

    Public Overridable Function MonitoringVisitFormByID(ByVal iD As Nullable(Of Integer), ByVal venFrm As Nullable(Of Integer)) As ObjectResult(Of VendorPrintableDocsSharedInfo)
        Dim iDParameter As ObjectParameter = If(iD.HasValue, New ObjectParameter("ID", iD), New ObjectParameter("ID", GetType(Integer)))
        Dim venFrmParameter As ObjectParameter = If(venFrm.HasValue, New ObjectParameter("VenFrm", venFrm), New ObjectParameter("VenFrm", GetType(Integer)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of VendorPrintableDocsSharedInfo)("MonitoringVisitFormByID", iDParameter, venFrmParameter)
    End Function

    Public Overridable Function MonitoringVisitObservationByID(ByVal iD As Nullable(Of Integer)) As ObjectResult(Of VendorMonitoringVisitObservation)
        Dim iDParameter As ObjectParameter = If(iD.HasValue, New ObjectParameter("ID", iD), New ObjectParameter("ID", GetType(Integer)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of VendorMonitoringVisitObservation)("MonitoringVisitObservationByID", iDParameter)
    End Function

    Public Overridable Function VendorFormSelection(ByVal isActive As Nullable(Of Boolean)) As ObjectResult(Of VendorForms)
        Dim isActiveParameter As ObjectParameter = If(isActive.HasValue, New ObjectParameter("IsActive", isActive), New ObjectParameter("IsActive", GetType(Boolean)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of VendorForms)("VendorFormSelection", isActiveParameter)
    End Function

    Public Overridable Function VendorFormByID(ByVal iD As Nullable(Of Integer)) As ObjectResult(Of VendorPDFForms)
        Dim iDParameter As ObjectParameter = If(iD.HasValue, New ObjectParameter("ID", iD), New ObjectParameter("ID", GetType(Integer)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of VendorPDFForms)("VendorFormByID", iDParameter)
    End Function

    Public Overridable Function VendorPortalFormSelection(ByVal iD As Nullable(Of Integer), ByVal venFrm As Nullable(Of Integer)) As ObjectResult(Of VendorManagementFormSelection)
        Dim iDParameter As ObjectParameter = If(iD.HasValue, New ObjectParameter("ID", iD), New ObjectParameter("ID", GetType(Integer)))
        Dim venFrmParameter As ObjectParameter = If(venFrm.HasValue, New ObjectParameter("VenFrm", venFrm), New ObjectParameter("VenFrm", GetType(Integer)))
        Return CType(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of VendorManagementFormSelection)("VendorPortalFormSelection", iDParameter, venFrmParameter)
    End Function

#End Region

End Class
#End Region
