' Gives Entity Framework access to certification data, such as individuals, families,
' applications, certifications, risk and assessment records, and wait and call lists, through one
' DbSet per entity type. Both constructors bind to the connection string named
' CertificationContext, and the second one also stores a data service in DataService. The model is
' never built from code: OnModelCreating throws, so the mapping must come from the model metadata
' named by that connection string. Queries start from the DbSet properties, which Entity Framework
' fills in when the context is created.
Imports System.Data.Entity

Partial Public Class CertificationContext
	Inherits ContextBase

	'''<remarks>By passing through the parameterless constructor, the context is 
	'''created using the connection string named 
	'''"name=CertificationContext" in the App.config.
	'''</remarks>	
	Public Sub New()
		' The name= prefix makes Entity Framework look the string up only in the application
		' configuration file, so if no entry named CertificationContext exists, creating the
		' context fails instead of falling back to a default database.
		MyBase.New("name=CertificationContext")
	End Sub

	''' <summary>
	''' Use this overload when the context needs a data service, because the parameterless
	''' constructor never assigns DataService itself.
	''' </summary>
	Public Sub New(DataService As IDataService)
		MyBase.New("name=CertificationContext")
		' This runs only after the base constructor has returned, so nothing done during base
		' construction can see this service.
		Me.DataService = DataService
	End Sub

	Protected Overrides Sub OnModelCreating(modelBuilder As System.Data.Entity.DbModelBuilder)
		' Entity Framework calls this only when it has to build the model from the classes, which
		' happens when the connection string carries no model metadata; throwing here turns that
		' misconfiguration into an immediate error instead of a guessed schema.
		Throw New System.Data.Entity.Infrastructure.UnintentionalCodeFirstException()
	End Sub

	''' <summary>
	''' Entity Framework assigns each DbSet at construction because it has a public setter, and
	''' Overridable lets a test or proxy subclass replace a set. Entity classes are matched to the
	''' model by name, so a new table needs both a property here and an entry in the model metadata.
	''' </summary>
	Public Overridable Property Individuals() As System.Data.Entity.DbSet(Of Individual)
	Public Overridable Property AdjunctPrograms() As System.Data.Entity.DbSet(Of AdjunctProgram)
	Public Overridable Property Families() As System.Data.Entity.DbSet(Of Family)
	Public Overridable Property Applications() As System.Data.Entity.DbSet(Of Application)
	Public Overridable Property Certifications() As System.Data.Entity.DbSet(Of Certification)
	Public Overridable Property Contacts() As System.Data.Entity.DbSet(Of Contact)
	Public Overridable Property IncomeDetails() As System.Data.Entity.DbSet(Of IncomeDetail)
	Public Overridable Property IncomeEligibilityAmounts() As System.Data.Entity.DbSet(Of IncomeEligibilityAmount)
	Public Overridable Property ScannedDocuments() As System.Data.Entity.DbSet(Of ScannedDocument)
	Public Overridable Property Signatures() As System.Data.Entity.DbSet(Of Signature)
	Public Overridable Property AssessmentAnswers() As System.Data.Entity.DbSet(Of AssessmentAnswer)
	Public Overridable Property LocalAgencies() As System.Data.Entity.DbSet(Of LocalAgency)
	Public Overridable Property AdjunctDetails() As System.Data.Entity.DbSet(Of AdjunctDetail)
	Public Overridable Property DietaryContactInappropriateNutritionPractices() As System.Data.Entity.DbSet(Of DietaryContactInappropriateNutritionPractice)
	Public Overridable Property BreastFeedingContactComplications() As System.Data.Entity.DbSet(Of BreastFeedingContactComplication)
	Public Overridable Property PregnancyOutcomes() As System.Data.Entity.DbSet(Of PregnancyOutcome)
	Public Overridable Property RiskCodes() As System.Data.Entity.DbSet(Of RiskCode)
	Public Overridable Property RiskContactDetails() As System.Data.Entity.DbSet(Of RiskContactDetail)
	Public Overridable Property RiskFactors() As System.Data.Entity.DbSet(Of RiskFactor)
	Public Overridable Property RiskFactorDefaults() As System.Data.Entity.DbSet(Of RiskFactorDefault)
	Public Overridable Property RiskThresholds() As System.Data.Entity.DbSet(Of RiskThreshold)
	Public Overridable Property SelfDeclaredIncomeRanges() As System.Data.Entity.DbSet(Of SelfDeclaredIncomeRange)
	Public Overridable Property Pregnancies() As System.Data.Entity.DbSet(Of Pregnancy)
	''' <summary>
	''' Clinic, like LocalAgency and Signature, is also exposed by CommonContext. Each context
	''' tracks only its own instances, so an entity loaded through one is not tracked by the other,
	''' and changes are saved only by the context that loaded or attached it.
	''' </summary>
	Public Overridable Property Clinics() As System.Data.Entity.DbSet(Of Clinic)
	Public Overridable Property WomanPregnancyInducedHealthConditions() As System.Data.Entity.DbSet(Of WomanPregnancyInducedHealthCondition)
	Public Overridable Property WomanMedicalHealthConditions() As System.Data.Entity.DbSet(Of WomanMedicalHealthCondition)
	Public Overridable Property CertificationTerminations() As System.Data.Entity.DbSet(Of CertificationTermination)
	Public Overridable Property AssessmentQuestions() As System.Data.Entity.DbSet(Of AssessmentQuestion)
	Public Overridable Property AssessmentQuestionAnswers() As System.Data.Entity.DbSet(Of AssessmentQuestionAnswer)
	Public Overridable Property ChildMedicalHealthConditions() As System.Data.Entity.DbSet(Of ChildMedicalHealthCondition)
	Public Overridable Property EDDHistories() As System.Data.Entity.DbSet(Of EDDHistory)
	Public Overridable Property UpdateDataItemAudits() As System.Data.Entity.DbSet(Of UpdateDataItemAudit)
	Public Overridable Property PregnancyLaborMedications() As System.Data.Entity.DbSet(Of PregnancyLaborMedication)
	Public Overridable Property WICElementRangeValidations() As System.Data.Entity.DbSet(Of WICElementRangeValidation)
	Public Overridable Property WICElementThresholds() As System.Data.Entity.DbSet(Of WICElementThreshold)
	Public Overridable Property CertificationSignatures() As System.Data.Entity.DbSet(Of CertificationSignature)
	Public Overridable Property WaitLists() As System.Data.Entity.DbSet(Of WaitList)
	Public Overridable Property WaitListCriterias() As System.Data.Entity.DbSet(Of WaitListCriteria)
	Public Overridable Property WaitListCriteriaSettings() As System.Data.Entity.DbSet(Of WaitListCriteriaSetting)
	Public Overridable Property CallLists() As System.Data.Entity.DbSet(Of CallList)
	Public Overridable Property CallListCriterias() As System.Data.Entity.DbSet(Of CallListCriteria)
	Public Overridable Property CertificationExtensions() As System.Data.Entity.DbSet(Of CertificationExtension)

End Class
