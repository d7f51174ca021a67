' Gives Entity Framework 6 access to a database-first family and participant model: one typed set
' per entity table plus three wrappers that call stored functions by name through the underlying
' ObjectContext. Both constructors resolve the connection string named FamilyContext from the
' application configuration. The model itself is expected to come from the entity metadata that
' connection string points to, because OnModelCreating refuses to build one by convention. The
' second constructor also stores a DataService on the context, and that value is the only state
' this class adds beyond its entity sets.
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.ModelConfiguration.Conventions

Partial Public Class FamilyContext
    Inherits ContextBase

#Region "constructors"

    ''' <summary>
    ''' Uses the named connection string FamilyContext; Entity Framework throws at construction or
    ''' first use if no entry of that name is in the configuration file. DataService is not assigned
    ''' here.
    ''' </summary>
    Public Sub New()
        MyBase.New("name=FamilyContext")
    End Sub

    ''' <summary>
    ''' Same connection as the parameterless constructor. DataService is assigned only after the
    ''' base constructor has finished, so nothing that runs inside MyBase.New can see the supplied
    ''' value.
    ''' </summary>
    Public Sub New(DataService As IDataService)
        MyBase.New("name=FamilyContext")
        Me.DataService = DataService
    End Sub

#End Region

    ''' <summary>
    ''' Entity Framework calls this only when it is about to infer a model by Code First
    ''' conventions, for example when the connection string carries no entity metadata. Throwing
    ''' makes that misconfiguration fail loudly instead of producing a guessed schema, so fluent
    ''' mapping added here would never take effect.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

    ''' <summary>
    ''' Each set is Overridable, so a derived context can substitute its own set for any table.
    ''' Queries against these sets are translated through the mapped model rather than through
    ''' conventions.
    ''' </summary>
    Public Overridable Property Addresses As DbSet(Of Address)

    Public Overridable Property Families As DbSet(Of Family)

    Public Overridable Property Individuals As DbSet(Of Individual)

    Public Overridable Property Phones As DbSet(Of Phone)

    Public Overridable Property ScannedDocuments As DbSet(Of ScannedDocument)

    Public Overridable Property Certifications As DbSet(Of Certification)

    Public Overridable Property CertificationTerminations As DbSet(Of CertificationTermination)

    Public Overridable Property CertificationExtensions As DbSet(Of CertificationExtension)

    Public Overridable Property TransferLogClinics As DbSet(Of TransferLogClinic)

    Public Overridable Property EBTRedemptionTransactions As DbSet(Of EBTRedemptionTransaction)

    Public Overridable Property ParentGuardianCareTakers As DbSet(Of ParentGuardianCareTaker)

    Public Overridable Property Proxies As DbSet(Of Proxy)

    Public Overridable Property PregnancyOutcomes As DbSet(Of PregnancyOutcome)

    Public Overridable Property Pregnancies As DbSet(Of Pregnancy)

    Public Overridable Property WomanPregnancyInducedHealthConditions As DbSet(Of WomanPregnancyInducedHealthCondition)

    Public Overridable Property WomanMedicalHealthConditions As DbSet(Of WomanMedicalHealthCondition)

    Public Overridable Property MedicalDocumentationPhysicians As DbSet(Of MedicalDocumentationPhysician)

    Public Overridable Property IndividualRaces As DbSet(Of IndividualRace)

    Public Overridable Property ChildMedicalHealthConditions As DbSet(Of ChildMedicalHealthCondition)

    Public Overridable Property PregnancyLaborMedications As DbSet(Of PregnancyLaborMedication)

    Public Overridable Property FamilyToAddresses As DbSet(Of FamilyToAddress)

    Public Overridable Property FamilyProxyActivations As DbSet(Of FamilyProxyActivation)

    Public Overridable Property TransferLogVOCs As DbSet(Of TransferLogVOC)

    Public Overridable Property CaseAppeals As DbSet(Of CaseAppeal)

    Public Overridable Property CaseFairHearings As DbSet(Of CaseFairHearing)

    Public Overridable Property CaseFiles As DbSet(Of CaseFile)

    Public Overridable Property CaseInvestigations As DbSet(Of CaseInvestigation)

    Public Overridable Property CaseInvestigators As DbSet(Of CaseInvestigator)

    Public Overridable Property CaseSanctions As DbSet(Of CaseSanction)

    Public Overridable Property SanctionedIndividuals As DbSet(Of SanctionedIndividual)

    Public Overridable Property Communications As DbSet(Of Communication)

    Public Overridable Property VendorCommunicationTemplates As DbSet(Of VendorCommunicationTemplate)

    Public Overridable Property DisassociateParticipants As DbSet(Of DisassociateParticipant)

    Public Overridable Property DuplicateIndividualLinks As DbSet(Of DuplicateIndividualLink)

    Public Overridable Property OtherStateParticipants As DbSet(Of OtherStateParticipant)

    Public Overridable Property DuplicateIndividualStaffDecisions As DbSet(Of DuplicateIndividualStaffDecision)

    Public Overridable Property CndsTransactionHistories As DbSet(Of CndsTransactionHistory)

    ''' <summary>
    ''' Calls the store function imported as IndividualDuplicateSearch and returns its rows typed as
    ''' IndividualDuplicateSearchResult. ExecuteFunction runs the call immediately. The returned
    ''' ObjectResult is backed by an open reader and can be enumerated only once, so callers that
    ''' need the rows twice must copy them, for example with ToList.
    ''' </summary>
    Public Overridable Function IndividualDuplicateSearch(firstName As String, lastName As String, dateOfBirth As Date?, sSN As String, address As String, zipCode As String) As ObjectResult(Of IndividualDuplicateSearchResult)
        ' A null argument cannot be given as a value, because Entity Framework could not infer the
        ' parameter type from Nothing. The overload taking a Type declares the parameter with no
        ' value, so the function receives a database NULL instead.
        Dim firstNameParameter As ObjectParameter = If(firstName IsNot Nothing, New ObjectParameter("FirstName", firstName), New ObjectParameter("FirstName", GetType(String)))
        Dim lastNameParameter As ObjectParameter = If(lastName IsNot Nothing, New ObjectParameter("LastName", lastName), New ObjectParameter("LastName", GetType(String)))
        ' A nullable Date is tested with HasValue rather than IsNot Nothing. Passing Nothing, for
        ' instance, falls to the GetType(Date) branch and becomes a NULL Date parameter.
        Dim dateOfBirthParameter As ObjectParameter = If(dateOfBirth.HasValue, New ObjectParameter("DateOfBirth", dateOfBirth), New ObjectParameter("DateOfBirth", GetType(Date)))
        Dim sSNParameter As ObjectParameter = If(sSN IsNot Nothing, New ObjectParameter("SSN", sSN), New ObjectParameter("SSN", GetType(String)))
        Dim addressParameter As ObjectParameter = If(address IsNot Nothing, New ObjectParameter("Address", address), New ObjectParameter("Address", GetType(String)))
        Dim zipCodeParameter As ObjectParameter = If(zipCode IsNot Nothing, New ObjectParameter("ZipCode", zipCode), New ObjectParameter("ZipCode", GetType(String)))

        ' The function name and every parameter name must match the function import in the model
        ' exactly, otherwise Entity Framework throws when this line runs.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of IndividualDuplicateSearchResult)("IndividualDuplicateSearch", firstNameParameter, lastNameParameter, dateOfBirthParameter, sSNParameter, addressParameter, zipCodeParameter)
    End Function

    ''' <summary>
    ''' Wraps the FamilySearch function import with 23 optional criteria, each passed as a named
    ''' parameter. Every Boolean flag is nullable, so Nothing reaches the function as NULL, which is
    ''' distinct from False. A caller that passes False where it meant not specified changes what
    ''' the function receives.
    ''' </summary>
    Public Overridable Function FamilySearch(isParentGuardianSearch As Boolean?, isIndividualSearch As Boolean?, isCaretakerSearch As Boolean?, isProxySearch As Boolean?, firstName As String, isFirstNameExact As Boolean?, lastName As String, isLastNameExact As Boolean?, middleName As String, dateOfBirth As Date?, isDateOfBirthExact As Boolean?, telephoneNumber As String, aliasName As String, familyWicID As String, participantID As String, wicCategory As String, sSN As String, medicaidNumber As String, searchLocationOption As Short?, searchLocationID As Integer?, isOnlineSearch As Boolean?, eBTCardNumber As String, showActive As Boolean?) As ObjectResult(Of FamilySearch_Result)
        ' Each flag follows the same rule as the strings: HasValue set gives a typed value,
        ' otherwise a typed NULL declared with GetType(Boolean).
        Dim isParentGuardianSearchParameter As ObjectParameter = If(isParentGuardianSearch.HasValue, New ObjectParameter("IsParentGuardianSearch", isParentGuardianSearch), New ObjectParameter("IsParentGuardianSearch", GetType(Boolean)))
        Dim isIndividualSearchParameter As ObjectParameter = If(isIndividualSearch.HasValue, New ObjectParameter("IsIndividualSearch", isIndividualSearch), New ObjectParameter("IsIndividualSearch", GetType(Boolean)))
        Dim isCaretakerSearchParameter As ObjectParameter = If(isCaretakerSearch.HasValue, New ObjectParameter("IsCaretakerSearch", isCaretakerSearch), New ObjectParameter("IsCaretakerSearch", GetType(Boolean)))
        Dim isProxySearchParameter As ObjectParameter = If(isProxySearch.HasValue, New ObjectParameter("IsProxySearch", isProxySearch), New ObjectParameter("IsProxySearch", GetType(Boolean)))
        Dim firstNameParameter As ObjectParameter = If(firstName IsNot Nothing, New ObjectParameter("FirstName", firstName), New ObjectParameter("FirstName", GetType(String)))
        Dim isFirstNameExactParameter As ObjectParameter = If(isFirstNameExact.HasValue, New ObjectParameter("IsFirstNameExact", isFirstNameExact), New ObjectParameter("IsFirstNameExact", GetType(Boolean)))
        Dim lastNameParameter As ObjectParameter = If(lastName IsNot Nothing, New ObjectParameter("LastName", lastName), New ObjectParameter("LastName", GetType(String)))
        Dim isLastNameExactParameter As ObjectParameter = If(isLastNameExact.HasValue, New ObjectParameter("IsLastNameExact", isLastNameExact), New ObjectParameter("IsLastNameExact", GetType(Boolean)))
        Dim middleNameParameter As ObjectParameter = If(middleName IsNot Nothing, New ObjectParameter("MiddleName", middleName), New ObjectParameter("MiddleName", GetType(String)))
        Dim dateOfBirthParameter As ObjectParameter = If(dateOfBirth.HasValue, New ObjectParameter("DateOfBirth", dateOfBirth), New ObjectParameter("DateOfBirth", GetType(Date)))
        Dim isDateOfBirthExactParameter As ObjectParameter = If(isDateOfBirthExact.HasValue, New ObjectParameter("IsDateOfBirthExact", isDateOfBirthExact), New ObjectParameter("IsDateOfBirthExact", GetType(Boolean)))
        Dim telephoneNumberParameter As ObjectParameter = If(telephoneNumber IsNot Nothing, New ObjectParameter("TelephoneNumber", telephoneNumber), New ObjectParameter("TelephoneNumber", GetType(String)))
        Dim aliasNameParameter As ObjectParameter = If(aliasName IsNot Nothing, New ObjectParameter("AliasName", aliasName), New ObjectParameter("AliasName", GetType(String)))
        Dim familyWicIDParameter As ObjectParameter = If(familyWicID IsNot Nothing, New ObjectParameter("FamilyWicID", familyWicID), New ObjectParameter("FamilyWicID", GetType(String)))
        Dim participantIDParameter As ObjectParameter = If(participantID IsNot Nothing, New ObjectParameter("ParticipantID", participantID), New ObjectParameter("ParticipantID", GetType(String)))
        Dim wicCategoryParameter As ObjectParameter = If(wicCategory IsNot Nothing, New ObjectParameter("WicCategory", wicCategory), New ObjectParameter("WicCategory", GetType(String)))
        Dim sSNParameter As ObjectParameter = If(sSN IsNot Nothing, New ObjectParameter("SSN", sSN), New ObjectParameter("SSN", GetType(String)))
        Dim medicaidNumberParameter As ObjectParameter = If(medicaidNumber IsNot Nothing, New ObjectParameter("MedicaidNumber", medicaidNumber), New ObjectParameter("MedicaidNumber", GetType(String)))
        ' The NULL branches declare Short and Integer to match the nullable argument types, so the
        ' parameter type is the same whether or not a value was supplied.
        Dim searchLocationOptionParameter As ObjectParameter = If(searchLocationOption.HasValue, New ObjectParameter("SearchLocationOption", searchLocationOption), New ObjectParameter("SearchLocationOption", GetType(Short)))
        Dim searchLocationIDParameter As ObjectParameter = If(searchLocationID.HasValue, New ObjectParameter("SearchLocationID", searchLocationID), New ObjectParameter("SearchLocationID", GetType(Integer)))
        Dim isOnlineSearchParameter As ObjectParameter = If(isOnlineSearch.HasValue, New ObjectParameter("IsOnlineSearch", isOnlineSearch), New ObjectParameter("IsOnlineSearch", GetType(Boolean)))
        Dim eBTCardNumberParameter As ObjectParameter = If(eBTCardNumber IsNot Nothing, New ObjectParameter("EBTCardNumber", eBTCardNumber), New ObjectParameter("EBTCardNumber", GetType(String)))
        Dim showActiveParameter As ObjectParameter = If(showActive.HasValue, New ObjectParameter("ShowActive", showActive), New ObjectParameter("ShowActive", GetType(Boolean)))

        ' All 23 parameters go to a single ExecuteFunction call. As with the duplicate search, the
        ' result is materialised as FamilySearch_Result rows and can be read only once.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of FamilySearch_Result)("FamilySearch", isParentGuardianSearchParameter, isIndividualSearchParameter, isCaretakerSearchParameter, isProxySearchParameter, firstNameParameter, isFirstNameExactParameter, lastNameParameter, isLastNameExactParameter, middleNameParameter, dateOfBirthParameter, isDateOfBirthExactParameter, telephoneNumberParameter, aliasNameParameter, familyWicIDParameter, participantIDParameter, wicCategoryParameter, sSNParameter, medicaidNumberParameter, searchLocationOptionParameter, searchLocationIDParameter, isOnlineSearchParameter, eBTCardNumberParameter, showActiveParameter)
    End Function

    ''' <summary>
    ''' Uses the non-generic ExecuteFunction, which returns the number of rows the store function
    ''' reports as affected rather than a result set. No parameters are sent, so the function import
    ''' must declare none.
    ''' </summary>
    Public Overridable Function DualParticipationBuild() As Integer
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction("DualParticipationBuild")
    End Function

End Class
