Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects

Partial Public Class FoodContext
    Inherits ContextBase
    ''' <summary>
    ''' FoodContext is the Entity Framework context for this model. The model is read from the
    ''' metadata named in the FoodContext connection string, not built from these classes, so
    ''' every entity type and function import used below must exist in that metadata.
    ''' ParseDouble exists only so LINQ to Entities queries can call a function declared in the
    ''' model under the namespace Tormevo.Model with the name ParseDouble. Entity Framework
    ''' matches on the two attribute arguments, so renaming the Visual Basic method alone
    ''' changes nothing. Changing either argument without changing the model breaks translation
    ''' of every query that calls it.
    ''' </summary>
    <DbFunction("Tormevo.Model", "ParseDouble")>
    Public Function ParseDouble(StringValue As String) As Double
        ' This body never runs when the call sits inside a LINQ to Entities query, because the
        ' call is translated for the database. Called directly in memory, or after a query has
        ' been materialized with ToList or AsEnumerable, it returns 0 for any input. That
        ' includes Nothing, an empty string and a well-formed number, so values computed that
        ' way are always 0.
        Return 0
    End Function
    ''' <summary>
    ''' Each FoodContext keeps its own change tracker, so entities loaded through one instance are
    ''' not tracked by another. A DbContext instance is not built to be used from several threads at
    ''' once; give each unit of work its own context and dispose it when done.
    ''' </summary>
    Public Sub New()
        ' The "name=" form requires a connection string called FoodContext in the application
        ' configuration. If no such entry exists, Entity Framework throws instead of falling
        ' back to a database chosen by convention.
        MyBase.New("name=FoodContext")

    End Sub
    ''' <summary>
    ''' Uses the same connection string as the parameterless constructor. The only difference is
    ''' that this overload assigns DataService, which the parameterless constructor never does.
    ''' </summary>
    Public Sub New(DataService As IDataService)
        ' Both constructors pass the same literal. If one is changed on its own, contexts created
        ' with a DataService and contexts created without one would resolve different
        ' configuration entries.
        MyBase.New("name=FoodContext")
        ' Assigned only after MyBase.New returns, so nothing that runs during base
        ' construction sees this value.
        Me.DataService = DataService
    End Sub
    ''' <summary>
    ''' Entity Framework only calls OnModelCreating when it is about to build a Code First
    ''' model. That happens when the FoodContext connection string is a plain database
    ''' connection string rather than one carrying model metadata. Throwing here makes that
    ''' misconfiguration fail on first use. Without it, a model would be inferred by convention
    ''' from the entity classes and would not match the mapped tables.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(modelBuilder As System.Data.Entity.DbModelBuilder)
        ' Any modelBuilder call placed above this Throw would still be followed by the exception,
        ' so fluent mappings cannot be added in this method while the Throw remains.
        Throw New System.Data.Entity.Infrastructure.UnintentionalCodeFirstException()
    End Sub

    ''' <summary>
    ''' Entity Framework assigns every public DbSet property that has a setter when the context
    ''' is constructed. That is why each property here keeps a public Set; without one, the
    ''' property would stay Nothing. The element type, not the property name, decides which
    ''' entity set a property queries. The properties are Overridable so a derived class or test
    ''' double can supply its own sets.
    ''' </summary>
    Public Overridable Property DisconnectedServers() As DbSet(Of DisconnectedServer)
        Get
            ' The getter creates nothing. Two reads on the same context return the same DbSet
            ' instance, and a read returns Nothing if no assignment has happened yet.
            Return _DisconnectedServers
        End Get
        Set(value As DbSet(Of DisconnectedServer))
            ' The value is stored without any check. Assigning Nothing later makes every query
            ' started through this property fail with a NullReferenceException, while queries
            ' already composed from the previous set keep using that set.
            _DisconnectedServers = value
        End Set
    End Property
    ''' <summary>
    ''' Private, so only these two accessors reach it. A derived class that overrides the property
    ''' can hand out a different set without touching this field. Every property below uses the same
    ''' field-and-accessor pattern.
    ''' </summary>
    Private _DisconnectedServers As DbSet(Of DisconnectedServer)

    ''' <summary>
    ''' A query built on Foods runs only when it is enumerated, and each enumeration goes to the
    ''' database again. Call ToList once and reuse the list when the same rows are needed several
    ''' times.
    ''' </summary>
    Public Overridable Property Foods() As DbSet(Of Food)
        Get
            Return _Foods
        End Get
        Set(value As DbSet(Of Food))
            _Foods = value
        End Set
    End Property
    Private _Foods As DbSet(Of Food)

    ''' <summary>
    ''' Clinics.Find(key) looks first among the entities this context already tracks, including ones
    ''' added but not yet saved, and only then queries the database. It returns Nothing when neither
    ''' has a match.
    ''' </summary>
    Public Overridable Property Clinics() As DbSet(Of Clinic)
        Get
            Return _Clinics
        End Get
        Set(value As DbSet(Of Clinic))
            _Clinics = value
        End Set
    End Property
    Private _Clinics As DbSet(Of Clinic)

    ''' <summary>
    ''' FoodCategories.Local lists the tracked FoodCategory entities that are not marked Deleted,
    ''' without querying. It is empty until something has been loaded or added through this context.
    ''' </summary>
    Public Overridable Property FoodCategories() As DbSet(Of FoodCategory)
        Get
            Return _FoodCategories
        End Get
        Set(value As DbSet(Of FoodCategory))
            _FoodCategories = value
        End Set
    End Property
    Private _FoodCategories As DbSet(Of FoodCategory)

    ''' <summary>
    ''' A LINQ query on FoodClassifications reads the database only, so a FoodClassification added
    ''' with Add but not yet saved is missing from its results. Local does include it.
    ''' </summary>
    Public Overridable Property FoodClassifications() As DbSet(Of FoodClassification)
        Get
            Return _FoodClassifications
        End Get
        Set(value As DbSet(Of FoodClassification))
            _FoodClassifications = value
        End Set
    End Property
    Private _FoodClassifications As DbSet(Of FoodClassification)

    ''' <summary>
    ''' Remove on FoodInstrumentConsignments marks the entity Deleted. The entity must already be
    ''' tracked by this context, or Entity Framework throws InvalidOperationException. The row is
    ''' deleted only when SaveChanges runs.
    ''' </summary>
    Public Overridable Property FoodInstrumentConsignments() As DbSet(Of FoodInstrumentConsignment)
        Get
            Return _FoodInstrumentConsignments
        End Get
        Set(value As DbSet(Of FoodInstrumentConsignment))
            _FoodInstrumentConsignments = value
        End Set
    End Property
    Private _FoodInstrumentConsignments As DbSet(Of FoodInstrumentConsignment)

    ''' <summary>
    ''' Add on FoodPrescriptions marks the entity Added. It also marks as Added any untracked
    ''' entities reachable through the entity's navigation properties, so one Add can insert several
    ''' rows at SaveChanges.
    ''' </summary>
    Public Overridable Property FoodPrescriptions() As DbSet(Of FoodPrescription)
        Get
            Return _FoodPrescriptions
        End Get
        Set(value As DbSet(Of FoodPrescription))
            _FoodPrescriptions = value
        End Set
    End Property
    Private _FoodPrescriptions As DbSet(Of FoodPrescription)

    ''' <summary>
    ''' Attach on FoodPurchaseSizes marks an entity Unchanged. Nothing is written for it unless a
    ''' property is changed afterwards while it is still tracked.
    ''' </summary>
    Public Overridable Property FoodPurchaseSizes() As DbSet(Of FoodPurchaseSize)
        Get
            Return _FoodPurchaseSizes
        End Get
        Set(value As DbSet(Of FoodPurchaseSize))
            _FoodPurchaseSizes = value
        End Set
    End Property
    Private _FoodPurchaseSizes As DbSet(Of FoodPurchaseSize)

    ''' <summary>
    ''' Entities read from ManualTemplates with AsNoTracking are not tracked. Edits made to them are
    ''' not saved by SaveChanges unless they are attached first.
    ''' </summary>
    Public Overridable Property ManualTemplates() As DbSet(Of ManualTemplate)
        Get
            Return _ManualTemplates
        End Get
        Set(value As DbSet(Of ManualTemplate))
            _ManualTemplates = value
        End Set
    End Property
    Private _ManualTemplates As DbSet(Of ManualTemplate)

    ''' <summary>
    ''' Suppose a query on Participations returns a row whose entity this context already tracks.
    ''' The tracked instance is returned, and its current property values are kept rather than
    ''' replaced by the database values.
    ''' </summary>
    Public Overridable Property Participations() As DbSet(Of Participation)
        Get
            Return _Participations
        End Get
        Set(value As DbSet(Of Participation))
            _Participations = value
        End Set
    End Property
    Private _Participations As DbSet(Of Participation)

    ''' <summary>
    ''' Count, Any, First and similar operators on ParticipationMonths run their query at once.
    ''' Where and Select only describe the query until it is enumerated.
    ''' </summary>
    Public Overridable Property ParticipationMonths() As DbSet(Of ParticipationMonth)
        Get
            Return _ParticipationMonths
        End Get
        Set(value As DbSet(Of ParticipationMonth))
            _ParticipationMonths = value
        End Set
    End Property
    Private _ParticipationMonths As DbSet(Of ParticipationMonth)

    ''' <summary>
    ''' Include on ProrationRules loads the named navigation properties in the same query. A string
    ''' path is checked only at run time, while the lambda form of Include is checked by the
    ''' compiler.
    ''' </summary>
    Public Overridable Property ProrationRules() As DbSet(Of ProrationRule)
        Get
            Return _ProrationRules
        End Get
        Set(value As DbSet(Of ProrationRule))
            _ProrationRules = value
        End Set
    End Property
    Private _ProrationRules As DbSet(Of ProrationRule)

    ''' <summary>
    ''' First on ProrationTypes throws InvalidOperationException when no row matches, while
    ''' FirstOrDefault returns Nothing. Single also throws when more than one row matches.
    ''' </summary>
    Public Overridable Property ProrationTypes() As DbSet(Of ProrationType)
        Get
            Return _ProrationTypes
        End Get
        Set(value As DbSet(Of ProrationType))
            _ProrationTypes = value
        End Set
    End Property
    Private _ProrationTypes As DbSet(Of ProrationType)

    ''' <summary>
    ''' Without an OrderBy, the database decides the row order. First or Take on UPCs may therefore
    ''' return different rows from one run to the next.
    ''' </summary>
    Public Overridable Property UPCs() As DbSet(Of UPC)
        Get
            Return _UPCs
        End Get
        Set(value As DbSet(Of UPC))
            _UPCs = value
        End Set
    End Property
    Private _UPCs As DbSet(Of UPC)

    ''' <summary>
    ''' Skip on a query over Manufacturers needs an OrderBy before it. Entity Framework rejects Skip
    ''' on unsorted input with a NotSupportedException when the query runs.
    ''' </summary>
    Public Overridable Property Manufacturers() As DbSet(Of Manufacturer)
        Get
            Return _Manufacturers
        End Get
        Set(value As DbSet(Of Manufacturer))
            _Manufacturers = value
        End Set
    End Property
    Private _Manufacturers As DbSet(Of Manufacturer)

    ''' <summary>
    ''' Calling ToString on a query built from UpcAuthorizations returns the SQL that Entity
    ''' Framework will send. This is a quick way to check how a filter was translated.
    ''' </summary>
    Public Overridable Property UpcAuthorizations() As DbSet(Of UpcAuthorization)
        Get
            Return _UpcAuthorizations
        End Get
        Set(value As DbSet(Of UpcAuthorization))
            _UpcAuthorizations = value
        End Set
    End Property
    Private _UpcAuthorizations As DbSet(Of UpcAuthorization)

    ''' <summary>
    ''' A Visual Basic method that is not declared as a database function, as ParseDouble is, cannot
    ''' be translated. Using one in a query on UpcNutritionAssessmentAnswers throws
    ''' NotSupportedException when the query is enumerated, not when it is written.
    ''' </summary>
    Public Overridable Property UpcNutritionAssessmentAnswers() As DbSet(Of UpcNutritionAssessmentAnswer)
        Get
            Return _UpcNutritionAssessmentAnswers
        End Get
        Set(value As DbSet(Of UpcNutritionAssessmentAnswer))
            _UpcNutritionAssessmentAnswers = value
        End Set
    End Property
    Private _UpcNutritionAssessmentAnswers As DbSet(Of UpcNutritionAssessmentAnswer)

    ''' <summary>
    ''' String comparisons in queries on UpcNutritionAssessmentQuestions are carried out by the
    ''' database. Whether they are case sensitive therefore follows the database collation, not .NET
    ''' string rules.
    ''' </summary>
    Public Overridable Property UpcNutritionAssessmentQuestions() As DbSet(Of UpcNutritionAssessmentQuestion)
        Get
            Return _UpcNutritionAssessmentQuestions
        End Get
        Set(value As DbSet(Of UpcNutritionAssessmentQuestion))
            _UpcNutritionAssessmentQuestions = value
        End Set
    End Property
    Private _UpcNutritionAssessmentQuestions As DbSet(Of UpcNutritionAssessmentQuestion)

    ''' <summary>
    ''' A Select that projects UpcWholesalePrices into an anonymous or other non-entity type returns
    ''' objects that are not tracked. Changing those objects writes nothing back.
    ''' </summary>
    Public Overridable Property UpcWholesalePrices() As DbSet(Of UpcWholesalePrice)
        Get
            Return _UpcWholesalePrices
        End Get
        Set(value As DbSet(Of UpcWholesalePrice))
            _UpcWholesalePrices = value
        End Set
    End Property
    Private _UpcWholesalePrices As DbSet(Of UpcWholesalePrice)

    ''' <summary>
    ''' Any on LocalAgencies is translated to an existence test in the database and loads no
    ''' entities.
    ''' </summary>
    Public Overridable Property LocalAgencies() As DbSet(Of LocalAgency)
        Get
            Return _LocalAgencies
        End Get
        Set(value As DbSet(Of LocalAgency))
            _LocalAgencies = value
        End Set
    End Property
    Private _LocalAgencies As DbSet(Of LocalAgency)

    ''' <summary>
    ''' AddRange and RemoveRange on CertificationTerminations run change detection once for the
    ''' whole collection. Calling Add in a loop runs it once per entity.
    ''' </summary>
    Public Overridable Property CertificationTerminations() As DbSet(Of CertificationTermination)
        Get
            Return _CertificationTerminations
        End Get
        Set(value As DbSet(Of CertificationTermination))
            _CertificationTerminations = value
        End Set
    End Property
    Private _CertificationTerminations As DbSet(Of CertificationTermination)

    ''' <summary>
    ''' Every entity loaded with tracking from PriceSurveys stays in this context's change tracker
    ''' until the context is disposed. Loading many rows through one long-lived context keeps them
    ''' all in memory.
    ''' </summary>
    Public Overridable Property PriceSurveys() As DbSet(Of PriceSurvey)
        Get
            Return _PriceSurveys
        End Get
        Set(value As DbSet(Of PriceSurvey))
            _PriceSurveys = value
        End Set
    End Property
    Private _PriceSurveys As DbSet(Of PriceSurvey)

    ''' <summary>
    ''' Contains on a local list of values inside a Where over ManualTemplateDetails is translated
    ''' to an IN test. The list is sent with the query rather than used to filter in memory.
    ''' </summary>
    Public Overridable Property ManualTemplateDetails() As DbSet(Of ManualTemplateDetail)
        Get
            Return _ManualTemplateDetails
        End Get
        Set(value As DbSet(Of ManualTemplateDetail))
            _ManualTemplateDetails = value
        End Set
    End Property
    Private _ManualTemplateDetails As DbSet(Of ManualTemplateDetail)

    ''' <summary>
    ''' Setting Entry(entity).State to Modified for a Person from People makes SaveChanges update
    ''' all of its mapped properties, not only the ones that changed.
    ''' </summary>
    Public Overridable Property People() As DbSet(Of Person)
        Get
            Return _People
        End Get
        Set(value As DbSet(Of Person))
            _People = value
        End Set
    End Property
    Private _People As DbSet(Of Person)

    ''' <summary>
    ''' Entry(entity).Reload() on an entity from MedicalDocumentationPhysicians replaces its current
    ''' values with those in the database, discarding any unsaved edits to it.
    ''' </summary>
    Public Overridable Property MedicalDocumentationPhysicians() As DbSet(Of MedicalDocumentationPhysician)
        Get
            Return _MedicalDocumentationPhysicians
        End Get
        Set(value As DbSet(Of MedicalDocumentationPhysician))
            _MedicalDocumentationPhysicians = value
        End Set
    End Property
    Private _MedicalDocumentationPhysicians As DbSet(Of MedicalDocumentationPhysician)

    ''' <summary>
    ''' SqlQuery on FoodInstrumentParticipations returns FoodInstrumentParticipation entities that
    ''' the context tracks, unless AsNoTracking is chained on the result.
    ''' </summary>
    Public Overridable Property FoodInstrumentParticipations() As DbSet(Of FoodInstrumentParticipation)
        Get
            Return _FoodInstrumentParticipations
        End Get
        Set(value As DbSet(Of FoodInstrumentParticipation))
            _FoodInstrumentParticipations = value
        End Set
    End Property
    Private _FoodInstrumentParticipations As DbSet(Of FoodInstrumentParticipation)

    ''' <summary>
    ''' Changes made through FoodInstrumentVoids are written only by SaveChanges on this same
    ''' FoodContext instance. Another FoodContext neither sees nor saves them.
    ''' </summary>
    Public Overridable Property FoodInstrumentVoids() As DbSet(Of FoodInstrumentVoid)
        Get
            Return _FoodInstrumentVoids
        End Get
        Set(value As DbSet(Of FoodInstrumentVoid))
            _FoodInstrumentVoids = value
        End Set
    End Property
    Private _FoodInstrumentVoids As DbSet(Of FoodInstrumentVoid)

    ''' <summary>
    ''' SaveChanges writes the pending inserts, updates and deletes of FoodSubcategories together
    ''' with those of every other set in one transaction. A failure in any set rolls back the whole
    ''' batch.
    ''' </summary>
    Public Overridable Property FoodSubcategories() As DbSet(Of FoodSubcategory)
        Get
            Return _FoodSubcategories
        End Get
        Set(value As DbSet(Of FoodSubcategory))
            _FoodSubcategories = value
        End Set
    End Property
    Private _FoodSubcategories As DbSet(Of FoodSubcategory)

    ''' <summary>
    ''' Find on FoodInstrumentOverrides takes the key values in the order the model defines for the
    ''' key. A wrong number of values, or a value of the wrong type, throws ArgumentException.
    ''' </summary>
    Public Overridable Property FoodInstrumentOverrides() As DbSet(Of FoodInstrumentOverride)
        Get
            Return _FoodInstrumentOverrides
        End Get
        Set(value As DbSet(Of FoodInstrumentOverride))
            _FoodInstrumentOverrides = value
        End Set
    End Property
    Private _FoodInstrumentOverrides As DbSet(Of FoodInstrumentOverride)

    ''' <summary>
    ''' Create on FoodInstrumentReconciliationExceptions makes a new instance, as a proxy when proxy
    ''' creation is enabled. It does not add the instance to the context, so Add is still needed.
    ''' </summary>
    Public Overridable Property FoodInstrumentReconciliationExceptions() As DbSet(Of FoodInstrumentReconciliationException)
        Get
            Return _FoodInstrumentReconciliationExceptions
        End Get
        Set(value As DbSet(Of FoodInstrumentReconciliationException))
            _FoodInstrumentReconciliationExceptions = value
        End Set
    End Property
    Private _FoodInstrumentReconciliationExceptions As DbSet(Of FoodInstrumentReconciliationException)

    ''' <summary>
    ''' Adding a FoodInstrumentRejection to FoodInstrumentRejections.Local adds it to the context as
    ''' if Add were called. Removing one from Local marks it Deleted.
    ''' </summary>
    Public Overridable Property FoodInstrumentRejections() As DbSet(Of FoodInstrumentRejection)
        Get
            Return _FoodInstrumentRejections
        End Get
        Set(value As DbSet(Of FoodInstrumentRejection))
            _FoodInstrumentRejections = value
        End Set
    End Property
    Private _FoodInstrumentRejections As DbSet(Of FoodInstrumentRejection)

    ''' <summary>
    ''' A second OrderBy on a query over FarmersMarketFoodInstrumentReconciliationExceptions
    ''' replaces the first ordering. ThenBy adds a secondary sort key instead.
    ''' </summary>
    Public Overridable Property FarmersMarketFoodInstrumentReconciliationExceptions() As DbSet(Of FarmersMarketFoodInstrumentReconciliationException)
        Get
            Return _FarmersMarketFoodInstrumentReconciliationExceptions
        End Get
        Set(value As DbSet(Of FarmersMarketFoodInstrumentReconciliationException))
            _FarmersMarketFoodInstrumentReconciliationExceptions = value
        End Set
    End Property
    Private _FarmersMarketFoodInstrumentReconciliationExceptions As DbSet(Of FarmersMarketFoodInstrumentReconciliationException)

    ''' <summary>
    ''' Distinct on a query over FoodDistributionRuleMaximumQuantityPerFIs does not keep an earlier
    ''' OrderBy. Any ordering that is needed must be applied after Distinct.
    ''' </summary>
    Public Overridable Property FoodDistributionRuleMaximumQuantityPerFIs() As DbSet(Of FoodDistributionRuleMaximumQuantityPerFI)
        Get
            Return _FoodDistributionRuleMaximumQuantityPerFIs
        End Get
        Set(value As DbSet(Of FoodDistributionRuleMaximumQuantityPerFI))
            _FoodDistributionRuleMaximumQuantityPerFIs = value
        End Set
    End Property
    Private _FoodDistributionRuleMaximumQuantityPerFIs As DbSet(Of FoodDistributionRuleMaximumQuantityPerFI)

    ''' <summary>
    ''' With AsNoTracking, a query over FoodPrescriptionDetails does no identity resolution, so the
    ''' same row returned twice yields two separate instances.
    ''' </summary>
    Public Overridable Property FoodPrescriptionDetails() As DbSet(Of FoodPrescriptionDetail)
        Get
            Return _FoodPrescriptionDetails
        End Get
        Set(value As DbSet(Of FoodPrescriptionDetail))
            _FoodPrescriptionDetails = value
        End Set
    End Property
    Private _FoodPrescriptionDetails As DbSet(Of FoodPrescriptionDetail)

    ''' <summary>
    ''' DetectChanges scans every tracked entity, and it runs automatically inside Add and
    ''' SaveChanges. Loading many FoodInstrumentDetails with tracking therefore makes those later
    ''' calls slower.
    ''' </summary>
    Public Overridable Property FoodInstrumentDetails() As DbSet(Of FoodInstrumentDetail)
        Get
            Return _FoodInstrumentDetails
        End Get
        Set(value As DbSet(Of FoodInstrumentDetail))
            _FoodInstrumentDetails = value
        End Set
    End Property
    Private _FoodInstrumentDetails As DbSet(Of FoodInstrumentDetail)

    ''' <summary>
    ''' If a FarmersMarketFoodInstrumentConsignment's key is generated by the database, its key
    ''' property holds the type's default until SaveChanges runs, and the new value after that.
    ''' </summary>
    Public Overridable Property FarmersMarketFoodInstrumentConsignments() As DbSet(Of FarmersMarketFoodInstrumentConsignment)
        Get
            Return _FarmersMarketFoodInstrumentConsignments
        End Get
        Set(value As DbSet(Of FarmersMarketFoodInstrumentConsignment))
            _FarmersMarketFoodInstrumentConsignments = value
        End Set
    End Property
    Private _FarmersMarketFoodInstrumentConsignments As DbSet(Of FarmersMarketFoodInstrumentConsignment)

    ''' <summary>
    ''' Enumerating a query on FarmersMarketFoodInstrumentVoids after the context is disposed throws
    ''' ObjectDisposedException. Materialize the results while the context is still alive.
    ''' </summary>
    Public Overridable Property FarmersMarketFoodInstrumentVoids() As DbSet(Of FarmersMarketFoodInstrumentVoid)
        Get
            Return _FarmersMarketFoodInstrumentVoids
        End Get
        Set(value As DbSet(Of FarmersMarketFoodInstrumentVoid))
            _FarmersMarketFoodInstrumentVoids = value
        End Set
    End Property
    Private _FarmersMarketFoodInstrumentVoids As DbSet(Of FarmersMarketFoodInstrumentVoid)

    ''' <summary>
    ''' Querying FarmersMarketParticipations while an earlier query on this context is still being
    ''' enumerated needs a second open reader on the same connection. Some providers refuse this
    ''' unless multiple active result sets are allowed.
    ''' </summary>
    Public Overridable Property FarmersMarketParticipations() As DbSet(Of FarmersMarketParticipation)
        Get
            Return _FarmersMarketParticipations
        End Get
        Set(value As DbSet(Of FarmersMarketParticipation))
            _FarmersMarketParticipations = value
        End Set
    End Property
    Private _FarmersMarketParticipations As DbSet(Of FarmersMarketParticipation)

    ''' <summary>
    ''' StartsWith, EndsWith and Contains on string properties in a query over
    ''' FarmersMarketFoodInstrumentParticipations are translated to LIKE tests in the database.
    ''' </summary>
    Public Overridable Property FarmersMarketFoodInstrumentParticipations() As DbSet(Of FarmersMarketFoodInstrumentParticipation)
        Get
            Return _FarmersMarketFoodInstrumentParticipations
        End Get
        Set(value As DbSet(Of FarmersMarketFoodInstrumentParticipation))
            _FarmersMarketFoodInstrumentParticipations = value
        End Set
    End Property
    Private _FarmersMarketFoodInstrumentParticipations As DbSet(Of FarmersMarketFoodInstrumentParticipation)

    ''' <summary>
    ''' Include of a collection navigation on FarmersMarketCategoryEligibilities is done with a
    ''' join. The parent's columns are repeated for each child row read, so large includes multiply
    ''' the data transferred.
    ''' </summary>
    Public Overridable Property FarmersMarketCategoryEligibilities() As DbSet(Of FarmersMarketCategoryEligibility)
        Get
            Return _FarmersMarketCategoryEligibilities
        End Get
        Set(value As DbSet(Of FarmersMarketCategoryEligibility))
            _FarmersMarketCategoryEligibilities = value
        End Set
    End Property
    Private _FarmersMarketCategoryEligibilities As DbSet(Of FarmersMarketCategoryEligibility)

    ''' <summary>
    ''' Count on FarmersMarketLocationEligibilities returns an Integer. LongCount returns a Long for
    ''' counts beyond the Integer range.
    ''' </summary>
    Public Overridable Property FarmersMarketLocationEligibilities() As DbSet(Of FarmersMarketLocationEligibility)
        Get
            Return _FarmersMarketLocationEligibilities
        End Get
        Set(value As DbSet(Of FarmersMarketLocationEligibility))
            _FarmersMarketLocationEligibilities = value
        End Set
    End Property
    Private _FarmersMarketLocationEligibilities As DbSet(Of FarmersMarketLocationEligibility)

    ''' <summary>
    ''' A local Date variable compared with a property in a query over
    ''' FarmersMarketRedemptionPeriods is sent as a parameter with its time of day. The filter
    ''' compares that exact instant, not a whole day.
    ''' </summary>
    Public Overridable Property FarmersMarketRedemptionPeriods() As DbSet(Of FarmersMarketRedemptionPeriod)
        Get
            Return _FarmersMarketRedemptionPeriods
        End Get
        Set(value As DbSet(Of FarmersMarketRedemptionPeriod))
            _FarmersMarketRedemptionPeriods = value
        End Set
    End Property
    Private _FarmersMarketRedemptionPeriods As DbSet(Of FarmersMarketRedemptionPeriod)

    ''' <summary>
    ''' Attach on FarmersMarketSeasons throws InvalidOperationException when another entity with the
    ''' same key is already tracked by this context.
    ''' </summary>
    Public Overridable Property FarmersMarketSeasons() As DbSet(Of FarmersMarketSeason)
        Get
            Return _FarmersMarketSeasons
        End Get
        Set(value As DbSet(Of FarmersMarketSeason))
            _FarmersMarketSeasons = value
        End Set
    End Property
    Private _FarmersMarketSeasons As DbSet(Of FarmersMarketSeason)

    ''' <summary>
    ''' Passing FarmersMarketStateEligibilities to a method that takes IEnumerable(Of T) and filters
    ''' there runs the filter in memory, after every row has been loaded. Keep the filter on the
    ''' IQueryable to have the database apply it.
    ''' </summary>
    Public Overridable Property FarmersMarketStateEligibilities() As DbSet(Of FarmersMarketStateEligibility)
        Get
            Return _FarmersMarketStateEligibilities
        End Get
        Set(value As DbSet(Of FarmersMarketStateEligibility))
            _FarmersMarketStateEligibilities = value
        End Set
    End Property
    Private _FarmersMarketStateEligibilities As DbSet(Of FarmersMarketStateEligibility)

    ''' <summary>
    ''' AsEnumerable on a query over FarmersMarketFoodInstruments ends translation. Operators after
    ''' it run in memory over the rows the earlier part returned.
    ''' </summary>
    Public Overridable Property FarmersMarketFoodInstruments() As DbSet(Of FarmersMarketFoodInstrument)
        Get
            Return _FarmersMarketFoodInstruments
        End Get
        Set(value As DbSet(Of FarmersMarketFoodInstrument))
            _FarmersMarketFoodInstruments = value
        End Set
    End Property
    Private _FarmersMarketFoodInstruments As DbSet(Of FarmersMarketFoodInstrument)

    ''' <summary>
    ''' Find on FoodInstruments returns only the entity and cannot be combined with Include. Related
    ''' data needs a query with Where and Include, or explicit loading through Entry.
    ''' </summary>
    Public Overridable Property FoodInstruments() As DbSet(Of FoodInstrument)
        Get
            Return _FoodInstruments
        End Get
        Set(value As DbSet(Of FoodInstrument))
            _FoodInstruments = value
        End Set
    End Property
    Private _FoodInstruments As DbSet(Of FoodInstrument)

    ''' <summary>
    ''' The property and the element type share the name FarmersMarketVendorWICIdHistory, and the
    ''' property is not pluralized. Code reaching this set must use the name exactly as declared.
    ''' </summary>
    Public Overridable Property FarmersMarketVendorWICIdHistory() As DbSet(Of FarmersMarketVendorWICIdHistory)
        Get
            Return _FarmersMarketVendorWICIdHistory
        End Get
        Set(value As DbSet(Of FarmersMarketVendorWICIdHistory))
            _FarmersMarketVendorWICIdHistory = value
        End Set
    End Property
    Private _FarmersMarketVendorWICIdHistory As DbSet(Of FarmersMarketVendorWICIdHistory)

    ''' <summary>
    ''' As with FarmersMarketVendorWICIdHistory, the property name is singular and equals its
    ''' element type name FarmersMarketVendor, unlike most properties here.
    ''' </summary>
    Public Overridable Property FarmersMarketVendor() As DbSet(Of FarmersMarketVendor)
        Get
            Return _FarmersMarketVendor
        End Get
        Set(value As DbSet(Of FarmersMarketVendor))
            _FarmersMarketVendor = value
        End Set
    End Property
    Private _FarmersMarketVendor As DbSet(Of FarmersMarketVendor)

    ''' <summary>
    ''' For an entity from AlertFamilies, Entry(entity).Reference(...).Load() loads one
    ''' single-valued navigation on demand, and Collection(...).Load() loads a collection. Each call
    ''' issues its own query.
    ''' </summary>
    Public Overridable Property AlertFamilies() As DbSet(Of AlertFamily)
        Get
            Return _AlertFamilies
        End Get
        Set(value As DbSet(Of AlertFamily))
            _AlertFamilies = value
        End Set
    End Property
    Private _AlertFamilies As DbSet(Of AlertFamily)

    ''' <summary>
    ''' For a tracked CAPOrderData, Entry(entity).OriginalValues holds the values as loaded and
    ''' CurrentValues holds the edited ones. SaveChanges writes the differences for Modified
    ''' entities.
    ''' </summary>
    Public Overridable Property CAPOrderDatas() As DbSet(Of CAPOrderData)
        Get
            Return _CAPOrderDatas
        End Get
        Set(value As DbSet(Of CAPOrderData))
            _CAPOrderDatas = value
        End Set
    End Property
    Private _CAPOrderDatas As DbSet(Of CAPOrderData)

    ''' <summary>
    ''' Database.BeginTransaction on this context groups several SaveChanges calls, including ones
    ''' touching InventoryTransactions, into one database transaction. Without it, each SaveChanges
    ''' commits on its own.
    ''' </summary>
    Public Overridable Property InventoryTransactions() As DbSet(Of InventoryTransaction)
        Get
            Return _InventoryTransactions
        End Get
        Set(value As DbSet(Of InventoryTransaction))
            _InventoryTransactions = value
        End Set
    End Property
    Private _InventoryTransactions As DbSet(Of InventoryTransaction)

    ''' <summary>
    ''' ChangeTracker.Entries(Of InventoryTransactionDetail)() lists the tracked entities of this
    ''' type with their states, which shows what the next SaveChanges will write.
    ''' </summary>
    Public Overridable Property InventoryTransactionDetails() As DbSet(Of InventoryTransactionDetail)
        Get
            Return _InventoryTransactionDetails
        End Get
        Set(value As DbSet(Of InventoryTransactionDetail))
            _InventoryTransactionDetails = value
        End Set
    End Property
    Private _InventoryTransactionDetails As DbSet(Of InventoryTransactionDetail)

    ''' <summary>
    ''' When SaveChanges fails with DbUpdateException, for example on a constraint violation for an
    ''' InventoryTransferRequest, the entities keep their pending states. Calling SaveChanges again
    ''' retries the same writes.
    ''' </summary>
    Public Overridable Property InventoryTransferRequests() As DbSet(Of InventoryTransferRequest)
        Get
            Return _InventoryTransferRequests
        End Get
        Set(value As DbSet(Of InventoryTransferRequest))
            _InventoryTransferRequests = value
        End Set
    End Property
    Private _InventoryTransferRequests As DbSet(Of InventoryTransferRequest)

    ''' <summary>
    ''' Sum over a non-nullable numeric property of ProductInventories throws
    ''' InvalidOperationException when the filter matches no rows, because the database returns
    ''' NULL. Casting the selector to a Nullable type returns Nothing instead.
    ''' </summary>
    Public Overridable Property ProductInventories() As DbSet(Of ProductInventory)
        Get
            Return _ProductInventories
        End Get
        Set(value As DbSet(Of ProductInventory))
            _ProductInventories = value
        End Set
    End Property
    Private _ProductInventories As DbSet(Of ProductInventory)

    ''' <summary>
    ''' If Configuration.AutoDetectChangesEnabled is set to False for bulk adds to
    ''' IssuanceFrequencyLogs, SaveChanges no longer detects edits by itself.
    ''' ChangeTracker.DetectChanges must then be called first.
    ''' </summary>
    Public Overridable Property IssuanceFrequencyLogs() As DbSet(Of IssuanceFrequencyLog)
        Get
            Return _IssuanceFrequencyLogs
        End Get
        Set(value As DbSet(Of IssuanceFrequencyLog))
            _IssuanceFrequencyLogs = value
        End Set
    End Property
    Private _IssuanceFrequencyLogs As DbSet(Of IssuanceFrequencyLog)

    ''' <summary>
    ''' Take(n) on PriceSurveyUpcs is translated into a row limit in the SQL, so the database
    ''' returns at most n rows.
    ''' </summary>
    Public Overridable Property PriceSurveyUpcs() As DbSet(Of PriceSurveyUpc)
        Get
            Return _PriceSurveyUpcs
        End Get
        Set(value As DbSet(Of PriceSurveyUpc))
            _PriceSurveyUpcs = value
        End Set
    End Property
    Private _PriceSurveyUpcs As DbSet(Of PriceSurveyUpc)

    ''' <summary>
    ''' A Select that reads through a navigation path on FoodSubcategoryProducts is translated to a
    ''' join and returns only the projected values, not entities.
    ''' </summary>
    Public Overridable Property FoodSubcategoryProducts() As DbSet(Of FoodSubcategoryProduct)
        Get
            Return _FoodSubcategoryProducts
        End Get
        Set(value As DbSet(Of FoodSubcategoryProduct))
            _FoodSubcategoryProducts = value
        End Set
    End Property
    Private _FoodSubcategoryProducts As DbSet(Of FoodSubcategoryProduct)

    ''' <summary>
    ''' Only one asynchronous operation, such as ToListAsync on FormulaOrders, may run on this
    ''' context at a time. Starting a second one before the first is awaited throws
    ''' NotSupportedException.
    ''' </summary>
    Public Overridable Property FormulaOrders() As DbSet(Of FormulaOrder)
        Get
            Return _FormulaOrders
        End Get
        Set(value As DbSet(Of FormulaOrder))
            _FormulaOrders = value
        End Set
    End Property
    Private _FormulaOrders As DbSet(Of FormulaOrder)

    ''' <summary>
    ''' FindAsync on MedicalDocumentations follows the same rules as Find: tracked entities are
    ''' checked first, and Nothing is returned when there is no match.
    ''' </summary>
    Public Overridable Property MedicalDocumentations() As DbSet(Of MedicalDocumentation)
        Get
            Return _MedicalDocumentations
        End Get
        Set(value As DbSet(Of MedicalDocumentation))
            _MedicalDocumentations = value
        End Set
    End Property
    Private _MedicalDocumentations As DbSet(Of MedicalDocumentation)

    ''' <summary>
    ''' Assigning an Action(Of String) to Database.Log on this context writes out every command
    ''' sent, for queries on MedicalDocumentationDetails as well as all other sets.
    ''' </summary>
    Public Overridable Property MedicalDocumentationDetails() As DbSet(Of MedicalDocumentationDetail)
        Get
            Return _MedicalDocumentationDetails
        End Get
        Set(value As DbSet(Of MedicalDocumentationDetail))
            _MedicalDocumentationDetails = value
        End Set
    End Property
    Private _MedicalDocumentationDetails As DbSet(Of MedicalDocumentationDetail)

    ''' <summary>
    ''' Several Where calls chained on RebateContracts are combined with AND in the generated SQL.
    ''' </summary>
    Public Overridable Property RebateContracts() As DbSet(Of RebateContract)
        Get
            Return _RebateContracts
        End Get
        Set(value As DbSet(Of RebateContract))
            _RebateContracts = value
        End Set
    End Property
    Private _RebateContracts As DbSet(Of RebateContract)

    ''' <summary>
    ''' GroupBy on RebateContractDetails followed by a Select of aggregates is computed by the
    ''' database. Returning whole groups instead loads every member row.
    ''' </summary>
    Public Overridable Property RebateContractDetails() As DbSet(Of RebateContractDetail)
        Get
            Return _RebateContractDetails
        End Get
        Set(value As DbSet(Of RebateContractDetail))
            _RebateContractDetails = value
        End Set
    End Property
    Private _RebateContractDetails As DbSet(Of RebateContractDetail)

    ''' <summary>
    ''' A join between RebateInvoiceDetails and a set from a different FoodContext instance throws
    ''' NotSupportedException, because one query cannot span two contexts.
    ''' </summary>
    Public Overridable Property RebateInvoiceDetails() As DbSet(Of RebateInvoiceDetail)
        Get
            Return _RebateInvoiceDetails
        End Get
        Set(value As DbSet(Of RebateInvoiceDetail))
            _RebateInvoiceDetails = value
        End Set
    End Property
    Private _RebateInvoiceDetails As DbSet(Of RebateInvoiceDetail)

    ''' <summary>
    ''' Local variables captured in a query on NTERuleSets are read when the query is enumerated,
    ''' not when it is built. Changing a variable before enumeration changes the result.
    ''' </summary>
    Public Overridable Property NTERuleSets() As DbSet(Of NTERuleSet)
        Get
            Return _NTERuleSets
        End Get
        Set(value As DbSet(Of NTERuleSet))
            _NTERuleSets = value
        End Set
    End Property
    Private _NTERuleSets As DbSet(Of NTERuleSet)

    ''' <summary>
    ''' Max or Min over a non-nullable Date property of NTERuleSetActivations throws when no rows
    ''' match. Selecting a Nullable(Of Date) returns Nothing instead.
    ''' </summary>
    Public Overridable Property NTERuleSetActivations() As DbSet(Of NTERuleSetActivation)
        Get
            Return _NTERuleSetActivations
        End Get
        Set(value As DbSet(Of NTERuleSetActivation))
            _NTERuleSetActivations = value
        End Set
    End Property
    Private _NTERuleSetActivations As DbSet(Of NTERuleSetActivation)

    ''' <summary>
    ''' Union on two queries over NTERuleSetDetails is translated to UNION and removes duplicates.
    ''' Concat becomes UNION ALL and keeps them.
    ''' </summary>
    Public Overridable Property NTERuleSetDetails() As DbSet(Of NTERuleSetDetail)
        Get
            Return _NTERuleSetDetails
        End Get
        Set(value As DbSet(Of NTERuleSetDetail))
            _NTERuleSetDetails = value
        End Set
    End Property
    Private _NTERuleSetDetails As DbSet(Of NTERuleSetDetail)

    ''' <summary>
    ''' Binding a UI list to NTECycles.Local keeps additions and removals in step with the context.
    ''' Binding to a materialized query result does not.
    ''' </summary>
    Public Overridable Property NTECycles() As DbSet(Of NTECycle)
        Get
            Return _NTECycles
        End Get
        Set(value As DbSet(Of NTECycle))
            _NTECycles = value
        End Set
    End Property
    Private _NTECycles As DbSet(Of NTECycle)

    ''' <summary>
    ''' NTEFoodInstrumentTypes and FoodInstrumentTypes are separate properties with different
    ''' element types, NTEFoodInstrumentType and FoodInstrumentType. Each is queried on its own.
    ''' </summary>
    Public Overridable Property NTEFoodInstrumentTypes() As DbSet(Of NTEFoodInstrumentType)
        Get
            Return _NTEFoodInstrumentTypes
        End Get
        Set(value As DbSet(Of NTEFoodInstrumentType))
            _NTEFoodInstrumentTypes = value
        End Set
    End Property
    Private _NTEFoodInstrumentTypes As DbSet(Of NTEFoodInstrumentType)

    ''' <summary>
    ''' NTEUPCs and UPCs are likewise separate properties over the element types NTEUPC and UPC.
    ''' </summary>
    Public Overridable Property NTEUPCs() As DbSet(Of NTEUPC)
        Get
            Return _NTEUPCs
        End Get
        Set(value As DbSet(Of NTEUPC))
            _NTEUPCs = value
        End Set
    End Property
    Private _NTEUPCs As DbSet(Of NTEUPC)

    ''' <summary>
    ''' The element type here is named NTEPrices, in the plural, the same as the property. NTEStats
    ''' follows the same pattern.
    ''' </summary>
    Public Overridable Property NTEPrices() As DbSet(Of NTEPrices)
        Get
            Return _NTEPrices
        End Get
        Set(value As DbSet(Of NTEPrices))
            _NTEPrices = value
        End Set
    End Property
    Private _NTEPrices As DbSet(Of NTEPrices)

    Public Overridable Property NTEStats() As DbSet(Of NTEStats)
        Get
            Return _NTEStats
        End Get
        Set(value As DbSet(Of NTEStats))
            _NTEStats = value
        End Set
    End Property
    Private _NTEStats As DbSet(Of NTEStats)

    ''' <summary>
    ''' A very long local list used with Contains on FarmersMarketEBANumbers produces a large IN
    ''' test. Translation time grows with the size of the list.
    ''' </summary>
    Public Overridable Property FarmersMarketEBANumbers() As DbSet(Of FarmersMarketEBANumber)
        Get
            Return _FarmersMarketEBANumbers
        End Get
        Set(value As DbSet(Of FarmersMarketEBANumber))
            _FarmersMarketEBANumbers = value
        End Set
    End Property
    Private _FarmersMarketEBANumbers As DbSet(Of FarmersMarketEBANumber)

    ''' <summary>
    ''' An entity removed from FarmersMarketEBTRedemptionTransactions leaves Local at once but stays
    ''' in the database until SaveChanges. A query run in between still returns it.
    ''' </summary>
    Public Overridable Property FarmersMarketEBTRedemptionTransactions() As DbSet(Of FarmersMarketEBTRedemptionTransaction)
        Get
            Return _FarmersMarketEBTRedemptionTransactions
        End Get
        Set(value As DbSet(Of FarmersMarketEBTRedemptionTransaction))
            _FarmersMarketEBTRedemptionTransactions = value
        End Set
    End Property
    Private _FarmersMarketEBTRedemptionTransactions As DbSet(Of FarmersMarketEBTRedemptionTransaction)

    ''' <summary>
    ''' A navigation property on an entity from FarmersMarketEBTRedemptionTransactionDetails that
    ''' was not included is filled only by lazy loading, and only when that is enabled and the
    ''' property is Overridable. Otherwise it stays empty.
    ''' </summary>
    Public Overridable Property FarmersMarketEBTRedemptionTransactionDetails() As DbSet(Of FarmersMarketEBTRedemptionTransactionDetail)
        Get
            Return _FarmersMarketEBTRedemptionTransactionDetails
        End Get
        Set(value As DbSet(Of FarmersMarketEBTRedemptionTransactionDetail))
            _FarmersMarketEBTRedemptionTransactionDetails = value
        End Set
    End Property
    Private _FarmersMarketEBTRedemptionTransactionDetails As DbSet(Of FarmersMarketEBTRedemptionTransactionDetail)

    ''' <summary>
    ''' Unless the connection was opened explicitly, each query on
    ''' FarmersMarketEBTAdjustBenefitsFailureLogs opens and closes the connection itself.
    ''' </summary>
    Public Overridable Property FarmersMarketEBTAdjustBenefitsFailureLogs() As DbSet(Of FarmersMarketEBTAdjustBenefitsFailureLog)
        Get
            Return _FarmersMarketEBTAdjustBenefitsFailureLogs
        End Get
        Set(value As DbSet(Of FarmersMarketEBTAdjustBenefitsFailureLog))
            _FarmersMarketEBTAdjustBenefitsFailureLogs = value
        End Set
    End Property
    Private _FarmersMarketEBTAdjustBenefitsFailureLogs As DbSet(Of FarmersMarketEBTAdjustBenefitsFailureLog)

    ''' <summary>
    ''' Decimal comparisons in queries on FoodSubcategoryPricingTiers are done by the database at
    ''' the precision of the mapped column.
    ''' </summary>
    Public Overridable Property FoodSubcategoryPricingTiers() As DbSet(Of FoodSubcategoryPricingTier)
        Get
            Return _FoodSubcategoryPricingTiers
        End Get
        Set(value As DbSet(Of FoodSubcategoryPricingTier))
            _FoodSubcategoryPricingTiers = value
        End Set
    End Property
    Private _FoodSubcategoryPricingTiers As DbSet(Of FoodSubcategoryPricingTier)


    ''' <summary>
    ''' Entity Framework caches query translation by shape. Captured variables become parameters and
    ''' reuse the cached translation, while differing constants written into the query each produce
    ''' a new one.
    ''' </summary>
    Public Overridable Property NTEFoodInstrumentTypeRules() As DbSet(Of NTEFoodInstrumentTypeRule)
        Get
            Return _NTEFoodInstrumentTypeRules
        End Get
        Set(value As DbSet(Of NTEFoodInstrumentTypeRule))
            _NTEFoodInstrumentTypeRules = value
        End Set
    End Property
    Private _NTEFoodInstrumentTypeRules As DbSet(Of NTEFoodInstrumentTypeRule)

    ''' <summary>
    ''' A method that returns an IQueryable built on NTEFoodCatSubcatUPCRules lets callers add
    ''' filters before the query runs. Returning a List fixes the rows at that point.
    ''' </summary>
    Public Overridable Property NTEFoodCatSubcatUPCRules() As DbSet(Of NTEFoodCatSubcatUPCRule)
        Get
            Return _NTEFoodCatSubcatUPCRules
        End Get
        Set(value As DbSet(Of NTEFoodCatSubcatUPCRule))
            _NTEFoodCatSubcatUPCRules = value
        End Set
    End Property
    Private _NTEFoodCatSubcatUPCRules As DbSet(Of NTEFoodCatSubcatUPCRule)

    ''' <summary>
    ''' Include on FoodInstrumentTypeDetails is dropped when a later Select changes the query's
    ''' shape. Apply Include to a query that still returns the entity.
    ''' </summary>
    Public Overridable Property FoodInstrumentTypeDetails() As DbSet(Of FoodInstrumentTypeDetail)
        Get
            Return _FoodInstrumentTypeDetails
        End Get
        Set(value As DbSet(Of FoodInstrumentTypeDetail))
            _FoodInstrumentTypeDetails = value
        End Set
    End Property
    Private _FoodInstrumentTypeDetails As DbSet(Of FoodInstrumentTypeDetail)

    Public Overridable Property FoodInstrumentTypes() As DbSet(Of FoodInstrumentType)
        Get
            Return _FoodInstrumentTypes
        End Get
        Set(value As DbSet(Of FoodInstrumentType))
            _FoodInstrumentTypes = value
        End Set
    End Property
    Private _FoodInstrumentTypes As DbSet(Of FoodInstrumentType)

    ''' <summary>
    ''' Setting Entry(entity).Property(...).IsModified to True on an attached
    ''' MonthlyTotalWICCategory makes SaveChanges write that one column.
    ''' </summary>
    Public Overridable Property MonthlyTotalWICCategories() As DbSet(Of MonthlyTotalWICCategory)
        Get
            Return _MonthlyTotalWICCategories
        End Get
        Set(value As DbSet(Of MonthlyTotalWICCategory))
            _MonthlyTotalWICCategories = value
        End Set
    End Property
    Private _MonthlyTotalWICCategories As DbSet(Of MonthlyTotalWICCategory)

    ''' <summary>
    ''' DelayedSignatureFarmersMarketParticipations and FarmersMarketParticipations are separate
    ''' properties over different element types.
    ''' </summary>
    Public Overridable Property DelayedSignatureFarmersMarketParticipations() As DbSet(Of DelayedSignatureFarmersMarketParticipation)
        Get
            Return _DelayedSignatureFarmersMarketParticipations
        End Get
        Set(value As DbSet(Of DelayedSignatureFarmersMarketParticipation))
            _DelayedSignatureFarmersMarketParticipations = value
        End Set
    End Property
    Private _DelayedSignatureFarmersMarketParticipations As DbSet(Of DelayedSignatureFarmersMarketParticipation)

    ''' <summary>
    ''' The name uses FM where neighbouring properties spell out FarmersMarket. Code must use it
    ''' exactly as declared.
    ''' </summary>
    Public Overridable Property DelayedSignatureFMFoodInstrumentFMParticipations() As DbSet(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        Get
            Return _DelayedSignatureFMFoodInstrumentFMParticipations
        End Get
        Set(value As DbSet(Of DelayedSignatureFMFoodInstrumentFMParticipation))
            _DelayedSignatureFMFoodInstrumentFMParticipations = value
        End Set
    End Property
    Private _DelayedSignatureFMFoodInstrumentFMParticipations As DbSet(Of DelayedSignatureFMFoodInstrumentFMParticipation)

    ''' <summary>
    ''' DelayedSignatureParticipations and Participations are separate properties with different
    ''' element types.
    ''' </summary>
    Public Overridable Property DelayedSignatureParticipations() As DbSet(Of DelayedSignatureParticipation)
        Get
            Return _DelayedSignatureParticipations
        End Get
        Set(value As DbSet(Of DelayedSignatureParticipation))
            _DelayedSignatureParticipations = value
        End Set
    End Property
    Private _DelayedSignatureParticipations As DbSet(Of DelayedSignatureParticipation)

    ''' <summary>
    ''' An entity read in one FoodContext and edited after that context is disposed must be attached
    ''' to a new context before SaveChanges can write it.
    ''' </summary>
    Public Overridable Property MedicaidVerifications() As DbSet(Of MedicaidVerification)
        Get
            Return _MedicaidVerifications
        End Get
        Set(value As DbSet(Of MedicaidVerification))
            _MedicaidVerifications = value
        End Set
    End Property
    Private _MedicaidVerifications As DbSet(Of MedicaidVerification)

    Public Overridable Property DelayedSignatureFoodInstrumentParticipations() As DbSet(Of DelayedSignatureFoodInstrumentParticipation)
        Get
            Return _DelayedSignatureFoodInstrumentParticipations
        End Get
        Set(value As DbSet(Of DelayedSignatureFoodInstrumentParticipation))
            _DelayedSignatureFoodInstrumentParticipations = value
        End Set
    End Property
    Private _DelayedSignatureFoodInstrumentParticipations As DbSet(Of DelayedSignatureFoodInstrumentParticipation)

    ''' <summary>
    ''' The element type is AutoBenefitsBatchIssuance although the property is named
    ''' AutomatedBenefitIssuances. Code that needs the set for that entity reaches it through
    ''' this property name.
    ''' </summary>
    Public Overridable Property AutomatedBenefitIssuances() As DbSet(Of AutoBenefitsBatchIssuance)
        Get
            Return _AutomatedBenefitIssuances
        End Get
        Set(value As DbSet(Of AutoBenefitsBatchIssuance))
            _AutomatedBenefitIssuances = value
        End Set
    End Property
    Private _AutomatedBenefitIssuances As DbSet(Of AutoBenefitsBatchIssuance)

    ''' <summary>
    ''' EBTRedemptionTransactionDetails and FarmersMarketEBTRedemptionTransactionDetails are
    ''' separate properties over different element types.
    ''' </summary>
    Public Overridable Property EBTRedemptionTransactionDetails() As DbSet(Of EBTRedemptionTransactionDetail)
        Get
            Return _EBTRedemptionTransactionDetails
        End Get
        Set(value As DbSet(Of EBTRedemptionTransactionDetail))
            _EBTRedemptionTransactionDetails = value
        End Set
    End Property
    Private _EBTRedemptionTransactionDetails As DbSet(Of EBTRedemptionTransactionDetail)

    Public Overridable Property VendorEBTOperationalActivations() As DbSet(Of VendorEBTOperationalActivation)
        Get
            Return _VendorEBTOperationalActivations
        End Get
        Set(value As DbSet(Of VendorEBTOperationalActivation))
            _VendorEBTOperationalActivations = value
        End Set
    End Property
    Private _VendorEBTOperationalActivations As DbSet(Of VendorEBTOperationalActivation)

    Public Overridable Property EBTRedemptionTransactions() As DbSet(Of EBTRedemptionTransaction)
        Get
            Return _EBTRedemptionTransactions
        End Get
        Set(value As DbSet(Of EBTRedemptionTransaction))
            _EBTRedemptionTransactions = value
        End Set
    End Property
    Private _EBTRedemptionTransactions As DbSet(Of EBTRedemptionTransaction)

    ''' <summary>
    ''' A date-range filter on a column that has a time part should use &gt;= start and &lt; the
    ''' following day. Otherwise entries later on the end day are missed.
    ''' </summary>
    Public Overridable Property EBTCardIssuanceFailureLogs() As DbSet(Of EBTCardIssuanceFailureLog)
        Get
            Return _EBTCardIssuanceFailureLogs
        End Get
        Set(value As DbSet(Of EBTCardIssuanceFailureLog))
            _EBTCardIssuanceFailureLogs = value
        End Set
    End Property
    Private _EBTCardIssuanceFailureLogs As DbSet(Of EBTCardIssuanceFailureLog)

    ''' <summary>
    ''' RemoveRange on EBTUnlockPinFailureLogs still sends one DELETE per entity when SaveChanges
    ''' runs.
    ''' </summary>
    Public Overridable Property EBTUnlockPinFailureLogs() As DbSet(Of EBTUnlockPinFailureLog)
        Get
            Return _EBTUnlockPinFailureLogs
        End Get
        Set(value As DbSet(Of EBTUnlockPinFailureLog))
            _EBTUnlockPinFailureLogs = value
        End Set
    End Property
    Private _EBTUnlockPinFailureLogs As DbSet(Of EBTUnlockPinFailureLog)

    ''' <summary>
    ''' AddRange followed by SaveChanges on EBTClinicFailureLogs sends one INSERT per entity.
    ''' </summary>
    Public Overridable Property EBTClinicFailureLogs() As DbSet(Of EBTClinicFailureLog)
        Get
            Return _EBTClinicFailureLogs
        End Get
        Set(value As DbSet(Of EBTClinicFailureLog))
            _EBTClinicFailureLogs = value
        End Set
    End Property
    Private _EBTClinicFailureLogs As DbSet(Of EBTClinicFailureLog)

    ''' <summary>
    ''' ToDictionary on results from EBTEBAFailureLogs needs unique keys. A duplicate throws
    ''' ArgumentException in memory after the rows have loaded.
    ''' </summary>
    Public Overridable Property EBTEBAFailureLogs() As DbSet(Of EBTEBAFailureLog)
        Get
            Return _EBTEBAFailureLogs
        End Get
        Set(value As DbSet(Of EBTEBAFailureLog))
            _EBTEBAFailureLogs = value
        End Set
    End Property
    Private _EBTEBAFailureLogs As DbSet(Of EBTEBAFailureLog)

    ''' <summary>
    ''' The Date property of a DateTime is not translated in queries on EBTBenefitActivities.
    ''' DbFunctions.TruncateTime is the translatable way to drop the time part.
    ''' </summary>
    Public Overridable Property EBTBenefitActivities() As DbSet(Of EBTBenefitActivity)
        Get
            Return _EBTBenefitActivities
        End Get
        Set(value As DbSet(Of EBTBenefitActivity))
            _EBTBenefitActivities = value
        End Set
    End Property
    Private _EBTBenefitActivities As DbSet(Of EBTBenefitActivity)

    ''' <summary>
    ''' Subtracting two dates inside a query is not translated. DbFunctions.DiffDays and the related
    ''' helpers are.
    ''' </summary>
    Public Overridable Property EBTBenefitActivityDetails() As DbSet(Of EBTBenefitActivityDetail)
        Get
            Return _EBTBenefitActivityDetails
        End Get
        Set(value As DbSet(Of EBTBenefitActivityDetail))
            _EBTBenefitActivityDetails = value
        End Set
    End Property
    Private _EBTBenefitActivityDetails As DbSet(Of EBTBenefitActivityDetail)

    ''' <summary>
    ''' String.Format and string interpolation inside a query on EBTCardDeactivationFailureLogs are
    ''' not translated. Build such text after materializing the rows.
    ''' </summary>
    Public Overridable Property EBTCardDeactivationFailureLogs() As DbSet(Of EBTCardDeactivationFailureLog)
        Get
            Return _EBTCardDeactivationFailureLogs
        End Get
        Set(value As DbSet(Of EBTCardDeactivationFailureLog))
            _EBTCardDeactivationFailureLogs = value
        End Set
    End Property
    Private _EBTCardDeactivationFailureLogs As DbSet(Of EBTCardDeactivationFailureLog)

    ''' <summary>
    ''' FarmersMarketEBTCardDeactivationFailureLogs and EBTCardDeactivationFailureLogs are separate
    ''' properties over different element types.
    ''' </summary>
    Public Overridable Property FarmersMarketEBTCardDeactivationFailureLogs() As DbSet(Of FarmersMarketEBTCardDeactivationFailureLog)
        Get
            Return _FarmersMarketEBTCardDeactivationFailureLogs
        End Get
        Set(value As DbSet(Of FarmersMarketEBTCardDeactivationFailureLog))
            _FarmersMarketEBTCardDeactivationFailureLogs = value
        End Set
    End Property
    Private _FarmersMarketEBTCardDeactivationFailureLogs As DbSet(Of FarmersMarketEBTCardDeactivationFailureLog)

    Public Overridable Property FarmersMarketEBTCardIssuanceFailureLogs() As DbSet(Of FarmersMarketEBTCardIssuanceFailureLog)
        Get
            Return _FarmersMarketEBTCardIssuanceFailureLogs
        End Get
        Set(value As DbSet(Of FarmersMarketEBTCardIssuanceFailureLog))
            _FarmersMarketEBTCardIssuanceFailureLogs = value
        End Set
    End Property
    Private _FarmersMarketEBTCardIssuanceFailureLogs As DbSet(Of FarmersMarketEBTCardIssuanceFailureLog)

    ''' <summary>
    ''' Entities included in a projection from FarmersMarketEBTEBAFailureLogs, for example as a
    ''' member of an anonymous type, are still tracked by the context.
    ''' </summary>
    Public Overridable Property FarmersMarketEBTEBAFailureLogs() As DbSet(Of FarmersMarketEBTEBAFailureLog)
        Get
            Return _FarmersMarketEBTEBAFailureLogs
        End Get
        Set(value As DbSet(Of FarmersMarketEBTEBAFailureLog))
            _FarmersMarketEBTEBAFailureLogs = value
        End Set
    End Property
    Private _FarmersMarketEBTEBAFailureLogs As DbSet(Of FarmersMarketEBTEBAFailureLog)

    ''' <summary>
    ''' Failurelogs is spelled with a lowercase l here and in EBTCardReplacementFailurelogs. Visual
    ''' Basic identifiers ignore case, so only lookups by string, such as reflection or data
    ''' binding, depend on it.
    ''' </summary>
    Public Overridable Property FarmersMarketEBTCardReplacementFailurelogs() As DbSet(Of FarmersMarketEBTCardReplacementFailurelog)
        Get
            Return _FarmersMarketEBTCardReplacementFailurelogs
        End Get
        Set(value As DbSet(Of FarmersMarketEBTCardReplacementFailurelog))
            _FarmersMarketEBTCardReplacementFailurelogs = value
        End Set
    End Property
    Private _FarmersMarketEBTCardReplacementFailurelogs As DbSet(Of FarmersMarketEBTCardReplacementFailurelog)

    ''' <summary>
    ''' Database.SqlQuery(Of T) returns results that the context does not track, unlike
    ''' DbSet.SqlQuery on EBTACHPaymentRequests, which returns tracked entities.
    ''' </summary>
    Public Overridable Property EBTACHPaymentRequests() As DbSet(Of EBTACHPaymentRequest)
        Get
            Return _EBTACHPaymentRequests
        End Get
        Set(value As DbSet(Of EBTACHPaymentRequest))
            _EBTACHPaymentRequests = value
        End Set
    End Property
    Private _EBTACHPaymentRequests As DbSet(Of EBTACHPaymentRequest)

    ''' <summary>
    ''' Database.ExecuteSqlCommand bypasses the change tracker. Tracked EBTFoodInstrumentVoid
    ''' instances keep their old values after such a command changes their rows.
    ''' </summary>
    Public Overridable Property EBTFoodInstrumentVoids() As DbSet(Of EBTFoodInstrumentVoid)
        Get
            Return _EBTFoodInstrumentVoids
        End Get
        Set(value As DbSet(Of EBTFoodInstrumentVoid))
            _EBTFoodInstrumentVoids = value
        End Set
    End Property
    Private _EBTFoodInstrumentVoids As DbSet(Of EBTFoodInstrumentVoid)

    Public Overridable Property EBTCardReplacementFailurelogs() As DbSet(Of EBTCardReplacementFailurelog)
        Get
            Return _EBTCardReplacementFailurelogs
        End Get
        Set(value As DbSet(Of EBTCardReplacementFailurelog))
            _EBTCardReplacementFailurelogs = value
        End Set
    End Property
    Private _EBTCardReplacementFailurelogs As DbSet(Of EBTCardReplacementFailurelog)

    ''' <summary>
    ''' A list read from EBTReplacements is a snapshot. Rows inserted elsewhere afterwards appear
    ''' only when the query runs again.
    ''' </summary>
    Public Overridable Property EBTReplacements() As DbSet(Of EBTReplacement)
        Get
            Return _EBTReplacements
        End Get
        Set(value As DbSet(Of EBTReplacement))
            _EBTReplacements = value
        End Set
    End Property
    Private _EBTReplacements As DbSet(Of EBTReplacement)

    ''' <summary>
    ''' Entry(entity).State reports Detached for an EBTVendorFailureLog that this context does not
    ''' track, such as one returned by an AsNoTracking query.
    ''' </summary>
    Public Overridable Property EBTVendorFailureLogs() As DbSet(Of EBTVendorFailureLog)
        Get
            Return _EBTVendorFailureLogs
        End Get
        Set(value As DbSet(Of EBTVendorFailureLog))
            _EBTVendorFailureLogs = value
        End Set
    End Property
    Private _EBTVendorFailureLogs As DbSet(Of EBTVendorFailureLog)

    ''' <summary>
    ''' A Select of a single column followed by Distinct on EBTSecurityAuthorizations returns plain
    ''' values and loads no entities.
    ''' </summary>
    Public Overridable Property EBTSecurityAuthorizations() As DbSet(Of EBTSecurityAuthorization)
        Get
            Return _EBTSecurityAuthorizations
        End Get
        Set(value As DbSet(Of EBTSecurityAuthorization))
            _EBTSecurityAuthorizations = value
        End Set
    End Property
    Private _EBTSecurityAuthorizations As DbSet(Of EBTSecurityAuthorization)

    ''' <summary>
    ''' EBTVoids, EBTVoidDetails, EBTVoidTransactions and EBTVoidTransactionToIndividuals are four
    ''' separate properties. Any links between their entities come from the model, not from this
    ''' class.
    ''' </summary>
    Public Overridable Property EBTVoids() As DbSet(Of EBTVoid)
        Get
            Return _EBTVoids
        End Get
        Set(value As DbSet(Of EBTVoid))
            _EBTVoids = value
        End Set
    End Property
    Private _EBTVoids As DbSet(Of EBTVoid)

    ''' <summary>
    ''' Last is not supported in queries on EBTVoidDetails. OrderByDescending followed by First
    ''' returns the final row instead.
    ''' </summary>
    Public Overridable Property EBTVoidDetails() As DbSet(Of EBTVoidDetail)
        Get
            Return _EBTVoidDetails
        End Get
        Set(value As DbSet(Of EBTVoidDetail))
            _EBTVoidDetails = value
        End Set
    End Property
    Private _EBTVoidDetails As DbSet(Of EBTVoidDetail)

    ''' <summary>
    ''' CInt, Integer.Parse and similar conversions of text inside a query are not translated.
    ''' ParseDouble, declared on this context, is the translatable way to turn text into a Double.
    ''' </summary>
    Public Overridable Property EBTVoidTransactions() As DbSet(Of EBTVoidTransaction)
        Get
            Return _EBTVoidTransactions
        End Get
        Set(value As DbSet(Of EBTVoidTransaction))
            _EBTVoidTransactions = value
        End Set
    End Property
    Private _EBTVoidTransactions As DbSet(Of EBTVoidTransaction)

    Public Overridable Property EBTVoidTransactionToIndividuals() As DbSet(Of EBTVoidTransactionToIndividual)
        Get
            Return _EBTVoidTransactionToIndividuals
        End Get
        Set(value As DbSet(Of EBTVoidTransactionToIndividual))
            _EBTVoidTransactionToIndividuals = value
        End Set
    End Property
    Private _EBTVoidTransactionToIndividuals As DbSet(Of EBTVoidTransactionToIndividual)

    Public Overridable Property EBTReplacementDetails() As DbSet(Of EBTReplacementDetail)
        Get
            Return _EBTReplacementDetails
        End Get
        Set(value As DbSet(Of EBTReplacementDetail))
            _EBTReplacementDetails = value
        End Set
    End Property
    Private _EBTReplacementDetails As DbSet(Of EBTReplacementDetail)

    Public Overridable Property EBTRedemptionOverrides() As DbSet(Of EBTRedemptionOverride)
        Get
            Return _EBTRedemptionOverrides
        End Get
        Set(value As DbSet(Of EBTRedemptionOverride))
            _EBTRedemptionOverrides = value
        End Set
    End Property
    Private _EBTRedemptionOverrides As DbSet(Of EBTRedemptionOverride)

    Public Overridable Property EBTBenefitReconciliationExceptions() As DbSet(Of EBTBenefitReconciliationException)
        Get
            Return _EBTBenefitReconciliationExceptions
        End Get
        Set(value As DbSet(Of EBTBenefitReconciliationException))
            _EBTBenefitReconciliationExceptions = value
        End Set
    End Property
    Private _EBTBenefitReconciliationExceptions As DbSet(Of EBTBenefitReconciliationException)

    ''' <summary>
    ''' If a large binary or text column is mapped on EBTACHPaymentRequestFiles, it is read with
    ''' every entity. Projecting only the needed columns avoids reading it.
    ''' </summary>
    Public Overridable Property EBTACHPaymentRequestFiles() As DbSet(Of EBTACHPaymentRequestFile)
        Get
            Return _EBTACHPaymentRequestFiles
        End Get
        Set(value As DbSet(Of EBTACHPaymentRequestFile))
            _EBTACHPaymentRequestFiles = value
        End Set
    End Property
    Private _EBTACHPaymentRequestFiles As DbSet(Of EBTACHPaymentRequestFile)

    Public Overridable Property EBTLocalAgencyFailureLogs() As DbSet(Of EBTLocalAgencyFailureLog)
        Get
            Return _EBTLocalAgencyFailureLogs
        End Get
        Set(value As DbSet(Of EBTLocalAgencyFailureLog))
            _EBTLocalAgencyFailureLogs = value
        End Set
    End Property
    Private _EBTLocalAgencyFailureLogs As DbSet(Of EBTLocalAgencyFailureLog)

    ''' <summary>
    ''' The same applies to EBTBenefitActivityFiles and EBTFiles: selecting whole entities reads
    ''' every mapped column.
    ''' </summary>
    Public Overridable Property EBTBenefitActivityFiles() As DbSet(Of EBTBenefitActivityFile)
        Get
            Return _EBTBenefitActivityFiles
        End Get
        Set(value As DbSet(Of EBTBenefitActivityFile))
            _EBTBenefitActivityFiles = value
        End Set
    End Property
    Private _EBTBenefitActivityFiles As DbSet(Of EBTBenefitActivityFile)

    ''' <summary>
    ''' EBTACHPaymentRequestToEBTRedemptionOverrides has its own element type, separate from
    ''' EBTACHPaymentRequests and EBTRedemptionOverrides, and is queried through its own property.
    ''' </summary>
    Public Overridable Property EBTACHPaymentRequestToEBTRedemptionOverrides() As DbSet(Of EBTACHPaymentRequestToEBTRedemptionOverride)
        Get
            Return _EBTACHPaymentRequestToEBTRedemptionOverrides
        End Get
        Set(value As DbSet(Of EBTACHPaymentRequestToEBTRedemptionOverride))
            _EBTACHPaymentRequestToEBTRedemptionOverrides = value
        End Set
    End Property
    Private _EBTACHPaymentRequestToEBTRedemptionOverrides As DbSet(Of EBTACHPaymentRequestToEBTRedemptionOverride)

    ''' <summary>
    ''' VendorAuthorizations, UpcAuthorizations and FoodSubcategoryAuthorizations are three separate
    ''' properties over different element types.
    ''' </summary>
    Public Overridable Property VendorAuthorizations() As DbSet(Of VendorAuthorization)
        Get
            Return _VendorAuthorizations
        End Get
        Set(value As DbSet(Of VendorAuthorization))
            _VendorAuthorizations = value
        End Set
    End Property
    Private _VendorAuthorizations As DbSet(Of VendorAuthorization)

    Public Overridable Property FormulaInventoryFoodInstruments() As DbSet(Of FormulaInventoryFoodInstrument)
        Get
            Return _FormulaInventoryFoodInstruments
        End Get
        Set(value As DbSet(Of FormulaInventoryFoodInstrument))
            _FormulaInventoryFoodInstruments = value
        End Set
    End Property
    Private _FormulaInventoryFoodInstruments As DbSet(Of FormulaInventoryFoodInstrument)

    Public Overridable Property FoodInstrumentForcePays() As DbSet(Of FoodInstrumentForcePay)
        Get
            Return _FoodInstrumentForcePays
        End Get
        Set(value As DbSet(Of FoodInstrumentForcePay))
            _FoodInstrumentForcePays = value
        End Set
    End Property
    Private _FoodInstrumentForcePays As DbSet(Of FoodInstrumentForcePay)

    ''' <summary>
    ''' FarmersMarketFoodInstrumentRejections and FoodInstrumentRejections are separate properties
    ''' over different element types.
    ''' </summary>
    Public Overridable Property FarmersMarketFoodInstrumentRejections() As DbSet(Of FarmersMarketFoodInstrumentRejection)
        Get
            Return _FarmersMarketFoodInstrumentRejections
        End Get
        Set(value As DbSet(Of FarmersMarketFoodInstrumentRejection))
            _FarmersMarketFoodInstrumentRejections = value
        End Set
    End Property
    Private _FarmersMarketFoodInstrumentRejections As DbSet(Of FarmersMarketFoodInstrumentRejection)

    ''' <summary>
    ''' RebateInvoices and RebateInvoiceDetails are separate properties. Anything that relates their
    ''' entities comes from the model.
    ''' </summary>
    Public Overridable Property RebateInvoices() As DbSet(Of RebateInvoice)
        Get
            Return _RebateInvoices
        End Get
        Set(value As DbSet(Of RebateInvoice))
            _RebateInvoices = value
        End Set
    End Property
    Private _RebateInvoices As DbSet(Of RebateInvoice)

    ''' <summary>
    ''' EBTAdjustBenefitsFailureLogs and FarmersMarketEBTAdjustBenefitsFailureLogs are separate
    ''' properties over different element types.
    ''' </summary>
    Public Overridable Property EBTAdjustBenefitsFailureLogs() As DbSet(Of EBTAdjustBenefitsFailureLog)
        Get
            Return _EBTAdjustBenefitsFailureLogs
        End Get
        Set(value As DbSet(Of EBTAdjustBenefitsFailureLog))
            _EBTAdjustBenefitsFailureLogs = value
        End Set
    End Property
    Private _EBTAdjustBenefitsFailureLogs As DbSet(Of EBTAdjustBenefitsFailureLog)

    ''' <summary>
    ''' As with the file sets, any large mapped column on ScannedDocuments is read with each entity
    ''' unless the query projects only the needed columns.
    ''' </summary>
    Public Overridable Property ScannedDocuments() As DbSet(Of ScannedDocument)
        Get
            Return _ScannedDocuments
        End Get
        Set(value As DbSet(Of ScannedDocument))
            _ScannedDocuments = value
        End Set
    End Property
    Private _ScannedDocuments As DbSet(Of ScannedDocument)

    Public Overridable Property MedicaidBillingDetailToFoodInstruments() As DbSet(Of MedicaidBillingDetailToFoodInstrument)
        Get
            Return _MedicaidBillingDetailToFoodInstruments
        End Get
        Set(value As DbSet(Of MedicaidBillingDetailToFoodInstrument))
            _MedicaidBillingDetailToFoodInstruments = value
        End Set
    End Property
    Private _MedicaidBillingDetailToFoodInstruments As DbSet(Of MedicaidBillingDetailToFoodInstrument)

    Public Overridable Property Certifications() As DbSet(Of Certification)
        Get
            Return _Certifications
        End Get
        Set(value As DbSet(Of Certification))
            _Certifications = value
        End Set
    End Property
    Private _Certifications As DbSet(Of Certification)

    ''' <summary>
    ''' Individuals, with element type Individual, and People, with element type Person, are
    ''' separate properties. A query on one does not go through the other.
    ''' </summary>
    Public Overridable Property Individuals() As DbSet(Of Individual)
        Get
            Return _Individuals
        End Get
        Set(value As DbSet(Of Individual))
            _Individuals = value
        End Set
    End Property
    Private _Individuals As DbSet(Of Individual)

    ''' <summary>
    ''' ReturnedFormulas, ReturnedFormulaIssuedFoodInstruments and
    ''' ReturnedFormulaVoidFoodInstruments are three separate properties, each with its own element
    ''' type.
    ''' </summary>
    Public Overridable Property ReturnedFormulas() As DbSet(Of ReturnedFormula)
        Get
            Return _ReturnedFormulas
        End Get
        Set(value As DbSet(Of ReturnedFormula))
            _ReturnedFormulas = value
        End Set
    End Property
    Private _ReturnedFormulas As DbSet(Of ReturnedFormula)

    Public Overridable Property ReturnedFormulaIssuedFoodInstruments() As DbSet(Of ReturnedFormulaIssuedFoodInstrument)
        Get
            Return _ReturnedFormulaIssuedFoodInstruments
        End Get
        Set(value As DbSet(Of ReturnedFormulaIssuedFoodInstrument))
            _ReturnedFormulaIssuedFoodInstruments = value
        End Set
    End Property
    Private _ReturnedFormulaIssuedFoodInstruments As DbSet(Of ReturnedFormulaIssuedFoodInstrument)

    Public Overridable Property ReturnedFormulaVoidFoodInstruments() As DbSet(Of ReturnedFormulaVoidFoodInstrument)
        Get
            Return _ReturnedFormulaVoidFoodInstruments
        End Get
        Set(value As DbSet(Of ReturnedFormulaVoidFoodInstrument))
            _ReturnedFormulaVoidFoodInstruments = value
        End Set
    End Property
    Private _ReturnedFormulaVoidFoodInstruments As DbSet(Of ReturnedFormulaVoidFoodInstrument)

    Public Overridable Property FoodAlternatingQuantities() As DbSet(Of FoodAlternatingQuantity)
        Get
            Return _FoodAlternatingQuantities
        End Get
        Set(value As DbSet(Of FoodAlternatingQuantity))
            _FoodAlternatingQuantities = value
        End Set
    End Property
    Private _FoodAlternatingQuantities As DbSet(Of FoodAlternatingQuantity)

    Public Overridable Property MidMonthIssuedFormulas() As DbSet(Of MidMonthIssuedFormula)
        Get
            Return _MidMonthIssuedFormulas
        End Get
        Set(value As DbSet(Of MidMonthIssuedFormula))
            _MidMonthIssuedFormulas = value
        End Set
    End Property
    Private _MidMonthIssuedFormulas As DbSet(Of MidMonthIssuedFormula)

    Public Overridable Property FoodSubcategoryAuthorizations() As DbSet(Of FoodSubcategoryAuthorization)
        Get
            Return _FoodSubcategoryAuthorizations
        End Get
        Set(value As DbSet(Of FoodSubcategoryAuthorization))
            _FoodSubcategoryAuthorizations = value
        End Set
    End Property
    Private _FoodSubcategoryAuthorizations As DbSet(Of FoodSubcategoryAuthorization)

    Public Overridable Property EBTFiles() As DbSet(Of EBTFile)
        Get
            Return _EBTFiles
        End Get
        Set(value As DbSet(Of EBTFile))
            _EBTFiles = value
        End Set
    End Property
    Private _EBTFiles As DbSet(Of EBTFile)

    ''' <summary>
    ''' EBTRedemptionDiscrepancies is the last property. The function-import methods that follow do
    ''' not use any of these properties.
    ''' </summary>
    Public Overridable Property EBTRedemptionDiscrepancies() As DbSet(Of EBTRedemptionDiscrepancy)
        Get
            Return _EBTRedemptionDiscrepancies
        End Get
        Set(value As DbSet(Of EBTRedemptionDiscrepancy))
            _EBTRedemptionDiscrepancies = value
        End Set
    End Property
    Private _EBTRedemptionDiscrepancies As DbSet(Of EBTRedemptionDiscrepancy)

    ''' <summary>
    ''' The command runs when ExecuteFunction is called. The returned ObjectResult reads rows
    ''' from the open reader, so it can be enumerated only once and must be read before the
    ''' context is disposed. Each row is a Nullable(Of Decimal), so a row can itself be Nothing.
    ''' An empty result has no rows at all, and callers using FirstOrDefault cannot tell that
    ''' apart from a single Nothing row.
    ''' </summary>
    Public Overridable Function GetRebateAmountByParticipationMonth(stateAgencyID As Nullable(Of Integer), participationMonthID As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Decimal))
        ' A missing argument is not skipped. The parameter is still created, with no value and
        ' an explicit Integer type, so the procedure receives NULL for it. The type is
        ' required because, with no value, there is nothing to infer the database type from.
        ' For example, stateAgencyID = Nothing and participationMonthID = 12 sends
        ' StateAgencyID = NULL and ParticipationMonthID = 12. Only HasValue is tested, so 0 is
        ' sent as 0, not as NULL.
        Dim stateAgencyIDParameter = If(stateAgencyID.HasValue,
            New System.Data.Entity.Core.Objects.ObjectParameter("StateAgencyID", stateAgencyID),
            New System.Data.Entity.Core.Objects.ObjectParameter("StateAgencyID", GetType(Integer)))
        ' Built the same way as StateAgencyID. Each of the two arguments is sent as NULL
        ' independently of the other.
        Dim participationMonthIDParameter = If(participationMonthID.HasValue,
            New System.Data.Entity.Core.Objects.ObjectParameter("ParticipationMonthID", participationMonthID),
            New System.Data.Entity.Core.Objects.ObjectParameter("ParticipationMonthID", GetType(Integer)))
        ' DbContext implements IObjectContextAdapter explicitly, so this cast is the way to
        ' reach the underlying ObjectContext that executes function imports. The string passed
        ' to ExecuteFunction and the parameter names StateAgencyID and ParticipationMonthID
        ' must match the function import exactly. Renaming the Visual Basic parameters is
        ' harmless; renaming the strings fails at run time, not at compile time.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Decimal))("GetRebateAmountByParticipationMonth", stateAgencyIDParameter, participationMonthIDParameter)
    End Function
    ''' <summary>
    ''' Wraps the EBTTransactionByVendorSearch function import. Every argument follows the same
    ''' rule: Nothing is sent as a typed NULL, and any other value, including False, 0 or an
    ''' empty string, is sent as given. How StartRow, RecordsPerPage, Sort and CountOnly are
    ''' applied is decided by the procedure. The rows are always materialized as
    ''' EBTTransactionByVendorSearchResult whatever CountOnly holds, so the columns the
    ''' procedure returns must match that type for every value passed.
    ''' </summary>
    Public Overridable Function EBTTransactionByVendorSearch(startDate As Nullable(Of Date), endDate As Nullable(Of Date), vendorID As Nullable(Of Integer), countOnly As Nullable(Of Boolean), startRow As Nullable(Of Integer), recordsPerPage As Nullable(Of Integer), sort As String) As ObjectResult(Of EBTTransactionByVendorSearchResult)
        ' The NULL case uses GetType(System.DateTime). Nullable(Of Date) wraps the same type,
        ' so both branches send a datetime parameter.
        Dim startDateParameter = If(startDate.HasValue, New ObjectParameter("StartDate", startDate), New ObjectParameter("StartDate", GetType(System.DateTime)))
        ' EndDate is tested on its own HasValue. A search with only StartDate given sends a
        ' datetime and a NULL, and neither value is adjusted, compared or truncated to a whole day
        ' here.
        Dim endDateParameter = If(endDate.HasValue, New ObjectParameter("EndDate", endDate), New ObjectParameter("EndDate", GetType(System.DateTime)))
        ' VendorID = 0 is sent as 0 and VendorID = Nothing as NULL. This method gives 0 no special
        ' meaning of its own.
        Dim vendorIDParameter = If(vendorID.HasValue, New ObjectParameter("VendorID", vendorID), New ObjectParameter("VendorID", GetType(Integer)))
        ' CountOnly can reach the procedure in three states: True, False or NULL. The caller
        ' decides which one to send.
        Dim countOnlyParameter = If(countOnly.HasValue, New ObjectParameter("CountOnly", countOnly), New ObjectParameter("CountOnly", GetType(Boolean)))
        ' StartRow is not calculated here. For example, startRow = 41 and recordsPerPage = 20 go
        ' out exactly as 41 and 20, so the caller computes StartRow under whatever numbering the
        ' procedure uses.
        Dim startRowParameter = If(startRow.HasValue, New ObjectParameter("StartRow", startRow), New ObjectParameter("StartRow", GetType(Integer)))
        ' A RecordsPerPage of 0 or a negative number is not rejected here; it is sent as given.
        Dim recordsPerPageParameter = If(recordsPerPage.HasValue, New ObjectParameter("RecordsPerPage", recordsPerPage), New ObjectParameter("RecordsPerPage", GetType(Integer)))
        ' Sort is a reference type, so the test is IsNot Nothing rather than HasValue. An
        ' empty string is not Nothing and reaches the procedure as an empty string, not as
        ' NULL.
        Dim sortParameter = If(sort IsNot Nothing, New ObjectParameter("Sort", sort), New ObjectParameter("Sort", GetType(String)))
        ' ExecuteFunction runs the procedure immediately. A database error or a parameter name
        ' that does not match the import is therefore thrown from this call, before the caller
        ' enumerates anything.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of EBTTransactionByVendorSearchResult)("EBTTransactionByVendorSearch", startDateParameter, endDateParameter, vendorIDParameter, countOnlyParameter, startRowParameter, recordsPerPageParameter, sortParameter)
    End Function

    ''' <summary>
    ''' Takes the same seven parameters and builds them the same way as
    ''' EBTTransactionByVendorSearch. It calls the separate function import
    ''' GetEBTTransactionByVendorSearchCount and materializes EBTTransactionByVendorSearchCount
    ''' rows. CountOnly is passed through exactly as the caller gives it; this method does not
    ''' set it. If either import's parameters change, both methods need the same change.
    ''' </summary>
    Public Overridable Function GetEBTTransactionByVendorSearchCount(startDate As Nullable(Of Date), endDate As Nullable(Of Date), vendorID As Nullable(Of Integer), countOnly As Nullable(Of Boolean), startRow As Nullable(Of Integer), recordsPerPage As Nullable(Of Integer), sort As String) As ObjectResult(Of EBTTransactionByVendorSearchCount)
        ' The date parameters use GetType(System.DateTime) for NULL, exactly as in
        ' EBTTransactionByVendorSearch. Nothing for both dates sends two NULL datetimes.
        Dim startDateParameter = If(startDate.HasValue, New ObjectParameter("StartDate", startDate), New ObjectParameter("StartDate", GetType(System.DateTime)))
        Dim endDateParameter = If(endDate.HasValue, New ObjectParameter("EndDate", endDate), New ObjectParameter("EndDate", GetType(System.DateTime)))
        ' As in the search method, VendorID = 0 and VendorID = Nothing are sent differently, as 0
        ' and as NULL.
        Dim vendorIDParameter = If(vendorID.HasValue, New ObjectParameter("VendorID", vendorID), New ObjectParameter("VendorID", GetType(Integer)))
        Dim countOnlyParameter = If(countOnly.HasValue, New ObjectParameter("CountOnly", countOnly), New ObjectParameter("CountOnly", GetType(Boolean)))
        ' StartRow and RecordsPerPage are sent to this count import as well. Whether they limit
        ' the count is decided by the import.
        Dim startRowParameter = If(startRow.HasValue, New ObjectParameter("StartRow", startRow), New ObjectParameter("StartRow", GetType(Integer)))
        Dim recordsPerPageParameter = If(recordsPerPage.HasValue, New ObjectParameter("RecordsPerPage", recordsPerPage), New ObjectParameter("RecordsPerPage", GetType(Integer)))
        ' Sort is sent here too, with the same rule: an empty string stays an empty string and
        ' only Nothing becomes NULL.
        Dim sortParameter = If(sort IsNot Nothing, New ObjectParameter("Sort", sort), New ObjectParameter("Sort", GetType(String)))
        ' Each ObjectParameter name must match a parameter of
        ' GetEBTTransactionByVendorSearchCount in the model. A name that does not match fails
        ' when the call runs.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of EBTTransactionByVendorSearchCount)("GetEBTTransactionByVendorSearchCount", startDateParameter, endDateParameter, vendorIDParameter, countOnlyParameter, startRowParameter, recordsPerPageParameter, sortParameter)
    End Function

    ''' <summary>
    ''' Same shape as GetRebateAmountByParticipationMonth, but keyed by ClinicID instead of
    ''' StateAgencyID and calling its own function import. The same rules apply to the
    ''' ObjectResult: one enumeration only, read before the context is disposed, and rows that
    ''' may be Nothing.
    ''' </summary>
    Public Overridable Function GetRebateAmountByParticipationMonthClinic(clinicID As Nullable(Of Integer), participationMonthID As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Decimal))
        ' Only the string "ClinicID" has to match the model. The local variable name plays no
        ' part in the call.
        Dim clinicIdParameter = If(clinicID.HasValue, New ObjectParameter("ClinicID", clinicID), New ObjectParameter("ClinicID", GetType(Integer)))
        ' ParticipationMonthID is handled independently of ClinicID. For example, clinicID = 7
        ' with participationMonthID = Nothing sends ClinicID = 7 and ParticipationMonthID = NULL.
        Dim participationMonthIDParameter = If(participationMonthID.HasValue, New ObjectParameter("ParticipationMonthID", participationMonthID), New ObjectParameter("ParticipationMonthID", GetType(Integer)))
        ' In memory, Sum over the returned Nullable(Of Decimal) rows skips Nothing values and
        ' returns 0 for no rows. For example, rows 5.00, Nothing and 2.50 sum to 7.50.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Decimal))("GetRebateAmountByParticipationMonthClinic", clinicIdParameter, participationMonthIDParameter)
    End Function

    ''' <summary>
    ''' Wraps the spFISearch function import with 27 parameters, each turned into an
    ''' ObjectParameter named after the model parameter. A Nothing argument becomes a typed
    ''' NULL; what each NULL means for the search is decided by the procedure. Adding, removing
    ''' or renaming a parameter means changing this signature, the parameter list below, the
    ''' ExecuteFunction call and the function import together. A mismatch shows up only at run
    ''' time.
    ''' </summary>
    Public Overridable Function spFISearch(isFamilyCriteriaEnabled As Nullable(Of Boolean), foodInstrumentTypeID As Nullable(Of Integer), fISerialStart As Nullable(Of Decimal), fISerialEnd As Nullable(Of Decimal), dateSearchTypeID As Nullable(Of Integer), redemptionDateBegin As Nullable(Of Date), redemptionDateEnd As Nullable(Of Date), issuedDateBegin As Nullable(Of Date), issuedDateEnd As Nullable(Of Date), voidDateBegin As Nullable(Of Date), voidDateEnd As Nullable(Of Date), expirationDateBegin As Nullable(Of Date), expirationDateEnd As Nullable(Of Date), familyIDs As String, vendorName As String, stampID As String, fITypeSearchBitMask As Nullable(Of Integer), isFoodInstrumentRejectionReason As Nullable(Of Boolean), foodInstrumentRejectionReasonID As Nullable(Of Integer), isExceptionSearch As Nullable(Of Boolean), paidAmount As Nullable(Of Decimal), presentmentAmount As Nullable(Of Decimal), fIExceptionReasonID As Nullable(Of Integer), isFarmersMarket As Nullable(Of Boolean), isComplianceBuySearch As Nullable(Of Boolean), includeAllExceptions As Nullable(Of Boolean), orderByClause As String) As ObjectResult(Of FISearch_Result)
        ' Here each parameter is declared As ObjectParameter. Both branches of every If produce an
        ' ObjectParameter, so the declared type matches either way. IsFamilyCriteriaEnabled =
        ' False is sent as False, which differs from NULL.
        Dim isFamilyCriteriaEnabledParameter As ObjectParameter = If(isFamilyCriteriaEnabled.HasValue, New ObjectParameter("IsFamilyCriteriaEnabled", isFamilyCriteriaEnabled), New ObjectParameter("IsFamilyCriteriaEnabled", GetType(Boolean)))
        ' FoodInstrumentTypeID and FITypeSearchBitMask are separate parameters that can both be
        ' set. No precedence between them is chosen here.
        Dim foodInstrumentTypeIDParameter As ObjectParameter = If(foodInstrumentTypeID.HasValue, New ObjectParameter("FoodInstrumentTypeID", foodInstrumentTypeID), New ObjectParameter("FoodInstrumentTypeID", GetType(Integer)))
        ' FISerialStart and FISerialEnd are independent. Giving only one bound sends NULL for
        ' the other.
        Dim fISerialStartParameter As ObjectParameter = If(fISerialStart.HasValue, New ObjectParameter("FISerialStart", fISerialStart), New ObjectParameter("FISerialStart", GetType(Decimal)))
        ' The two serial bounds are neither compared nor swapped. FISerialStart = 2000 with
        ' FISerialEnd = 1000 reaches the procedure exactly as given.
        Dim fISerialEndParameter As ObjectParameter = If(fISerialEnd.HasValue, New ObjectParameter("FISerialEnd", fISerialEnd), New ObjectParameter("FISerialEnd", GetType(Decimal)))
        ' Any Integer is accepted for DateSearchTypeID. No value is checked against a list here.
        Dim dateSearchTypeIDParameter As ObjectParameter = If(dateSearchTypeID.HasValue, New ObjectParameter("DateSearchTypeID", dateSearchTypeID), New ObjectParameter("DateSearchTypeID", GetType(Integer)))
        ' Each date range has its own pair of parameters, and every bound is sent separately.
        ' Any bound left as Nothing goes out as NULL even when its partner has a value.
        ' DateSearchTypeID is sent alongside these; which range the procedure uses is decided
        ' there.
        Dim redemptionDateBeginParameter As ObjectParameter = If(redemptionDateBegin.HasValue, New ObjectParameter("RedemptionDateBegin", redemptionDateBegin), New ObjectParameter("RedemptionDateBegin", GetType(Date)))
        ' An end date at midnight is sent with its zero time part. Nothing here extends it to the
        ' end of that day.
        Dim redemptionDateEndParameter As ObjectParameter = If(redemptionDateEnd.HasValue, New ObjectParameter("RedemptionDateEnd", redemptionDateEnd), New ObjectParameter("RedemptionDateEnd", GetType(Date)))
        ' Leaving both IssuedDateBegin and IssuedDateEnd as Nothing sends two NULLs for the issued
        ' range.
        Dim issuedDateBeginParameter As ObjectParameter = If(issuedDateBegin.HasValue, New ObjectParameter("IssuedDateBegin", issuedDateBegin), New ObjectParameter("IssuedDateBegin", GetType(Date)))
        Dim issuedDateEndParameter As ObjectParameter = If(issuedDateEnd.HasValue, New ObjectParameter("IssuedDateEnd", issuedDateEnd), New ObjectParameter("IssuedDateEnd", GetType(Date)))
        ' The void range follows the same rule. For example, VoidDateBegin alone sends one date
        ' and one NULL.
        Dim voidDateBeginParameter As ObjectParameter = If(voidDateBegin.HasValue, New ObjectParameter("VoidDateBegin", voidDateBegin), New ObjectParameter("VoidDateBegin", GetType(Date)))
        Dim voidDateEndParameter As ObjectParameter = If(voidDateEnd.HasValue, New ObjectParameter("VoidDateEnd", voidDateEnd), New ObjectParameter("VoidDateEnd", GetType(Date)))
        ' The expiration bounds are checked only for HasValue. A Begin later than End is passed
        ' through unchanged.
        Dim expirationDateBeginParameter As ObjectParameter = If(expirationDateBegin.HasValue, New ObjectParameter("ExpirationDateBegin", expirationDateBegin), New ObjectParameter("ExpirationDateBegin", GetType(Date)))
        Dim expirationDateEndParameter As ObjectParameter = If(expirationDateEnd.HasValue, New ObjectParameter("ExpirationDateEnd", expirationDateEnd), New ObjectParameter("ExpirationDateEnd", GetType(Date)))
        ' FamilyIDs, VendorName, StampID and OrderByClause are each passed as a single string
        ' value. Any list or clause format inside them is interpreted by the procedure, not
        ' here. An empty string is sent as an empty string, not as NULL.
        Dim familyIDsParameter As ObjectParameter = If(familyIDs IsNot Nothing, New ObjectParameter("FamilyIDs", familyIDs), New ObjectParameter("FamilyIDs", GetType(String)))
        ' VendorName is not trimmed and no wildcard characters are added here. Any pattern
        ' matching is up to the procedure.
        Dim vendorNameParameter As ObjectParameter = If(vendorName IsNot Nothing, New ObjectParameter("VendorName", vendorName), New ObjectParameter("VendorName", GetType(String)))
        ' StampID stays a String, so a value with leading zeros, such as "007", is sent with those
        ' zeros intact.
        Dim stampIDParameter As ObjectParameter = If(stampID IsNot Nothing, New ObjectParameter("StampID", stampID), New ObjectParameter("StampID", GetType(String)))
        ' The bit mask is passed through as one Integer, and no bits are set or checked here.
        ' Nothing sends NULL, while 0 sends 0.
        Dim fITypeSearchBitMaskParameter As ObjectParameter = If(fITypeSearchBitMask.HasValue, New ObjectParameter("FITypeSearchBitMask", fITypeSearchBitMask), New ObjectParameter("FITypeSearchBitMask", GetType(Integer)))
        ' The rejection flag and the rejection reason ID are independent. Nothing here requires
        ' the ID only when the flag is True.
        Dim isFoodInstrumentRejectionReasonParameter As ObjectParameter = If(isFoodInstrumentRejectionReason.HasValue, New ObjectParameter("IsFoodInstrumentRejectionReason", isFoodInstrumentRejectionReason), New ObjectParameter("IsFoodInstrumentRejectionReason", GetType(Boolean)))
        ' FoodInstrumentRejectionReasonID = 0 is sent as 0 and Nothing is sent as NULL.
        Dim foodInstrumentRejectionReasonIDParameter As ObjectParameter = If(foodInstrumentRejectionReasonID.HasValue, New ObjectParameter("FoodInstrumentRejectionReasonID", foodInstrumentRejectionReasonID), New ObjectParameter("FoodInstrumentRejectionReasonID", GetType(Integer)))
        ' IsExceptionSearch, FIExceptionReasonID and IncludeAllExceptions are three separate
        ' parameters. No combination of them is checked here.
        Dim isExceptionSearchParameter As ObjectParameter = If(isExceptionSearch.HasValue, New ObjectParameter("IsExceptionSearch", isExceptionSearch), New ObjectParameter("IsExceptionSearch", GetType(Boolean)))
        ' PaidAmount and PresentmentAmount are Decimal. A value of 0 is a real amount and is
        ' sent as 0, which differs from Nothing, which sends NULL.
        Dim paidAmountParameter As ObjectParameter = If(paidAmount.HasValue, New ObjectParameter("PaidAmount", paidAmount), New ObjectParameter("PaidAmount", GetType(Decimal)))
        ' The decimal is passed exactly. For example, 12.50 goes out as 12.50, with no rounding or
        ' scaling here.
        Dim presentmentAmountParameter As ObjectParameter = If(presentmentAmount.HasValue, New ObjectParameter("PresentmentAmount", presentmentAmount), New ObjectParameter("PresentmentAmount", GetType(Decimal)))
        ' FIExceptionReasonID is sent even when IsExceptionSearch is False or Nothing. The
        ' procedure decides whether it applies.
        Dim fIExceptionReasonIDParameter As ObjectParameter = If(fIExceptionReasonID.HasValue, New ObjectParameter("FIExceptionReasonID", fIExceptionReasonID), New ObjectParameter("FIExceptionReasonID", GetType(Integer)))
        ' IsFarmersMarket can be True, False or NULL, and each of the three reaches the procedure
        ' as a distinct value.
        Dim isFarmersMarketParameter As ObjectParameter = If(isFarmersMarket.HasValue, New ObjectParameter("IsFarmersMarket", isFarmersMarket), New ObjectParameter("IsFarmersMarket", GetType(Boolean)))
        ' IsComplianceBuySearch follows the same three-state rule as the other Boolean flags.
        Dim isComplianceBuySearchParameter As ObjectParameter = If(isComplianceBuySearch.HasValue, New ObjectParameter("IsComplianceBuySearch", isComplianceBuySearch), New ObjectParameter("IsComplianceBuySearch", GetType(Boolean)))
        ' IncludeAllExceptions = Nothing sends NULL, not False.
        Dim includeAllExceptionsParameter As ObjectParameter = If(includeAllExceptions.HasValue, New ObjectParameter("IncludeAllExceptions", includeAllExceptions), New ObjectParameter("IncludeAllExceptions", GetType(Boolean)))
        ' OrderByClause is built last and is also passed last in the ExecuteFunction call, so the
        ' signature and the argument list can be compared in the same order when checking that all
        ' 27 are passed.
        Dim orderByClauseParameter As ObjectParameter = If(orderByClause IsNot Nothing, New ObjectParameter("OrderByClause", orderByClause), New ObjectParameter("OrderByClause", GetType(String)))
        ' Rows are materialized as FISearch_Result. The columns spFISearch returns must match
        ' that type for every combination of flags passed above, or reading the rows fails.
        ' The same one-enumeration rule for ObjectResult applies.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of FISearch_Result)("spFISearch", isFamilyCriteriaEnabledParameter, foodInstrumentTypeIDParameter, fISerialStartParameter, fISerialEndParameter, dateSearchTypeIDParameter, redemptionDateBeginParameter, redemptionDateEndParameter, issuedDateBeginParameter, issuedDateEndParameter, voidDateBeginParameter, voidDateEndParameter, expirationDateBeginParameter, expirationDateEndParameter, familyIDsParameter, vendorNameParameter, stampIDParameter, fITypeSearchBitMaskParameter, isFoodInstrumentRejectionReasonParameter, foodInstrumentRejectionReasonIDParameter, isExceptionSearchParameter, paidAmountParameter, presentmentAmountParameter, fIExceptionReasonIDParameter, isFarmersMarketParameter, isComplianceBuySearchParameter, includeAllExceptionsParameter, orderByClauseParameter)
    End Function

End Class
