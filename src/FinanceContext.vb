' Exposes the finance database to Entity Framework 6 as a database-first DbContext whose model is
' read from mapping metadata named in the "FinanceContext" connection string. Each DbSet property
' gives query and change-tracking access to one entity set. The three EnrollmentCount functions
' call function imports from that model through the underlying ObjectContext. They convert each
' nullable argument into an ObjectParameter and return the rows the store function produces. Both
' constructors use the same connection string; the second also stores an IDataService on the
' inherited DataService property.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.Core.Objects
Imports Tormevo.Framework.Services

Partial Public Class FinanceContext
    Inherits ContextBase

    ''' <summary>
    ''' The "name=" prefix makes EF look the value up only as a named connection string in the
    ''' application configuration, so construction fails if that entry is missing rather than
    ''' treating the text as a database name.
    ''' </summary>
    Sub New()
        MyBase.New("name=FinanceContext")
    End Sub

    ''' <summary>
    ''' Uses the same named connection as the parameterless constructor. DataService is assigned
    ''' only after the base constructor returns, so nothing that runs inside the base constructor
    ''' sees the passed service.
    ''' </summary>
    Sub New(DataService As IDataService)
        MyBase.New("name=FinanceContext")
        Me.DataService = DataService
    End Sub

    ''' <summary>
    ''' Runs only if EF tries to build the model from these classes, which happens when the
    ''' connection string carries no mapping metadata.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        ' Throwing here makes a misconfigured connection string fail loudly instead of letting EF
        ' infer a Code First model that could differ from the designed one.
        Throw New UnintentionalCodeFirstException()
    End Sub

    ''' <summary>
    ''' DbContext finds every public DbSet property with a setter and assigns it when the context is
    ''' created, so these are never Nothing after construction. Overridable lets a derived class or
    ''' test double supply its own sets.
    ''' </summary>
    Public Overridable Property Vendors() As DbSet(Of Vendor)

    Public Overridable Property Families() As DbSet(Of Family)
    Public Overridable Property ParentGuardianCareTakers() As DbSet(Of ParentGuardianCareTaker)

    Public Overridable Property Funds() As DbSet(Of Fund)

    Public Overridable Property GrantAwardDocuments() As DbSet(Of GrantAwardDocument)

    Public Overridable Property LetterOfCredits() As DbSet(Of LetterOfCredit)

    Public Overridable Property Certifications() As DbSet(Of Certification)

    ''' <summary>
    ''' The property has the same name as its entity type, like Level1, Level3 and Level4. Queries
    ''' written against the context use the property, while the generic argument names the type.
    ''' </summary>
    Public Overridable Property Level2() As DbSet(Of Level2)

    Public Overridable Property Level3() As DbSet(Of Level3)

    Public Overridable Property Level4() As DbSet(Of Level4)

    Public Overridable Property Counties() As DbSet(Of County)

    Public Overridable Property Participations() As DbSet(Of Participation)

    Public Overridable Property LevelDescriptions() As DbSet(Of LevelDescription)

    Public Overridable Property Grants() As DbSet(Of Grant)

    Public Overridable Property FiscalYears() As DbSet(Of FiscalYear)

    Public Overridable Property GrantAllocations() As DbSet(Of GrantAllocation)

    Public Overridable Property StateAccountingPreTransactions() As DbSet(Of StateAccountingPreTransaction)

    Public Overridable Property LevelInfoes() As DbSet(Of LevelInfo)

    Public Overridable Property Level1() As DbSet(Of Level1)

    Public Overridable Property FundAllocations() As DbSet(Of FundAllocation)

    Public Overridable Property FundAllocationDetails() As DbSet(Of FundAllocationDetail)

    Public Overridable Property FundAllocationDetailClinics() As DbSet(Of FundAllocationDetailClinic)

    Public Overridable Property FoodInstruments() As DbSet(Of FoodInstrument)

    Public Overridable Property LocalAgencies() As DbSet(Of LocalAgency)


    Public Overridable Property StateAgencies() As DbSet(Of StateAgency)

    Public Overridable Property Clinics() As DbSet(Of Clinic)

    Public Overridable Property RebateInvoices() As DbSet(Of RebateInvoice)


    Public Overridable Property RebateInvoiceAdjustments() As DbSet(Of RebateInvoiceAdjustment)
    ''' <summary>
    ''' This set and ObligationEbtRedemptionPercentages below hold different entity types, so each
    ''' is queried and saved independently.
    ''' </summary>
    Public Overridable Property ObligationRedemptionPercentages() As DbSet(Of ObligationRedemptionPercentage)

    Public Overridable Property ObligationEbtRedemptionPercentages() As DbSet(Of ObligationEbtRedemptionPercentage)

    Public Overridable Property Algorithms() As DbSet(Of Algorithm)

    Public Overridable Property AlgorithmStacks() As DbSet(Of AlgorithmStack)

    Public Overridable Property RebateInvoiceDetails() As DbSet(Of RebateInvoiceDetail)

    Public Overridable Property StateAgencyInvoices() As DbSet(Of StateAgencyInvoice)

    Public Overridable Property StateAgencyInvoiceAdjustments() As DbSet(Of StateAgencyInvoiceAdjustment)

    Public Overridable Property ParticipationMonths() As DbSet(Of ParticipationMonth)
    Public Overridable Property ExternalFactors() As DbSet(Of ExternalFactor)

    Public Overridable Property ExternalFactorCorrelations() As DbSet(Of ExternalFactorCorrelation)

    Public Overridable Property ExternalFactorDataPoints() As DbSet(Of ExternalFactorDataPoint)

    Public Overridable Property ForecastComponents() As DbSet(Of ForecastComponent)

    Public Overridable Property ForecastComponentExternalFactors() As DbSet(Of ForecastComponentExternalFactor)

    Public Overridable Property ForecastComponentFoodCategoryInflations() As DbSet(Of ForecastComponentFoodCategoryInflation)

    Public Overridable Property ForecastComponentFoodCostInflations() As DbSet(Of ForecastComponentFoodCostInflation)

    Public Overridable Property ForecastComponentFoodPrescriptions() As DbSet(Of ForecastComponentFoodPrescription)

    Public Overridable Property ForecastComponentFoodPrescriptionDetails() As DbSet(Of ForecastComponentFoodPrescriptionDetail)

    Public Overridable Property BankTransfers() As DbSet(Of BankTransfer)

    Public Overridable Property FarmersMarketBankTransfers() As DbSet(Of FarmersMarketBankTransfer)

    Public Overridable Property CaseloadClinics() As DbSet(Of CaseloadClinic)

    Public Overridable Property CaseloadTrialClinics() As DbSet(Of CaseloadTrialClinic)

    Public Overridable Property CaseloadLocalAgencies() As DbSet(Of CaseloadLocalAgency)

    Public Overridable Property CaseloadTrialLocalAgencies() As DbSet(Of CaseloadTrialLocalAgency)

    Public Overridable Property ForecastComponentParticipationTrendByMonths() As DbSet(Of ForecastComponentParticipationTrendByMonth)

    Public Overridable Property ForecastComponentSeasonalityFoodCosts() As DbSet(Of ForecastComponentSeasonalityFoodCost)

    Public Overridable Property ForecastComponentParticipationGrowths() As DbSet(Of ForecastComponentParticipationGrowth)

    Public Overridable Property ForecastComponentRebateContractChanges() As DbSet(Of ForecastComponentRebateContractChange)

    Public Overridable Property ForecastComponentWaitLists() As DbSet(Of ForecastComponentWaitList)

    Public Overridable Property MedicaidBillingDetailToTransactions() As DbSet(Of MedicaidBillingDetailToTransaction)

    Public Overridable Property ForecastModels() As DbSet(Of ForecastModel)

    Public Overridable Property ForecastModelForecastComponentExternalFactors() As DbSet(Of ForecastModelForecastComponentExternalFactor)

    Public Overridable Property StateAccountingUnallocatedTransactions() As DbSet(Of StateAccountingUnallocatedTransaction)

    Public Overridable Property StateAccountingTransactions() As DbSet(Of StateAccountingTransaction)

    Public Overridable Property StateAccountingAllocatedTransactions() As DbSet(Of StateAccountingAllocatedTransaction)

    Public Overridable Property StateAccountingYearEndConversions() As DbSet(Of StateAccountingYearEndConversion)

    Public Overridable Property YearEndCloses() As DbSet(Of YearEndClose)

    Public Overridable Property FundConversions() As DbSet(Of FundConversion)

    Public Overridable Property StateAccountingExpenseReports() As DbSet(Of StateAccountingExpenseReport)

    Public Overridable Property StateAccountingExpenseReportDetails() As DbSet(Of StateAccountingExpenseReportDetail)

    Public Overridable Property ForecastComponentFoodBaskets() As DbSet(Of ForecastComponentFoodBasket)

    Public Overridable Property PotentialEligibles() As DbSet(Of PotentialEligible)

    Public Overridable Property RebateContracts() As DbSet(Of RebateContract)

    Public Overridable Property MonthEndCloses() As DbSet(Of MonthEndClose)

    Public Overridable Property PotentialEligibleDetails() As DbSet(Of PotentialEligibleDetail)

    Public Overridable Property ForecastComponentParticipationGrowthDetails() As DbSet(Of ForecastComponentParticipationGrowthDetail)

    Public Overridable Property MedicaidBillingDetails() As DbSet(Of MedicaidBillingDetail)

    Public Overridable Property MedicaidBillingDetailToFoodInstruments() As DbSet(Of MedicaidBillingDetailToFoodInstrument)

    Public Overridable Property MedicaidBillingFiles() As DbSet(Of MedicaidBillingFile)

    Public Overridable Property MonthEndCloseClinics() As DbSet(Of MonthEndCloseClinic)
    ''' <summary>
    ''' The singular property names here and on ClinicMonitoring, FormulaSupplierToFtpConfig and
    ''' LoadedMedicaid835Files are what callers must use. Renaming one changes the public surface of
    ''' the context but not the mapping, which EF resolves by entity type.
    ''' </summary>
    Public Overridable Property FNS798Report() As DbSet(Of FNS798Report)

    Public Overridable Property ScannedDocuments() As DbSet(Of ScannedDocument)
    Public Overridable Property FundYearEndCloses() As DbSet(Of FundYearEndClose)
    Public Overridable Property RebateConfigurations() As DbSet(Of RebateConfiguration)
    Public Overridable Property CaseloadStateAgencies() As DbSet(Of CaseloadStateAgency)
    Public Overridable Property CaseloadTrialStateAgencies() As DbSet(Of CaseloadTrialStateAgency)

    Public Overridable Property ClinicMonitoring() As DbSet(Of ClinicMonitoring)

    Public Overridable Property FundBudgets() As DbSet(Of FundBudget)

    Public Overridable Property FundBudgetAgencies() As DbSet(Of FundBudgetAgency)
    Public Overridable Property FundBudgetAgencyDetails() As DbSet(Of FundBudgetAgencyDetail)

    Public Overridable Property Sanctions() As DbSet(Of Sanction)

    Public Overridable Property SanctionToPayments() As DbSet(Of SanctionToPayment)

    Public Overridable Property StateAgencyInvoiceSettings() As DbSet(Of StateAgencyInvoiceSetting)

    Public Overridable Property FormulaSupplierToFtpConfig() As DbSet(Of FormulaSupplierToFtpConfig)

    Public Overridable Property LoadedMedicaid835Files() As DbSet(Of LoadedMedicaid835Files)

    ''' <summary>
    ''' Null arguments are passed through as database nulls rather than rejected. For example,
    ''' EnrollmentCountClinic(12, 3, Nothing) sends ClinicID=12, Month=3 and a typed null Year. How
    ''' a null is treated is decided by the store function, not here.
    ''' </summary>
    Public Overridable Function EnrollmentCountClinic(clinicID As Nullable(Of Integer), month As Nullable(Of Integer), year As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Integer))
        ' A parameter created from a type instead of a value still tells EF the parameter's CLR
        ' type, which it needs to build the command when the value is absent. Its value stays
        ' null.
        Dim clinicIDParameter As ObjectParameter = If(clinicID.HasValue, New ObjectParameter("ClinicID", clinicID), New ObjectParameter("ClinicID", GetType(Integer)))

        ' The parameter names must match the function import's parameter names exactly, because EF
        ' binds them by name, not by position.
        Dim monthParameter As ObjectParameter = If(month.HasValue, New ObjectParameter("Month", month), New ObjectParameter("Month", GetType(Integer)))

        Dim yearParameter As ObjectParameter = If(year.HasValue, New ObjectParameter("Year", year), New ObjectParameter("Year", GetType(Integer)))

        ' DbContext does not expose ExecuteFunction directly, so the cast to IObjectContextAdapter
        ' reaches the wrapped ObjectContext. The command runs during this call, and the returned
        ' ObjectResult can be enumerated only once. Callers that need the count twice must
        ' materialize it first, for example with FirstOrDefault or ToList.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Integer))("EnrollmentCountClinic", clinicIDParameter, monthParameter, yearParameter)
    End Function

    ''' <summary>
    ''' Same parameter handling as EnrollmentCountClinic, but scoped by local agency. The first
    ''' argument becomes the LocalAgencyID parameter, and any argument left as Nothing is passed as
    ''' a typed null.
    ''' </summary>
    Public Overridable Function EnrollmentCountLocalAgency(localAgencyID As Nullable(Of Integer), month As Nullable(Of Integer), year As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Integer))
        Dim localAgencyIDParameter As ObjectParameter = If(localAgencyID.HasValue, New ObjectParameter("LocalAgencyID", localAgencyID), New ObjectParameter("LocalAgencyID", GetType(Integer)))

        Dim monthParameter As ObjectParameter = If(month.HasValue, New ObjectParameter("Month", month), New ObjectParameter("Month", GetType(Integer)))

        Dim yearParameter As ObjectParameter = If(year.HasValue, New ObjectParameter("Year", year), New ObjectParameter("Year", GetType(Integer)))

        ' "EnrollmentCountLocalAgency" must match a function import in the model. A mismatch
        ' surfaces only at run time, when this line executes, not at compile time.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Integer))("EnrollmentCountLocalAgency", localAgencyIDParameter, monthParameter, yearParameter)
    End Function

    ''' <summary>
    ''' Same pattern at state agency scope. A caller comparing levels can pass the same month and
    ''' year to all three functions and read one count from each.
    ''' </summary>
    Public Overridable Function EnrollmentCountState(stateAgencyID As Nullable(Of Integer), month As Nullable(Of Integer), year As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Integer))
        ' Typed null as in the other two functions, so a missing StateAgencyID still reaches the
        ' store function with its Integer type declared.
        Dim stateAgencyIDParameter As ObjectParameter = If(stateAgencyID.HasValue, New ObjectParameter("StateAgencyID", stateAgencyID), New ObjectParameter("StateAgencyID", GetType(Integer)))

        Dim monthParameter As ObjectParameter = If(month.HasValue, New ObjectParameter("Month", month), New ObjectParameter("Month", GetType(Integer)))

        Dim yearParameter As ObjectParameter = If(year.HasValue, New ObjectParameter("Year", year), New ObjectParameter("Year", GetType(Integer)))

        ' Returns a sequence of nullable integers, so a result row whose value is database null
        ' arrives as Nothing. An empty sequence, with no row at all, is a separate case the caller
        ' must handle too.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Integer))("EnrollmentCountState", stateAgencyIDParameter, monthParameter, yearParameter)
    End Function

End Class
