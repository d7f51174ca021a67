Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Namespace Lookup

    Partial Public Class ConfigurableValuesContext
        Inherits ContextBase

        ''' <summary>
        ''' Context over the configurable lookup tables. Each DbSet property below reads and writes
        ''' one mapped set of rows. Because the class is Partial, other declarations of the same
        ''' class name in this namespace can add members to it. Sets are not queried until used.
        ''' Rows read through one instance stay tracked for that instance's lifetime, so a
        ''' long-lived instance keeps every lookup row it has loaded. This overload does not assign
        ''' DataService, so callers that depend on DataService must use the other constructor.
        ''' </summary>
        Sub New()
            ' The "name=" form makes Entity Framework look up a connection string with exactly
            ' this name in the application configuration. If the entry is missing it throws,
            ' rather than treating the text as a database name. Both constructors pass the same
            ' name, so they always connect to the same configured database.
            MyBase.New("name=ConfigurableValuesContext")
        End Sub

        ''' <summary>
        ''' The argument is stored as given. Nothing is checked, so passing Nothing leaves
        ''' DataService as Nothing.
        ''' </summary>
        Public Sub New(DataService As IDataService)
            ' VB requires the base constructor call before any other statement. DbContext's own
            ' construction, including assigning sets to the DbSet properties, therefore finishes
            ' before DataService is set. Anything that runs during that base construction cannot
            ' see the argument.
            MyBase.New("name=ConfigurableValuesContext")
            ' Me. is required because the parameter has the same name as the member and VB names
            ' are not case sensitive. Without it, the parameter would be assigned to itself and
            ' the member would never change.
            Me.DataService = DataService

        End Sub

        ''' <summary>
        ''' Entity Framework calls this only when it must build the model from the entity classes
        ''' itself. That happens when the connection string carries no model metadata. This
        ''' context's model comes from an existing database mapping, so a connection string without
        ''' that metadata fails here at first use. The alternative is a model inferred from the
        ''' classes, which may not match the real tables. Removing the throw would let Code First
        ''' conventions and database initialization run against the configured database.
        ''' </summary>
        Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
            ' The base implementation is never reached, so configuration placed after this line
            ' has no effect.
            Throw New UnintentionalCodeFirstException()
        End Sub

        ''' <summary>
        ''' Every property below follows the same rules. DbContext assigns a set at construction to
        ''' each DbSet property that has a public setter, so these setters must stay public.
        ''' Otherwise the property stays Nothing until something assigns it. Overridable lets a
        ''' derived class or a mocking library return a substitute set. The getter hands back the
        ''' backing field without creating anything.
        ''' </summary>
        Public Overridable Property AltitudeBloodWorkAdjustments() As DbSet(Of AltitudeBloodWorkAdjustment)
            Get
                ' Returns whatever the field holds. That is the set DbContext assigned during base
                ' construction unless code has since called the setter with another value,
                ' including Nothing.
                Return _AltitudeBloodWorkAdjustments
            End Get
            Set(value As DbSet(Of AltitudeBloodWorkAdjustment))
                ' The value is not checked. After Nothing is assigned, later calls such as
                ' AltitudeBloodWorkAdjustments.Add fail with NullReferenceException. A set
                ' obtained from a different context instance registers its Adds and Removes with
                ' that other instance, so SaveChanges on this instance would not write them.
                _AltitudeBloodWorkAdjustments = value
            End Set
        End Property
        ''' <summary>
        ''' Only the property setter writes this field in this class. Code that reads the field
        ''' directly bypasses any override of the property.
        ''' </summary>
        Private _AltitudeBloodWorkAdjustments As DbSet(Of AltitudeBloodWorkAdjustment)

        ''' <summary>
        ''' Code that calls Set(Of ApplicationInEligibilityReason)() on this context gets the
        ''' context's own set directly and does not go through this property. An override that
        ''' returns a substitute set is therefore seen only by callers that use the property.
        ''' </summary>
        Public Overridable Property ApplicationInEligibilityReasons() As DbSet(Of ApplicationInEligibilityReason)
            Get
                ' Assigning to the property's own name inside its getter sets VB's implicit return
                ' value. It does not call the setter or recurse, and it returns the same field as
                ' the Return form used by the other getters.
                ApplicationInEligibilityReasons = _ApplicationInEligibilityReasons
            End Get
            Set(value As DbSet(Of ApplicationInEligibilityReason))
                _ApplicationInEligibilityReasons = value
            End Set
        End Property
        ''' <summary>
        ''' Keep this field without an initializer. VB runs instance field initializers after
        ''' MyBase.New returns, so an initializer here, even = Nothing, would overwrite the set
        ''' DbContext assigned through the setter during base construction.
        ''' </summary>
        Private _ApplicationInEligibilityReasons As DbSet(Of ApplicationInEligibilityReason)

        ''' <summary>
        ''' Each query through DietaryAgeCategories goes to the database when enumerated, but rows
        ''' this instance already tracks come back as the same objects with their in-memory values,
        ''' not refreshed ones. For example, if 4 rows exist and 2 were loaded and edited earlier,
        ''' ToList returns 4 objects, and the 2 edited ones still show the unsaved edits.
        ''' </summary>
        Public Overridable Property DietaryAgeCategories() As DbSet(Of DietaryAgeCategory)
            Get
                Return _DietaryAgeCategories
            End Get
            Set(value As DbSet(Of DietaryAgeCategory))
                _DietaryAgeCategories = value
            End Set
        End Property
        Private _DietaryAgeCategories As DbSet(Of DietaryAgeCategory)

        ''' <summary>
        ''' Queries run only when used: EducationLevels.Where(...) builds SQL but reads nothing
        ''' until it is enumerated or ended with First, FirstOrDefault, Single or ToList. When no
        ''' row matches, FirstOrDefault returns Nothing while First throws
        ''' InvalidOperationException; Single also throws when two rows match.
        ''' </summary>
        Public Overridable Property EducationLevels() As DbSet(Of EducationLevel)
            Get
                Return _EducationLevels
            End Get
            Set(value As DbSet(Of EducationLevel))
                _EducationLevels = value
            End Set
        End Property
        Private _EducationLevels As DbSet(Of EducationLevel)

        ''' <summary>
        ''' Find on Ethnicities looks among the rows this instance already tracks before it queries.
        ''' A row added with Add but not yet saved is therefore found by key, and a tracked row
        ''' comes back without a database round trip. Find returns Nothing when neither the tracker
        ''' nor the database holds the key.
        ''' </summary>
        Public Overridable Property Ethnicities() As DbSet(Of Ethnicity)
            Get
                Return _Ethnicities
            End Get
            Set(value As DbSet(Of Ethnicity))
                _Ethnicities = value
            End Set
        End Property
        Private _Ethnicities As DbSet(Of Ethnicity)

        ''' <summary>
        ''' The property has the same name as its entity type. Inside a type argument such as
        ''' DbSet(Of FICreationStatus) the name still means the type. In an expression inside this
        ''' class, an unqualified FICreationStatus means this property, so the type's shared members
        ''' need qualification there.
        ''' </summary>
        Public Overridable Property FICreationStatus() As DbSet(Of FICreationStatus)
            Get
                ' LINQ over this set is translated to SQL when it is enumerated. A predicate that
                ' calls a method with no SQL translation, such as a custom VB function, throws
                ' NotSupportedException at that point, not when the query is written.
                Return _FICreationStatus
            End Get
            Set(value As DbSet(Of FICreationStatus))
                _FICreationStatus = value
            End Set
        End Property
        Private _FICreationStatus As DbSet(Of FICreationStatus)

        ''' <summary>
        ''' Add on FormulaGivenAmounts only marks the object as Added in this instance's change
        ''' tracker. Nothing is written until SaveChanges runs on the same instance, and disposing
        ''' the instance first drops the pending insert.
        ''' </summary>
        Public Overridable Property FormulaGivenAmounts() As DbSet(Of FormulaGivenAmount)
            Get
                Return _FormulaGivenAmounts
            End Get
            Set(value As DbSet(Of FormulaGivenAmount))
                _FormulaGivenAmounts = value
            End Set
        End Property
        Private _FormulaGivenAmounts As DbSet(Of FormulaGivenAmount)

        ''' <summary>
        ''' Remove marks a tracked GrowthChartType as Deleted and takes it out of Local at once, but
        ''' the row stays in the database until SaveChanges. Remove on an object this instance does
        ''' not track throws InvalidOperationException, so a detached object must be attached first.
        ''' </summary>
        Public Overridable Property GrowthChartTypes() As DbSet(Of GrowthChartType)
            Get
                Return _GrowthChartTypes
            End Get
            Set(value As DbSet(Of GrowthChartType))
                _GrowthChartTypes = value
            End Set
        End Property
        Private _GrowthChartTypes As DbSet(Of GrowthChartType)

        ''' <summary>
        ''' IssuanceFrequencies.Local lists only rows this instance tracks that are not marked
        ''' Deleted. It issues no query, so on a fresh instance it stays empty until a query, Find,
        ''' Add or Attach brings rows in.
        ''' </summary>
        Public Overridable Property IssuanceFrequencies() As DbSet(Of IssuanceFrequency)
            Get
                Return _IssuanceFrequencies
            End Get
            Set(value As DbSet(Of IssuanceFrequency))
                _IssuanceFrequencies = value
            End Set
        End Property
        Private _IssuanceFrequencies As DbSet(Of IssuanceFrequency)

        ''' <summary>
        ''' AsNoTracking on JournalActivities returns rows this instance does not track. They are
        ''' not kept for the instance's lifetime, and later queries read fresh values. SaveChanges
        ''' does not write edits to such rows unless they are attached.
        ''' </summary>
        Public Overridable Property JournalActivities() As DbSet(Of JournalActivity)
            Get
                Return _JournalActivities
            End Get
            Set(value As DbSet(Of JournalActivity))
                _JournalActivities = value
            End Set
        End Property
        Private _JournalActivities As DbSet(Of JournalActivity)

        ''' <summary>
        ''' The property name has a trailing 1 and so differs from the entity type MaritalStatus.
        ''' Inside this class the bare name MaritalStatus therefore still means the type. Renaming
        ''' the property to drop the 1 would make it hide the type in expressions, as
        ''' FICreationStatus does.
        ''' </summary>
        Public Overridable Property MaritalStatus1() As DbSet(Of MaritalStatus)
            Get
                Return _MaritalStatus1
            End Get
            Set(value As DbSet(Of MaritalStatus))
                _MaritalStatus1 = value
            End Set
        End Property
        Private _MaritalStatus1 As DbSet(Of MaritalStatus)

        ''' <summary>
        ''' Method is not a reserved word in VB, so unlike [Operator] the type argument needs no
        ''' brackets. DbContext keeps one set per entity type per instance, so a second property
        ''' typed DbSet(Of Method) would receive this same set object.
        ''' </summary>
        Public Overridable Property Methods() As DbSet(Of Method)
            Get
                Return _Methods
            End Get
            Set(value As DbSet(Of Method))
                _Methods = value
            End Set
        End Property
        Private _Methods As DbSet(Of Method)

        ''' <summary>
        ''' As with MaritalStatus1, the trailing 1 keeps the property name distinct from the type
        ''' MilitaryStatus, so the unqualified type name stays usable in expressions inside this
        ''' class.
        ''' </summary>
        Public Overridable Property MilitaryStatus1() As DbSet(Of MilitaryStatus)
            Get
                Return _MilitaryStatus1
            End Get
            Set(value As DbSet(Of MilitaryStatus))
                _MilitaryStatus1 = value
            End Set
        End Property
        Private _MilitaryStatus1 As DbSet(Of MilitaryStatus)

        ''' <summary>
        ''' The set is bound to this context instance, and a DbContext instance does not support use
        ''' from several threads at once. Queries or Add calls on NutritionEducationTypes from two
        ''' threads against the same instance are unsupported.
        ''' </summary>
        Public Overridable Property NutritionEducationTypes() As DbSet(Of NutritionEducationType)
            Get
                Return _NutritionEducationTypes
            End Get
            Set(value As DbSet(Of NutritionEducationType))
                _NutritionEducationTypes = value
            End Set
        End Property
        Private _NutritionEducationTypes As DbSet(Of NutritionEducationType)

        ''' <summary>
        ''' Operator is a reserved word in VB, so the type name must stay bracketed wherever it is
        ''' written unqualified. Removing the brackets is a compile error. The property name
        ''' Operators is not reserved and needs none.
        ''' </summary>
        Public Overridable Property Operators() As DbSet(Of [Operator])
            Get
                ' Operators.Count() and Operators.Any() are translated to a SQL count or existence
                ' check and load no [Operator] rows into the tracker. ToList().Count, by contrast,
                ' loads and tracks every row first.
                Return _Operators
            End Get
            Set(value As DbSet(Of [Operator]))
                _Operators = value
            End Set
        End Property
        Private _Operators As DbSet(Of [Operator])

        ''' <summary>
        ''' EF6 allows one asynchronous operation at a time per context. Starting a second
        ''' ToListAsync on PriorityLevels, or on any other set of this instance, before the first
        ''' completes throws NotSupportedException.
        ''' </summary>
        Public Overridable Property PriorityLevels() As DbSet(Of PriorityLevel)
            Get
                Return _PriorityLevels
            End Get
            Set(value As DbSet(Of PriorityLevel))
                _PriorityLevels = value
            End Set
        End Property
        Private _PriorityLevels As DbSet(Of PriorityLevel)

        ''' <summary>
        ''' After this instance is disposed, Races still returns the same set object, because the
        ''' getter only reads the field. Querying that set or calling Add on it then throws
        ''' InvalidOperationException from the disposed context.
        ''' </summary>
        Public Overridable Property Races() As DbSet(Of Race)
            Get
                Return _Races
            End Get
            Set(value As DbSet(Of Race))
                _Races = value
            End Set
        End Property
        Private _Races As DbSet(Of Race)

        ''' <summary>
        ''' Attach on ReferralResults starts tracking an existing object as Unchanged, so
        ''' SaveChanges writes nothing for it until its values change. Attaching an object whose key
        ''' is already tracked by a different object throws InvalidOperationException.
        ''' </summary>
        Public Overridable Property ReferralResults() As DbSet(Of ReferralResult)
            Get
                Return _ReferralResults
            End Get
            Set(value As DbSet(Of ReferralResult))
                _ReferralResults = value
            End Set
        End Property
        Private _ReferralResults As DbSet(Of ReferralResult)

        ''' <summary>
        ''' Calling Contains on a local list inside a Where over ReferralTypes translates to a SQL
        ''' IN list. An empty list yields a query that returns no rows rather than an error.
        ''' </summary>
        Public Overridable Property ReferralTypes() As DbSet(Of ReferralType)
            Get
                Return _ReferralTypes
            End Get
            Set(value As DbSet(Of ReferralType))
                _ReferralTypes = value
            End Set
        End Property
        Private _ReferralTypes As DbSet(Of ReferralType)

        ''' <summary>
        ''' ToList on States loads every row and keeps each one tracked. With 50 rows, this instance
        ''' then holds 50 State objects until it is disposed. A second ToList returns those same 50
        ''' objects, plus any rows added in the database since.
        ''' </summary>
        Public Overridable Property States() As DbSet(Of State)
            Get
                Return _States
            End Get
            Set(value As DbSet(Of State))
                _States = value
            End Set
        End Property
        Private _States As DbSet(Of State)

        ''' <summary>
        ''' Edits to a TransactionType read through this set are detected when SaveChanges runs, by
        ''' comparing current values with the values captured on load. Editing a tracked object's
        ''' properties therefore needs no extra call before saving.
        ''' </summary>
        Public Overridable Property TransactionTypes() As DbSet(Of TransactionType)
            Get
                Return _TransactionTypes
            End Get
            Set(value As DbSet(Of TransactionType))
                _TransactionTypes = value
            End Set
        End Property
        Private _TransactionTypes As DbSet(Of TransactionType)

        ''' <summary>
        ''' The property name UnitOfMeasures differs from the entity type UnitOfMeasure, so both
        ''' names resolve without a clash inside this class. Callers must write the property name
        ''' exactly as declared.
        ''' </summary>
        Public Overridable Property UnitOfMeasures() As DbSet(Of UnitOfMeasure)
            Get
                Return _UnitOfMeasures
            End Get
            Set(value As DbSet(Of UnitOfMeasure))
                _UnitOfMeasures = value
            End Set
        End Property
        Private _UnitOfMeasures As DbSet(Of UnitOfMeasure)

        ''' <summary>
        ''' Because the class is Partial, declaring another member named AppUserTypes, or any other
        ''' name used here, in a different part of ConfigurableValuesContext is a compile error, not
        ''' an override. Overridable takes effect only in a derived class.
        ''' </summary>
        Public Overridable Property AppUserTypes() As DbSet(Of AppUserType)
            Get
                Return _AppUserTypes
            End Get
            Set(value As DbSet(Of AppUserType))
                _AppUserTypes = value
            End Set
        End Property
        Private _AppUserTypes As DbSet(Of AppUserType)

        ''' <summary>
        ''' Where, OrderBy and Select on BloodworkDeferredReasons return IQueryable objects that
        ''' hold a query, not rows. Enumerating the same query twice runs it twice against the
        ''' database.
        ''' </summary>
        Public Overridable Property BloodworkDeferredReasons() As DbSet(Of BloodworkDeferredReason)
            Get
                Return _BloodworkDeferredReasons
            End Get
            Set(value As DbSet(Of BloodworkDeferredReason))
                _BloodworkDeferredReasons = value
            End Set
        End Property
        Private _BloodworkDeferredReasons As DbSet(Of BloodworkDeferredReason)

        ''' <summary>
        ''' SingleOrDefault on BloodworkExemptReasons returns Nothing for zero matches and throws
        ''' InvalidOperationException for two or more, so it also checks that a filter matches at
        ''' most one row. FirstOrDefault returns the first of several without complaint.
        ''' </summary>
        Public Overridable Property BloodworkExemptReasons() As DbSet(Of BloodworkExemptReason)
            Get
                Return _BloodworkExemptReasons
            End Get
            Set(value As DbSet(Of BloodworkExemptReason))
                _BloodworkExemptReasons = value

            End Set
        End Property
        Private _BloodworkExemptReasons As DbSet(Of BloodworkExemptReason)

        ''' <summary>
        ''' An object added with Add receives any database-generated key values only when
        ''' SaveChanges succeeds. Until then it is tracked as Added and appears in Local, but a
        ''' database query on BioChemicalReferralSources does not return it.
        ''' </summary>
        Public Overridable Property BioChemicalReferralSources() As DbSet(Of BioChemicalReferralSource)
            Get
                Return _BioChemicalReferralSources
            End Get
            Set(value As DbSet(Of BioChemicalReferralSource))
                _BioChemicalReferralSources = value
            End Set
        End Property
        Private _BioChemicalReferralSources As DbSet(Of BioChemicalReferralSource)

        ''' <summary>
        ''' For example, after loading 3 rows, adding 1 and removing 1,
        ''' BreastFeedingComplications.Local holds 3 objects, while the database still holds the
        ''' original 3 rows until SaveChanges runs.
        ''' </summary>
        Public Overridable Property BreastFeedingComplications() As DbSet(Of BreastFeedingComplication)
            Get
                Return _BreastFeedingComplications
            End Get
            Set(value As DbSet(Of BreastFeedingComplication))
                _BreastFeedingComplications = value
            End Set
        End Property
        Private _BreastFeedingComplications As DbSet(Of BreastFeedingComplication)

        ''' <summary>
        ''' Code that goes through Set(Of BreastFeedingFrequency)() and code that goes through this
        ''' property reach the same set object, unless a derived class overrides this property. In
        ''' that case only the property path sees the override.
        ''' </summary>
        Public Overridable Property BreastFeedingFrequencies() As DbSet(Of BreastFeedingFrequency)
            Get
                Return _BreastFeedingFrequencies
            End Get
            Set(value As DbSet(Of BreastFeedingFrequency))
                _BreastFeedingFrequencies = value
            End Set
        End Property
        Private _BreastFeedingFrequencies As DbSet(Of BreastFeedingFrequency)

        ''' <summary>
        ''' Entry(row).Reload() on a BreastFeedingStoppedReason read through this set rereads its
        ''' values from the database and discards unsaved edits. This refreshes a single tracked row
        ''' in a long-lived instance.
        ''' </summary>
        Public Overridable Property BreastFeedingStoppedReasons() As DbSet(Of BreastFeedingStoppedReason)
            Get
                Return _BreastFeedingStoppedReasons
            End Get
            Set(value As DbSet(Of BreastFeedingStoppedReason))
                _BreastFeedingStoppedReasons = value
            End Set
        End Property
        Private _BreastFeedingStoppedReasons As DbSet(Of BreastFeedingStoppedReason)

        ''' <summary>
        ''' This property spells Breastfeeding with a lowercase f, unlike the BreastFeeding
        ''' properties around it. VB ignores case, so adding a property named BreastFeedingTopics
        ''' would clash with this one.
        ''' </summary>
        Public Overridable Property BreastfeedingTopics() As DbSet(Of BreastfeedingTopic)
            Get
                Return _BreastfeedingTopics
            End Get
            Set(value As DbSet(Of BreastfeedingTopic))
                _BreastfeedingTopics = value
            End Set
        End Property
        Private _BreastfeedingTopics As DbSet(Of BreastfeedingTopic)

        ''' <summary>
        ''' ToList over a query on BreastPumpIssuanceReasons takes a snapshot of the results.
        ''' Objects added to the set later do not appear in that list; to see them, query again or
        ''' read Local.
        ''' </summary>
        Public Overridable Property BreastPumpIssuanceReasons() As DbSet(Of BreastPumpIssuanceReason)
            Get
                Return _BreastPumpIssuanceReasons
            End Get
            Set(value As DbSet(Of BreastPumpIssuanceReason))
                _BreastPumpIssuanceReasons = value
            End Set
        End Property
        Private _BreastPumpIssuanceReasons As DbSet(Of BreastPumpIssuanceReason)

        ''' <summary>
        ''' Changes made through this set and through every other set of this instance are written
        ''' in one SaveChanges call. EF6 wraps that call in a transaction, so if one insert, update
        ''' or delete fails, none of the others is committed.
        ''' </summary>
        Public Overridable Property CarePlanGoalOutcomes() As DbSet(Of CarePlanGoalOutcome)
            Get
                Return _CarePlanGoalOutcomes
            End Get
            Set(value As DbSet(Of CarePlanGoalOutcome))
                _CarePlanGoalOutcomes = value
            End Set
        End Property
        Private _CarePlanGoalOutcomes As DbSet(Of CarePlanGoalOutcome)

        ''' <summary>
        ''' CaseFileFinalAssessments.SqlQuery runs raw SQL whose columns must match the mapped
        ''' properties. The rows it returns are tracked like LINQ results unless AsNoTracking is
        ''' called on the result.
        ''' </summary>
        Public Overridable Property CaseFileFinalAssessments() As DbSet(Of CaseFileFinalAssessment)
            Get
                Return _CaseFileFinalAssessments
            End Get
            Set(value As DbSet(Of CaseFileFinalAssessment))
                _CaseFileFinalAssessments = value
            End Set
        End Property
        Private _CaseFileFinalAssessments As DbSet(Of CaseFileFinalAssessment)

        ''' <summary>
        ''' Count asks the database, so it ignores rows added or removed in this instance but not
        ''' yet saved. With 10 saved rows, all loaded, and 2 pending Adds, DeactivateReasons.Count()
        ''' returns 10 while DeactivateReasons.Local.Count is 12.
        ''' </summary>
        Public Overridable Property DeactivateReasons() As DbSet(Of DeactivateReason)
            Get
                Return _DeactivateReasons
            End Get
            Set(value As DbSet(Of DeactivateReason))
                _DeactivateReasons = value
            End Set
        End Property
        Private _DeactivateReasons As DbSet(Of DeactivateReason)

        ''' <summary>
        ''' Entry(row).State on a row read from DeliveryTypes reports Unchanged, Modified, Added or
        ''' Deleted. Setting it to Modified marks every mapped property for update at the next
        ''' SaveChanges.
        ''' </summary>
        Public Overridable Property DeliveryTypes() As DbSet(Of DeliveryType)
            Get
                Return _DeliveryTypes
            End Get
            Set(value As DbSet(Of DeliveryType))
                _DeliveryTypes = value
            End Set
        End Property
        Private _DeliveryTypes As DbSet(Of DeliveryType)

        ''' <summary>
        ''' Select projections over QuestionTypes into anonymous or other non-entity types return
        ''' objects that are not tracked. They neither stay in memory for the instance's lifetime
        ''' nor get saved, even if edited.
        ''' </summary>
        Public Overridable Property QuestionTypes() As DbSet(Of QuestionType)
            Get
                Return _QuestionTypes
            End Get
            Set(value As DbSet(Of QuestionType))
                _QuestionTypes = value
            End Set
        End Property
        Private _QuestionTypes As DbSet(Of QuestionType)

        ''' <summary>
        ''' The trailing 1 keeps this name distinct from the type EmploymentStatus, which therefore
        ''' still means the type when written bare in expressions here.
        ''' </summary>
        Public Overridable Property EmploymentStatus1() As DbSet(Of EmploymentStatus)
            Get
                Return _EmploymentStatus1
            End Get
            Set(value As DbSet(Of EmploymentStatus))
                _EmploymentStatus1 = value
            End Set
        End Property
        Private _EmploymentStatus1 As DbSet(Of EmploymentStatus)

        ''' <summary>
        ''' Paging with Skip on ExceptionReasons requires an OrderBy first; without one, EF6 throws
        ''' NotSupportedException when the query runs. Take alone needs no ordering.
        ''' </summary>
        Public Overridable Property ExceptionReasons() As DbSet(Of ExceptionReason)
            Get
                Return _ExceptionReasons
            End Get
            Set(value As DbSet(Of ExceptionReason))
                _ExceptionReasons = value
            End Set
        End Property
        Private _ExceptionReasons As DbSet(Of ExceptionReason)

        ''' <summary>
        ''' The trailing 1 keeps this name distinct from the type HomelessStatus, so that type name
        ''' stays unambiguous inside this class.
        ''' </summary>
        Public Overridable Property HomelessStatus1() As DbSet(Of HomelessStatus)
            Get
                Return _HomelessStatus1
            End Get
            Set(value As DbSet(Of HomelessStatus))
                _HomelessStatus1 = value
            End Set
        End Property
        Private _HomelessStatus1 As DbSet(Of HomelessStatus)

        ''' <summary>
        ''' String comparisons in a Where over ICDCodes are evaluated by the database. Case
        ''' sensitivity and trailing-space handling follow the database collation, not VB's Option
        ''' Compare setting.
        ''' </summary>
        Public Overridable Property ICDCodes() As DbSet(Of ICDCode)
            Get
                Return _ICDCodes
            End Get
            Set(value As DbSet(Of ICDCode))
                _ICDCodes = value
            End Set
        End Property
        Private _ICDCodes As DbSet(Of ICDCode)

        ''' <summary>
        ''' IdentityDocuments.Local is an ObservableCollection that a data-bound list can display.
        ''' Adding to it adds the object to the set as Added, and removing from it marks the row
        ''' Deleted.
        ''' </summary>
        Public Overridable Property IdentityDocuments() As DbSet(Of IdentityDocument)
            Get
                Return _IdentityDocuments
            End Get
            Set(value As DbSet(Of IdentityDocument))
                _IdentityDocuments = value
            End Set
        End Property
        Private _IdentityDocuments As DbSet(Of IdentityDocument)

        ''' <summary>
        ''' The trailing 1 keeps this name distinct from the type ImmunizationStatus, which
        ''' therefore still means the type when written bare here.
        ''' </summary>
        Public Overridable Property ImmunizationStatus1() As DbSet(Of ImmunizationStatus)
            Get
                Return _ImmunizationStatus1
            End Get
            Set(value As DbSet(Of ImmunizationStatus))
                _ImmunizationStatus1 = value
            End Set
        End Property
        Private _ImmunizationStatus1 As DbSet(Of ImmunizationStatus)

        ''' <summary>
        ''' Find on InappropriateNutritionPractices takes key values in the order the model defines
        ''' them. Passing the wrong number or type of values throws ArgumentException rather than
        ''' returning Nothing.
        ''' </summary>
        Public Overridable Property InappropriateNutritionPractices() As DbSet(Of InappropriateNutritionPractice)
            Get
                Return _InappropriateNutritionPractices
            End Get
            Set(value As DbSet(Of InappropriateNutritionPractice))
                _InappropriateNutritionPractices = value
            End Set
        End Property
        Private _InappropriateNutritionPractices As DbSet(Of InappropriateNutritionPractice)

        ''' <summary>
        ''' AddRange on IncomeProofs adds every object in the sequence and runs change detection
        ''' once instead of once per Add. An empty sequence adds nothing, and Nothing as the
        ''' sequence throws ArgumentNullException.
        ''' </summary>
        Public Overridable Property IncomeProofs() As DbSet(Of IncomeProof)
            Get
                Return _IncomeProofs
            End Get
            Set(value As DbSet(Of IncomeProof))
                _IncomeProofs = value
            End Set
        End Property
        Private _IncomeProofs As DbSet(Of IncomeProof)

        ''' <summary>
        ''' RemoveRange on IncomeSources marks each given object Deleted. As with Remove, every
        ''' object must already be tracked by this instance, and nothing leaves the database until
        ''' SaveChanges.
        ''' </summary>
        Public Overridable Property IncomeSources() As DbSet(Of IncomeSource)
            Get
                Return _IncomeSources
            End Get
            Set(value As DbSet(Of IncomeSource))
                _IncomeSources = value
            End Set
        End Property
        Private _IncomeSources As DbSet(Of IncomeSource)

        ''' <summary>
        ''' AsNoTracking queries on LaborMedications create new objects on every run, so two runs
        ''' give different objects for the same row and Is returns False. Tracked queries return the
        ''' same object each time.
        ''' </summary>
        Public Overridable Property LaborMedications() As DbSet(Of LaborMedication)
            Get
                Return _LaborMedications
            End Get
            Set(value As DbSet(Of LaborMedication))
                _LaborMedications = value
            End Set
        End Property
        Private _LaborMedications As DbSet(Of LaborMedication)

        ''' <summary>
        ''' The property names LanguageReads and LanguageSpokens add an s to the type names
        ''' LanguageRead and LanguageSpoken. VB ignores case but not spelling, so callers must write
        ''' them exactly as declared.
        ''' </summary>
        Public Overridable Property LanguageReads() As DbSet(Of LanguageRead)
            Get
                Return _LanguageReads
            End Get
            Set(value As DbSet(Of LanguageRead))
                _LanguageReads = value
            End Set
        End Property
        Private _LanguageReads As DbSet(Of LanguageRead)

        ''' <summary>
        ''' A query typed IQueryable(Of LanguageSpoken) can serve as the base for further Where
        ''' clauses. Each added clause narrows the same SQL statement rather than filtering loaded
        ''' rows in memory.
        ''' </summary>
        Public Overridable Property LanguageSpokens() As DbSet(Of LanguageSpoken)
            Get
                Return _LanguageSpokens
            End Get
            Set(value As DbSet(Of LanguageSpoken))
                _LanguageSpokens = value
            End Set
        End Property
        Private _LanguageSpokens As DbSet(Of LanguageSpoken)

        ''' <summary>
        ''' ManufacturerTypes.ToList().Where(...) loads every row and then filters in memory.
        ''' Putting Where before ToList sends the filter to the database, so only matching rows are
        ''' read and tracked.
        ''' </summary>
        Public Overridable Property ManufacturerTypes() As DbSet(Of ManufacturerType)
            Get
                Return _ManufacturerTypes
            End Get
            Set(value As DbSet(Of ManufacturerType))
                _ManufacturerTypes = value
            End Set
        End Property
        Private _ManufacturerTypes As DbSet(Of ManufacturerType)

        ''' <summary>
        ''' Setting Entry(row).State = EntityState.Detached stops tracking a MaterialGiven. Later
        ''' queries then return a new object for that row, and SaveChanges ignores the old one.
        ''' </summary>
        Public Overridable Property MaterialGivens() As DbSet(Of MaterialGiven)
            Get
                Return _MaterialGivens
            End Get
            Set(value As DbSet(Of MaterialGiven))
                _MaterialGivens = value
            End Set
        End Property
        Private _MaterialGivens As DbSet(Of MaterialGiven)

        ''' <summary>
        ''' ChangeTracker.Entries(Of MedicalHome)() on this instance lists every MedicalHome it
        ''' tracks, with its state, which shows what SaveChanges will write for this set.
        ''' </summary>
        Public Overridable Property MedicalHomes() As DbSet(Of MedicalHome)
            Get
                Return _MedicalHomes
            End Get
            Set(value As DbSet(Of MedicalHome))
                _MedicalHomes = value
            End Set
        End Property
        Private _MedicalHomes As DbSet(Of MedicalHome)

        ''' <summary>
        ''' The trailing 1 keeps this name distinct from the type MigrantStatus, so that type name
        ''' stays unambiguous in expressions inside this class.
        ''' </summary>
        Public Overridable Property MigrantStatus1() As DbSet(Of MigrantStatus)
            Get
                Return _MigrantStatus1
            End Get
            Set(value As DbSet(Of MigrantStatus))
                _MigrantStatus1 = value
            End Set
        End Property
        Private _MigrantStatus1 As DbSet(Of MigrantStatus)

        ''' <summary>
        ''' The trailing 1 keeps this name distinct from the type NutritionEducationStatus, which
        ''' therefore still means the type when written bare here.
        ''' </summary>
        Public Overridable Property NutritionEducationStatus1() As DbSet(Of NutritionEducationStatus)
            Get
                Return _NutritionEducationStatus1
            End Get
            Set(value As DbSet(Of NutritionEducationStatus))
                _NutritionEducationStatus1 = value
            End Set
        End Property
        Private _NutritionEducationStatus1 As DbSet(Of NutritionEducationStatus)

        ''' <summary>
        ''' Callers write this long name directly, so renaming the property breaks every caller. EF6
        ''' finds the set by its type argument, not by the property name.
        ''' </summary>
        Public Overridable Property BreastFeedingPeerCounselingContactLocations() As DbSet(Of BreastFeedingPeerCounselingContactLocation)
            Get
                Return _BreastFeedingPeerCounselingContactLocations
            End Get
            Set(value As DbSet(Of BreastFeedingPeerCounselingContactLocation))
                _BreastFeedingPeerCounselingContactLocations = value
            End Set
        End Property
        Private _BreastFeedingPeerCounselingContactLocations As DbSet(Of BreastFeedingPeerCounselingContactLocation)

        ''' <summary>
        ''' Before SaveChanges writes Added or Modified BreastFeedingPeerCounselingContactType
        ''' objects, EF6 validates them against model facets such as required and maximum length. If
        ''' any object fails, it throws DbEntityValidationException and writes nothing.
        ''' </summary>
        Public Overridable Property BreastFeedingPeerCounselingContactTypes() As DbSet(Of BreastFeedingPeerCounselingContactType)
            Get
                Return _BreastFeedingPeerCounselingContactTypes
            End Get
            Set(value As DbSet(Of BreastFeedingPeerCounselingContactType))
                _BreastFeedingPeerCounselingContactTypes = value
            End Set
        End Property
        Private _BreastFeedingPeerCounselingContactTypes As DbSet(Of BreastFeedingPeerCounselingContactType)

        ''' <summary>
        ''' PhoneTypes.Where(...).Load() fills the tracker and Local without returning a list. It
        ''' preloads a lookup before binding to Local.
        ''' </summary>
        Public Overridable Property PhoneTypes() As DbSet(Of PhoneType)
            Get
                Return _PhoneTypes
            End Get
            Set(value As DbSet(Of PhoneType))
                _PhoneTypes = value
            End Set
        End Property
        Private _PhoneTypes As DbSet(Of PhoneType)

        ''' <summary>
        ''' CellPhoneCarriers.AsNoTracking().ToList() returns rows that are not tracked. Local stays
        ''' empty, and a later Find on the same key still queries the database.
        ''' </summary>
        Public Overridable Property CellPhoneCarriers() As DbSet(Of CellPhoneCarrier)
            Get
                Return _CellPhoneCarriers
            End Get
            Set(value As DbSet(Of CellPhoneCarrier))
                _CellPhoneCarriers = value
            End Set
        End Property
        Private _CellPhoneCarriers As DbSet(Of CellPhoneCarrier)

        ''' <summary>
        ''' Every read of PhysicalActivities returns the same set object until the setter runs.
        ''' Holding it in a local variable across a loop gives the same results as reading the
        ''' property each time.
        ''' </summary>
        Public Overridable Property PhysicalActivities() As DbSet(Of PhysicalActivity)
            Get
                Return _PhysicalActivities
            End Get
            Set(value As DbSet(Of PhysicalActivity))
                _PhysicalActivities = value
            End Set
        End Property
        Private _PhysicalActivities As DbSet(Of PhysicalActivity)

        ''' <summary>
        ''' SaveChanges updates only the columns whose values changed on a tracked
        ''' ProofOfFosterCare. Edits other processes made to other columns of the same row survive;
        ''' edits to the same columns are overwritten unless the model marks a concurrency token.
        ''' </summary>
        Public Overridable Property ProofOfFosterCares() As DbSet(Of ProofOfFosterCare)
            Get
                Return _ProofOfFosterCares
            End Get
            Set(value As DbSet(Of ProofOfFosterCare))
                _ProofOfFosterCares = value
            End Set
        End Property
        Private _ProofOfFosterCares As DbSet(Of ProofOfFosterCare)

        ''' <summary>
        ''' ProofOfPregnancies pairs with the singular type ProofOfPregnancy, so the type name
        ''' cannot be formed by dropping a final s from the property name.
        ''' </summary>
        Public Overridable Property ProofOfPregnancies() As DbSet(Of ProofOfPregnancy)
            Get
                Return _ProofOfPregnancies
            End Get
            Set(value As DbSet(Of ProofOfPregnancy))
                _ProofOfPregnancies = value
            End Set
        End Property
        Private _ProofOfPregnancies As DbSet(Of ProofOfPregnancy)

        ''' <summary>
        ''' SaveChanges reports database failures, such as constraint violations on
        ''' ReasonInactivated rows, as DbUpdateException. The entries keep their Added, Modified or
        ''' Deleted states, so a retry after the data is corrected writes them again.
        ''' </summary>
        Public Overridable Property ReasonInactivateds() As DbSet(Of ReasonInactivated)
            Get
                Return _ReasonInactivateds
            End Get
            Set(value As DbSet(Of ReasonInactivated))
                _ReasonInactivateds = value
            End Set
        End Property
        Private _ReasonInactivateds As DbSet(Of ReasonInactivated)

        ''' <summary>
        ''' A second OrderBy on a ReferralRefusedReasons query replaces the first ordering instead
        ''' of adding to it. ThenBy is needed for a secondary sort key.
        ''' </summary>
        Public Overridable Property ReferralRefusedReasons() As DbSet(Of ReferralRefusedReason)
            Get
                Return _ReferralRefusedReasons
            End Get
            Set(value As DbSet(Of ReferralRefusedReason))
                _ReferralRefusedReasons = value
            End Set
        End Property
        Private _ReferralRefusedReasons As DbSet(Of ReferralRefusedReason)

        ''' <summary>
        ''' Distinct, GroupBy and Join over ResidenceProofs are also translated to SQL. Projecting
        ''' with Select before Distinct makes it compare only the selected columns.
        ''' </summary>
        Public Overridable Property ResidenceProofs() As DbSet(Of ResidenceProof)
            Get
                Return _ResidenceProofs
            End Get
            Set(value As DbSet(Of ResidenceProof))
                _ResidenceProofs = value
            End Set
        End Property
        Private _ResidenceProofs As DbSet(Of ResidenceProof)

        ''' <summary>
        ''' Max or Min over an empty query on SpecialNeeds throws InvalidOperationException when the
        ''' selected value type is not nullable, because the database returns NULL. Casting the
        ''' selector to a Nullable type makes the result Nothing instead.
        ''' </summary>
        Public Overridable Property SpecialNeeds() As DbSet(Of SpecialNeed)
            Get
                Return _SpecialNeeds
            End Get
            Set(value As DbSet(Of SpecialNeed))
                _SpecialNeeds = value
            End Set
        End Property
        Private _SpecialNeeds As DbSet(Of SpecialNeed)

        ''' <summary>
        ''' Sum over a query on TVVideoViewings that matches 0 rows returns NULL from the database,
        ''' not 0. With a non-nullable summed type this throws InvalidOperationException, the same
        ''' as Max.
        ''' </summary>
        Public Overridable Property TVVideoViewings() As DbSet(Of TVVideoViewing)
            Get
                Return _TVVideoViewings
            End Get
            Set(value As DbSet(Of TVVideoViewing))
                _TVVideoViewings = value
            End Set
        End Property
        Private _TVVideoViewings As DbSet(Of TVVideoViewing)

        ''' <summary>
        ''' Take(n) on VerbalAlternateFormats is translated to a row limit in SQL, so at most n rows
        ''' are read. Without OrderBy, which n rows come back is up to the database.
        ''' </summary>
        Public Overridable Property VerbalAlternateFormats() As DbSet(Of VerbalAlternateFormat)
            Get
                Return _VerbalAlternateFormats
            End Get
            Set(value As DbSet(Of VerbalAlternateFormat))
                _VerbalAlternateFormats = value
            End Set
        End Property
        Private _VerbalAlternateFormats As DbSet(Of VerbalAlternateFormat)

        ''' <summary>
        ''' Entry(row).CurrentValues and OriginalValues on a tracked VoterRegistration hold the
        ''' values SaveChanges compares. After a successful save, the original values are reset to
        ''' the saved ones.
        ''' </summary>
        Public Overridable Property VoterRegistrations() As DbSet(Of VoterRegistration)
            Get
                Return _VoterRegistrations
            End Get
            Set(value As DbSet(Of VoterRegistration))
                _VoterRegistrations = value
            End Set
        End Property
        Private _VoterRegistrations As DbSet(Of VoterRegistration)

        ''' <summary>
        ''' After one full query, ZeroIncomeReasons.Local.Where(...) filters in memory without a
        ''' database call. It misses rows others saved after that query.
        ''' </summary>
        Public Overridable Property ZeroIncomeReasons() As DbSet(Of ZeroIncomeReason)
            Get
                Return _ZeroIncomeReasons
            End Get
            Set(value As DbSet(Of ZeroIncomeReason))
                _ZeroIncomeReasons = value
            End Set
        End Property
        Private _ZeroIncomeReasons As DbSet(Of ZeroIncomeReason)

        ''' <summary>
        ''' A tracked PregnancyBirthResult edited but not saved is returned with its edits by later
        ''' queries, even though the SQL filtered on database values. A Where on a changed column
        ''' can therefore return an object whose current value no longer matches the filter.
        ''' </summary>
        Public Overridable Property PregnancyBirthResults() As DbSet(Of PregnancyBirthResult)
            Get
                Return _PregnancyBirthResults
            End Get
            Set(value As DbSet(Of PregnancyBirthResult))
                _PregnancyBirthResults = value
            End Set
        End Property
        Private _PregnancyBirthResults As DbSet(Of PregnancyBirthResult)

        ''' <summary>
        ''' RiskAgeCategories, FoodAgeCategories, DietaryAgeCategories, FarmersMarketAgeCategories
        ''' and ChildCertificationAgeCategories are separate entity types with separate sets. A row
        ''' added to one is never visible through the others.
        ''' </summary>
        Public Overridable Property RiskAgeCategories() As DbSet(Of RiskAgeCategory)
            Get
                Return _RiskAgeCategories
            End Get
            Set(value As DbSet(Of RiskAgeCategory))
                _RiskAgeCategories = value
            End Set
        End Property
        Private _RiskAgeCategories As DbSet(Of RiskAgeCategory)

        ''' <summary>
        ''' Contains on FoodAgeCategories.Local uses the entity type's Equals, which compares
        ''' references unless that type overrides it. A new object with the same key values as a
        ''' tracked one may not be found there; Find by key locates the tracked object.
        ''' </summary>
        Public Overridable Property FoodAgeCategories() As DbSet(Of FoodAgeCategory)
            Get
                Return _FoodAgeCategories
            End Get
            Set(value As DbSet(Of FoodAgeCategory))
                _FoodAgeCategories = value
            End Set
        End Property
        Private _FoodAgeCategories As DbSet(Of FoodAgeCategory)

        ''' <summary>
        ''' Constructing a mapped entity type with New inside a Select over HealthConditionTypes
        ''' throws NotSupportedException, because EF6 does not allow projecting into entity types.
        ''' </summary>
        Public Overridable Property HealthConditionTypes() As DbSet(Of HealthConditionType)
            Get
                Return _HealthConditionTypes
            End Get
            Set(value As DbSet(Of HealthConditionType))
                _HealthConditionTypes = value
            End Set
        End Property
        Private _HealthConditionTypes As DbSet(Of HealthConditionType)

        ''' <summary>
        ''' Union or Concat of two AssessmentTypes queries runs as one SQL statement. Union removes
        ''' duplicate rows and Concat keeps them, so if two filters both match the same 3 rows,
        ''' Union gives 3 rows and Concat gives 6.
        ''' </summary>
        Public Overridable Property AssessmentTypes() As DbSet(Of AssessmentType)
            Get
                Return _AssessmentTypes
            End Get
            Set(value As DbSet(Of AssessmentType))
                _AssessmentTypes = value
            End Set
        End Property
        Private _AssessmentTypes As DbSet(Of AssessmentType)

        ''' <summary>
        ''' ToDictionary on WICCategories runs the query and builds the dictionary in memory. A key
        ''' selector that yields the same key for two rows makes it throw ArgumentException, so the
        ''' key must be unique across rows.
        ''' </summary>
        Public Overridable Property WICCategories() As DbSet(Of WICCategory)
            Get
                Return _WICCategories
            End Get
            Set(value As DbSet(Of WICCategory))
                _WICCategories = value
            End Set
        End Property
        Private _WICCategories As DbSet(Of WICCategory)

        ''' <summary>
        ''' Decimal or date comparisons in a Where over AnemiaCutOffs are evaluated by the database
        ''' at its column precision. The result can differ from the same comparison made in VB on
        ''' loaded values.
        ''' </summary>
        Public Overridable Property AnemiaCutOffs() As DbSet(Of AnemiaCutOff)
            Get
                Return _AnemiaCutOffs
            End Get
            Set(value As DbSet(Of AnemiaCutOff))
                _AnemiaCutOffs = value
            End Set
        End Property
        Private _AnemiaCutOffs As DbSet(Of AnemiaCutOff)

        ''' <summary>
        ''' Any with no predicate on HealthConditions tells whether the table has at least one row.
        ''' On an empty table it returns False, whereas First throws.
        ''' </summary>
        Public Overridable Property HealthConditions() As DbSet(Of HealthCondition)
            Get
                Return _HealthConditions
            End Get
            Set(value As DbSet(Of HealthCondition))
                _HealthConditions = value
            End Set
        End Property
        Private _HealthConditions As DbSet(Of HealthCondition)

        ''' <summary>
        ''' Rows deleted by raw SQL through Database.ExecuteSqlCommand bypass RiskTypes and the
        ''' tracker, so tracked RiskType objects stay here after their rows are gone. A later
        ''' SaveChanges that updates one of them affects 0 rows and throws
        ''' DbUpdateConcurrencyException.
        ''' </summary>
        Public Overridable Property RiskTypes() As DbSet(Of RiskType)
            Get
                Return _RiskTypes
            End Get
            Set(value As DbSet(Of RiskType))
                _RiskTypes = value
            End Set
        End Property
        Private _RiskTypes As DbSet(Of RiskType)

        ''' <summary>
        ''' Add returns the entity passed in, so Add(New NutritionalEducationRefusedReason With
        ''' {...}) can be used inline. Passing Nothing throws ArgumentNullException.
        ''' </summary>
        Public Overridable Property NutritionalEducationRefusedReasons() As DbSet(Of NutritionalEducationRefusedReason)
            Get
                Return _NutritionalEducationRefusedReasons
            End Get
            Set(value As DbSet(Of NutritionalEducationRefusedReason))
                _NutritionalEducationRefusedReasons = value
            End Set
        End Property
        Private _NutritionalEducationRefusedReasons As DbSet(Of NutritionalEducationRefusedReason)

        ''' <summary>
        ''' An object created with New is not tracked until it is passed to Add or Attach on
        ''' CertificationReinstatementReasons. Property values set before then are not recorded as
        ''' changes, and SaveChanges ignores the object.
        ''' </summary>
        Public Overridable Property CertificationReinstatementReasons() As DbSet(Of CertificationReinstatementReason)
            Get
                Return _CertificationReinstatementReasons
            End Get
            Set(value As DbSet(Of CertificationReinstatementReason))
                _CertificationReinstatementReasons = value
            End Set
        End Property
        Private _CertificationReinstatementReasons As DbSet(Of CertificationReinstatementReason)

        ''' <summary>
        ''' Create on CertificationTerminationReasons makes a new instance of the entity type, a
        ''' change-tracking proxy when the model allows one, but does not add it. Add is still
        ''' needed before SaveChanges writes it.
        ''' </summary>
        Public Overridable Property CertificationTerminationReasons() As DbSet(Of CertificationTerminationReason)
            Get
                Return _CertificationTerminationReasons
            End Get
            Set(value As DbSet(Of CertificationTerminationReason))
                _CertificationTerminationReasons = value
            End Set
        End Property
        Private _CertificationTerminationReasons As DbSet(Of CertificationTerminationReason)

        ''' <summary>
        ''' Rows read through SystemAlerts stay tracked, so updates made by another instance or
        ''' process are not seen here until those rows are reloaded or the instance is replaced.
        ''' </summary>
        Public Overridable Property SystemAlerts() As DbSet(Of SystemAlert)
            Get
                Return _SystemAlerts
            End Get
            Set(value As DbSet(Of SystemAlert))
                _SystemAlerts = value
            End Set
        End Property
        Private _SystemAlerts As DbSet(Of SystemAlert)

        ''' <summary>
        ''' A VB variable compared against an AlertTemplates column in a Where becomes a SQL
        ''' parameter, so its value is passed as data and not spliced into the SQL text.
        ''' </summary>
        Public Overridable Property AlertTemplates() As DbSet(Of AlertTemplate)
            Get
                Return _AlertTemplates
            End Get
            Set(value As DbSet(Of AlertTemplate))
                _AlertTemplates = value
            End Set
        End Property
        Private _AlertTemplates As DbSet(Of AlertTemplate)

        ''' <summary>
        ''' A query over RiskFactorAssignmentTypes belongs to this instance. If a method returns the
        ''' IQueryable and the caller enumerates it after the instance is disposed, enumeration
        ''' throws InvalidOperationException; calling ToList before disposal avoids this.
        ''' </summary>
        Public Overridable Property RiskFactorAssignmentTypes() As DbSet(Of RiskFactorAssignmentType)
            Get
                Return _RiskFactorAssignmentTypes
            End Get
            Set(value As DbSet(Of RiskFactorAssignmentType))
                _RiskFactorAssignmentTypes = value
            End Set
        End Property
        Private _RiskFactorAssignmentTypes As DbSet(Of RiskFactorAssignmentType)

        ''' <summary>
        ''' Several Where calls chained on MedicalReasons are combined with AND in one SQL
        ''' statement. An OR needs both conditions inside one lambda.
        ''' </summary>
        Public Overridable Property MedicalReasons() As DbSet(Of MedicalReason)
            Get
                Return _MedicalReasons
            End Get
            Set(value As DbSet(Of MedicalReason))
                _MedicalReasons = value
            End Set
        End Property
        Private _MedicalReasons As DbSet(Of MedicalReason)

        ''' <summary>
        ''' A successful SaveChanges changes the states of LengthWeightReferralSources rows: Added
        ''' and Modified become Unchanged, and Deleted rows are detached.
        ''' </summary>
        Public Overridable Property LengthWeightReferralSources() As DbSet(Of LengthWeightReferralSource)
            Get
                Return _LengthWeightReferralSources
            End Get
            Set(value As DbSet(Of LengthWeightReferralSource))
                _LengthWeightReferralSources = value
            End Set
        End Property
        Private _LengthWeightReferralSources As DbSet(Of LengthWeightReferralSource)

        ''' <summary>
        ''' Two instances of this context each hold their own FIVoidReasons set. Rows loaded in one
        ''' are different objects from rows loaded in the other, and an Add in one is not seen by
        ''' the other until it is saved and queried again.
        ''' </summary>
        Public Overridable Property FIVoidReasons() As DbSet(Of FIVoidReason)
            Get
                Return _FIVoidReasons
            End Get
            Set(value As DbSet(Of FIVoidReason))
                _FIVoidReasons = value
            End Set
        End Property
        Private _FIVoidReasons As DbSet(Of FIVoidReason)

        ''' <summary>
        ''' No single call on FoodDistributionRules undoes unsaved Adds, edits and Removes. They
        ''' stay pending until SaveChanges, detaching, Reload or disposal of the instance.
        ''' </summary>
        Public Overridable Property FoodDistributionRules() As DbSet(Of FoodDistributionRule)
            Get
                Return _FoodDistributionRules
            End Get
            Set(value As DbSet(Of FoodDistributionRule))
                _FoodDistributionRules = value
            End Set
        End Property
        Private _FoodDistributionRules As DbSet(Of FoodDistributionRule)

        ''' <summary>
        ''' Arithmetic inside a Where over MaximumQuantityPerFIs is done by the database. Overflow
        ''' there follows the database's rules and surfaces when the query runs, not as a VB
        ''' OverflowException.
        ''' </summary>
        Public Overridable Property MaximumQuantityPerFIs() As DbSet(Of MaximumQuantityPerFI)
            Get
                Return _MaximumQuantityPerFIs
            End Get
            Set(value As DbSet(Of MaximumQuantityPerFI))
                _MaximumQuantityPerFIs = value
            End Set
        End Property
        Private _MaximumQuantityPerFIs As DbSet(Of MaximumQuantityPerFI)

        ''' <summary>
        ''' As everywhere in this class, the property and its field differ only by the leading
        ''' underscore. VB treats _NavModules and NavModules as separate identifiers, so the getter
        ''' returns the field rather than calling itself.
        ''' </summary>
        Public Overridable Property NavModules() As DbSet(Of NavModule)
            Get
                Return _NavModules
            End Get
            Set(value As DbSet(Of NavModule))
                _NavModules = value
            End Set
        End Property
        ''' <summary>
        ''' VB identifiers are not case sensitive, so dbSet names the same DbSet type used
        ''' everywhere else in this class.
        ''' </summary>
        Private _NavModules As dbSet(Of NavModule)

        ''' <summary>
        ''' CommunicationPreferences and OutreachIndividualCommunicationPreferences are distinct
        ''' entity types with distinct sets. A row saved through one never appears in queries on the
        ''' other.
        ''' </summary>
        Public Overridable Property CommunicationPreferences() As DbSet(Of CommunicationPreference)
            Get
                Return _CommunicationPreferences
            End Get
            Set(value As DbSet(Of CommunicationPreference))
                _CommunicationPreferences = value
            End Set
        End Property
        Private _CommunicationPreferences As DbSet(Of CommunicationPreference)

        ''' <summary>
        ''' SystemDefinedVendorAuthorizationSteps and UserDefinedVendorAuthorizationSteps are
        ''' different entity types. Listing both together takes two queries, or projections into one
        ''' common non-entity type joined with Concat.
        ''' </summary>
        Public Overridable Property SystemDefinedVendorAuthorizationSteps() As DbSet(Of SystemDefinedVendorAuthorizationStep)
            Get
                Return _SystemDefinedVendorAuthorizationSteps
            End Get
            Set(value As DbSet(Of SystemDefinedVendorAuthorizationStep))
                _SystemDefinedVendorAuthorizationSteps = value
            End Set
        End Property
        Private _SystemDefinedVendorAuthorizationSteps As DbSet(Of SystemDefinedVendorAuthorizationStep)

        ''' <summary>
        ''' The property has the same name as its entity type, as with FICreationStatus. In
        ''' expressions inside this class the unqualified name means the property.
        ''' </summary>
        Public Overridable Property VendorAuthorizationStatus() As DbSet(Of VendorAuthorizationStatus)
            Get
                Return _VendorAuthorizationStatus
            End Get
            Set(value As DbSet(Of VendorAuthorizationStatus))
                _VendorAuthorizationStatus = value
            End Set
        End Property
        Private _VendorAuthorizationStatus As DbSet(Of VendorAuthorizationStatus)

        ''' <summary>
        ''' Count(predicate) on VendorStoreTypes counts in SQL and returns an Integer. LongCount is
        ''' needed only if more than Integer.MaxValue, 2147483647, rows can match.
        ''' </summary>
        Public Overridable Property VendorStoreTypes() As DbSet(Of VendorStoreType)
            Get
                Return _VendorStoreTypes
            End Get
            Set(value As DbSet(Of VendorStoreType))
                _VendorStoreTypes = value
            End Set
        End Property
        Private _VendorStoreTypes As DbSet(Of VendorStoreType)

        Public Overridable Property UserDefinedVendorAuthorizationSteps() As DbSet(Of UserDefinedVendorAuthorizationStep)
            Get
                Return _UserDefinedVendorAuthorizationSteps
            End Get
            Set(value As DbSet(Of UserDefinedVendorAuthorizationStep))
                _UserDefinedVendorAuthorizationSteps = value
            End Set
        End Property
        Private _UserDefinedVendorAuthorizationSteps As DbSet(Of UserDefinedVendorAuthorizationStep)

        ''' <summary>
        ''' Ordering CheckPositions by a column in which several rows share a value returns those
        ''' ties in an order the database chooses. Adding ThenBy on a unique column makes the order
        ''' repeatable.
        ''' </summary>
        Public Overridable Property CheckPositions() As DbSet(Of CheckPosition)
            Get
                Return _CheckPositions
            End Get
            Set(value As DbSet(Of CheckPosition))
                _CheckPositions = value
            End Set
        End Property
        Private _CheckPositions As DbSet(Of CheckPosition)

        ''' <summary>
        ''' Any large text or binary columns in CheckTemplates are read in full by every query that
        ''' returns whole entities. Selecting only the needed columns avoids reading them.
        ''' </summary>
        Public Overridable Property CheckTemplates() As DbSet(Of CheckTemplate)
            Get
                Return _CheckTemplates
            End Get
            Set(value As DbSet(Of CheckTemplate))
                _CheckTemplates = value
            End Set
        End Property
        Private _CheckTemplates As DbSet(Of CheckTemplate)

        ''' <summary>
        ''' Once an IdentityDocumentType is loaded, repeated Find calls for its key return it from
        ''' the tracker without another query.
        ''' </summary>
        Public Overridable Property IdentityDocumentTypes() As DbSet(Of IdentityDocumentType)
            Get
                Return _IdentityDocumentTypes
            End Get
            Set(value As DbSet(Of IdentityDocumentType))
                _IdentityDocumentTypes = value
            End Set
        End Property
        Private _IdentityDocumentTypes As DbSet(Of IdentityDocumentType)

        ''' <summary>
        ''' Find on BreastFeedingStoppedAges with a key that exists nowhere queries the database
        ''' each time, because a miss is not remembered. Each repeated lookup of a missing key costs
        ''' one query.
        ''' </summary>
        Public Overridable Property BreastFeedingStoppedAges() As DbSet(Of BreastFeedingStoppedAge)
            Get
                Return _BreastFeedingStoppedAges
            End Get
            Set(value As DbSet(Of BreastFeedingStoppedAge))
                _BreastFeedingStoppedAges = value
            End Set
        End Property
        Private _BreastFeedingStoppedAges As DbSet(Of BreastFeedingStoppedAge)

        ''' <summary>
        ''' Each Add in a loop over many new ApplicationStatus objects runs change detection across
        ''' every tracked row. AddRange, or turning AutoDetectChangesEnabled off around the loop,
        ''' avoids the repeated scans.
        ''' </summary>
        Public Overridable Property ApplicationStatuses() As DbSet(Of ApplicationStatus)
            Get
                Return _ApplicationStatuses
            End Get
            Set(value As DbSet(Of ApplicationStatus))
                _ApplicationStatuses = value
            End Set
        End Property
        Private _ApplicationStatuses As DbSet(Of ApplicationStatus)

        ''' <summary>
        ''' With Configuration.AutoDetectChangesEnabled turned off on this instance, SaveChanges
        ''' does not notice edits to tracked AppointmentAllTemplateApplyOption objects unless
        ''' ChangeTracker.DetectChanges is called first.
        ''' </summary>
        Public Overridable Property AppointmentAllTemplateApplyOptions() As DbSet(Of AppointmentAllTemplateApplyOption)
            Get
                Return _AppointmentAllTemplateApplyOptions
            End Get
            Set(value As DbSet(Of AppointmentAllTemplateApplyOption))
                _AppointmentAllTemplateApplyOptions = value
            End Set
        End Property
        Private _AppointmentAllTemplateApplyOptions As DbSet(Of AppointmentAllTemplateApplyOption)

        ''' <summary>
        ''' Database.Log on this instance receives the SQL for every query made through
        ''' AppointmentTemplateDurationTypes and the other sets. It shows how a LINQ expression was
        ''' translated.
        ''' </summary>
        Public Overridable Property AppointmentTemplateDurationTypes() As DbSet(Of AppointmentTemplateDurationType)
            Get
                Return _AppointmentTemplateDurationTypes
            End Get
            Set(value As DbSet(Of AppointmentTemplateDurationType))
                _AppointmentTemplateDurationTypes = value
            End Set
        End Property
        Private _AppointmentTemplateDurationTypes As DbSet(Of AppointmentTemplateDurationType)

        ''' <summary>
        ''' Date arithmetic in a Where over SupplementGivenAges needs DbFunctions methods such as
        ''' DbFunctions.AddDays. DateTime.AddDays has no translation and throws
        ''' NotSupportedException.
        ''' </summary>
        Public Overridable Property SupplementGivenAges() As DbSet(Of SupplementGivenAge)
            Get
                Return _SupplementGivenAges
            End Get
            Set(value As DbSet(Of SupplementGivenAge))
                _SupplementGivenAges = value
            End Set
        End Property
        Private _SupplementGivenAges As DbSet(Of SupplementGivenAge)

        ''' <summary>
        ''' IncomeFrequencies and TotalIncomeFrequencies are separate entity types and sets. Nothing
        ''' in this class relates a row of one to a row of the other.
        ''' </summary>
        Public Overridable Property IncomeFrequencies() As DbSet(Of IncomeFrequency)
            Get
                Return _IncomeFrequencies
            End Get
            Set(value As DbSet(Of IncomeFrequency))
                _IncomeFrequencies = value
            End Set
        End Property
        Private _IncomeFrequencies As DbSet(Of IncomeFrequency)

        ''' <summary>
        ''' Inside a query lambda over TotalIncomeFrequencies, members of a captured VB variable are
        ''' evaluated once on the client and sent as parameters. Members of the lambda's own
        ''' parameter become SQL columns.
        ''' </summary>
        Public Overridable Property TotalIncomeFrequencies() As DbSet(Of TotalIncomeFrequency)
            Get
                Return _TotalIncomeFrequencies
            End Get
            Set(value As DbSet(Of TotalIncomeFrequency))
                _TotalIncomeFrequencies = value
            End Set
        End Property
        Private _TotalIncomeFrequencies As DbSet(Of TotalIncomeFrequency)

        ''' <summary>
        ''' After OrderBy, Skip(10).Take(10) on PriceSurveyStatuses returns rows 11 to 20 of that
        ''' order. A Skip past the row count returns an empty list rather than an error.
        ''' </summary>
        Public Overridable Property PriceSurveyStatuses() As DbSet(Of PriceSurveyStatus)
            Get
                Return _PriceSurveyStatuses
            End Get
            Set(value As DbSet(Of PriceSurveyStatus))
                _PriceSurveyStatuses = value
            End Set
        End Property
        Private _PriceSurveyStatuses As DbSet(Of PriceSurveyStatus)

        Public Overridable Property FIReconciliationExceptions() As DbSet(Of FIReconciliationException)
            Get
                Return _FIReconciliationExceptions
            End Get
            Set(value As DbSet(Of FIReconciliationException))
                _FIReconciliationExceptions = value
            End Set
        End Property
        Private _FIReconciliationExceptions As DbSet(Of FIReconciliationException)

        ''' <summary>
        ''' FIRejectedReasons and FMRejectedReasons differ only in their second letter. Picking the
        ''' wrong one still compiles and silently queries the other table.
        ''' </summary>
        Public Overridable Property FIRejectedReasons() As DbSet(Of FIRejectedReason)
            Get
                Return _FIRejectedReasons
            End Get
            Set(value As DbSet(Of FIRejectedReason))
                _FIRejectedReasons = value
            End Set
        End Property
        Private _FIRejectedReasons As DbSet(Of FIRejectedReason)

        Public Overridable Property FMRejectedReasons() As DbSet(Of FMRejectedReason)
            Get
                Return _FMRejectedReasons
            End Get
            Set(value As DbSet(Of FMRejectedReason))
                _FMRejectedReasons = value
            End Set
        End Property
        Private _FMRejectedReasons As DbSet(Of FMRejectedReason)

        Public Overridable Property FIOverridePaymentReasons() As DbSet(Of FIOverridePaymentReason)
            Get
                Return _FIOverridePaymentReasons
            End Get
            Set(value As DbSet(Of FIOverridePaymentReason))
                _FIOverridePaymentReasons = value
            End Set
        End Property
        Private _FIOverridePaymentReasons As DbSet(Of FIOverridePaymentReason)

        ''' <summary>
        ''' HearAboutWICReferralSources, LengthWeightReferralSources and BioChemicalReferralSources
        ''' are three separate entity types. A row added to one is not visible through the other
        ''' two.
        ''' </summary>
        Public Overridable Property HearAboutWICReferralSources() As DbSet(Of HearAboutWICReferralSource)
            Get
                Return _HearAboutWICReferralSources
            End Get
            Set(value As DbSet(Of HearAboutWICReferralSource))
                _HearAboutWICReferralSources = value
            End Set
        End Property
        Private _HearAboutWICReferralSources As DbSet(Of HearAboutWICReferralSource)

        ''' <summary>
        ''' The property pluralizes its first word while the type SourceOfDrinkingWater does not, as
        ''' with PreferredMethodsOfContact. Neither property name can be formed by appending s to
        ''' its type name.
        ''' </summary>
        Public Overridable Property SourcesOfDrinkingWater() As DbSet(Of SourceOfDrinkingWater)
            Get
                Return _SourcesOfDrinkingWater
            End Get
            Set(value As DbSet(Of SourceOfDrinkingWater))
                _SourcesOfDrinkingWater = value
            End Set
        End Property
        Private _SourcesOfDrinkingWater As DbSet(Of SourceOfDrinkingWater)

        ''' <summary>
        ''' Related rows added to BatchGroups, BatchProcesses, BatchProcessSteps and
        ''' BatchProcessErrors in one instance are committed together by a single SaveChanges, or
        ''' not at all.
        ''' </summary>
        Public Overridable Property BatchGroups() As DbSet(Of BatchGroup)
            Get
                Return _BatchGroups
            End Get
            Set(value As DbSet(Of BatchGroup))
                _BatchGroups = value
            End Set
        End Property
        Private _BatchGroups As DbSet(Of BatchGroup)

        Public Overridable Property BatchProcesses() As DbSet(Of BatchProcess)
            Get
                Return _BatchProcesses
            End Get
            Set(value As DbSet(Of BatchProcess))
                _BatchProcesses = value
            End Set
        End Property
        Private _BatchProcesses As DbSet(Of BatchProcess)

        ''' <summary>
        ''' Rows inserted into BatchProcessErrors by another context or process show up in the next
        ''' query here, since each query reads the database. Only the values of rows already tracked
        ''' are not refreshed.
        ''' </summary>
        Public Overridable Property BatchProcessErrors() As DbSet(Of BatchProcessError)
            Get
                Return _BatchProcessErrors
            End Get
            Set(value As DbSet(Of BatchProcessError))
                _BatchProcessErrors = value
            End Set
        End Property
        Private _BatchProcessErrors As DbSet(Of BatchProcessError)

        Public Overridable Property BatchProcessSteps() As DbSet(Of BatchProcessStep)
            Get
                Return _BatchProcessSteps
            End Get
            Set(value As DbSet(Of BatchProcessStep))
                _BatchProcessSteps = value
            End Set
        End Property
        Private _BatchProcessSteps As DbSet(Of BatchProcessStep)

        Public Overridable Property SystemProcesses() As DbSet(Of SystemProcess)
            Get
                Return _SystemProcesses
            End Get
            Set(value As DbSet(Of SystemProcess))
                _SystemProcesses = value
            End Set
        End Property
        Private _SystemProcesses As DbSet(Of SystemProcess)

        ''' <summary>
        ''' WICTaskPriorityLevels and PriorityLevels use different entity types,
        ''' WICTaskPriorityLevel and PriorityLevel. Passing an object of one type to the other set's
        ''' Add is a compile error.
        ''' </summary>
        Public Overridable Property WICTaskPriorityLevels() As DbSet(Of WICTaskPriorityLevel)
            Get
                Return _WICTaskPriorityLevels
            End Get
            Set(value As DbSet(Of WICTaskPriorityLevel))
                _WICTaskPriorityLevels = value
            End Set
        End Property
        Private _WICTaskPriorityLevels As DbSet(Of WICTaskPriorityLevel)

        ''' <summary>
        ''' NutritionEducationClassModes.Local raises CollectionChanged when rows are added, removed
        ''' or loaded, so a list bound to it updates without a new query.
        ''' </summary>
        Public Overridable Property NutritionEducationClassModes() As DbSet(Of NutritionEducationClassMode)
            Get
                Return _NutritionEducationClassModes
            End Get
            Set(value As DbSet(Of NutritionEducationClassMode))
                _NutritionEducationClassModes = value

            End Set
        End Property
        Private _NutritionEducationClassModes As DbSet(Of NutritionEducationClassMode)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property OnlineApplicantStatus() As DbSet(Of OnlineApplicantStatus)
            Get
                Return _OnlineApplicantStatus
            End Get
            Set(value As DbSet(Of OnlineApplicantStatus))
                _OnlineApplicantStatus = value
            End Set
        End Property
        Private _OnlineApplicantStatus As DbSet(Of OnlineApplicantStatus)

        ''' <summary>
        ''' Each SaveChanges commits on its own. If a second call fails, TemplateType changes
        ''' written by the first call stay saved unless both calls run inside
        ''' Database.BeginTransaction on this instance.
        ''' </summary>
        Public Overridable Property TemplateTypes() As DbSet(Of TemplateType)
            Get
                Return _TemplateTypes
            End Get
            Set(value As DbSet(Of TemplateType))
                _TemplateTypes = value
            End Set
        End Property
        Private _TemplateTypes As DbSet(Of TemplateType)
        ''' <summary>
        ''' A VB If(condition, a, b) inside a Select over WICTaskStatuses is translated to a SQL
        ''' CASE expression.
        ''' </summary>
        Public Overridable Property WICTaskStatuses() As DbSet(Of WICTaskStatus)
            Get
                Return _WICTaskStatuses
            End Get
            Set(value As DbSet(Of WICTaskStatus))
                _WICTaskStatuses = value
            End Set
        End Property
        Private _WICTaskStatuses As DbSet(Of WICTaskStatus)

        Public Overridable Property InventorySurveyAssessments() As DbSet(Of InventorySurveyAssessment)
            Get
                Return _InventorySurveyAssessments
            End Get
            Set(value As DbSet(Of InventorySurveyAssessment))
                _InventorySurveyAssessments = value
            End Set
        End Property
        Private _InventorySurveyAssessments As DbSet(Of InventorySurveyAssessment)

        ''' <summary>
        ''' Joining InventorySurveyStatuses with another set of this instance runs as one SQL join.
        ''' Joining with a set from a different context instance throws NotSupportedException when
        ''' the query runs.
        ''' </summary>
        Public Overridable Property InventorySurveyStatuses() As DbSet(Of InventorySurveyStatus)
            Get
                Return _InventorySurveyStatuses
            End Get
            Set(value As DbSet(Of InventorySurveyStatus))
                _InventorySurveyStatuses = value
            End Set
        End Property
        Private _InventorySurveyStatuses As DbSet(Of InventorySurveyStatus)

        Public Overridable Property PeerGroupAssignmentManualOverrideReasons() As DbSet(Of PeerGroupAssignmentManualOverrideReason)
            Get
                Return _PeerGroupAssignmentManualOverrideReasons
            End Get
            Set(value As DbSet(Of PeerGroupAssignmentManualOverrideReason))
                _PeerGroupAssignmentManualOverrideReasons = value
            End Set
        End Property
        Private _PeerGroupAssignmentManualOverrideReasons As DbSet(Of PeerGroupAssignmentManualOverrideReason)

        Public Overridable Property FarmersMarketAgeCategories() As DbSet(Of FarmersMarketAgeCategory)
            Get
                Return _FarmersMarketAgeCategories
            End Get
            Set(value As DbSet(Of FarmersMarketAgeCategory))
                _FarmersMarketAgeCategories = value
            End Set
        End Property
        Private _FarmersMarketAgeCategories As DbSet(Of FarmersMarketAgeCategory)

        Public Overridable Property VendorOwnershipTypes() As DbSet(Of VendorOwnershipType)
            Get
                Return _VendorOwnershipTypes
            End Get
            Set(value As DbSet(Of VendorOwnershipType))
                _VendorOwnershipTypes = value
            End Set
        End Property
        Private _VendorOwnershipTypes As DbSet(Of VendorOwnershipType)

        ''' <summary>
        ''' MonitoringVisitAssessments is plural, whereas the next two properties,
        ''' MonitoringVisitStatus and MonitoringVisitType, keep their type names. Only those two
        ''' clash with their types inside this class.
        ''' </summary>
        Public Overridable Property MonitoringVisitAssessments() As DbSet(Of MonitoringVisitAssessment)
            Get
                Return _MonitoringVisitAssessments
            End Get
            Set(value As DbSet(Of MonitoringVisitAssessment))
                _MonitoringVisitAssessments = value
            End Set
        End Property
        Private _MonitoringVisitAssessments As DbSet(Of MonitoringVisitAssessment)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property MonitoringVisitStatus() As DbSet(Of MonitoringVisitStatus)
            Get
                Return _MonitoringVisitStatus
            End Get
            Set(value As DbSet(Of MonitoringVisitStatus))
                _MonitoringVisitStatus = value
            End Set
        End Property
        Private _MonitoringVisitStatus As DbSet(Of MonitoringVisitStatus)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property MonitoringVisitType() As DbSet(Of MonitoringVisitType)
            Get
                Return _MonitoringVisitType
            End Get
            Set(value As DbSet(Of MonitoringVisitType))
                _MonitoringVisitType = value
            End Set
        End Property
        Private _MonitoringVisitType As DbSet(Of MonitoringVisitType)

        ''' <summary>
        ''' VendorCommunicationTemplateTypes and TemplateTypes share part of their names but have
        ''' separate entity types, so each set returns only rows of its own type.
        ''' </summary>
        Public Overridable Property VendorCommunicationTemplateTypes() As DbSet(Of VendorCommunicationTemplateType)
            Get
                Return _VendorCommunicationTemplateTypes
            End Get
            Set(value As DbSet(Of VendorCommunicationTemplateType))
                _VendorCommunicationTemplateTypes = value
            End Set
        End Property
        Private _VendorCommunicationTemplateTypes As DbSet(Of VendorCommunicationTemplateType)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property CustomerServiceIssueStatus() As DbSet(Of CustomerServiceIssueStatus)
            Get
                Return _CustomerServiceIssueStatus
            End Get
            Set(value As DbSet(Of CustomerServiceIssueStatus))
                _CustomerServiceIssueStatus = value
            End Set
        End Property
        Private _CustomerServiceIssueStatus As DbSet(Of CustomerServiceIssueStatus)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property CustomerServiceIssueType() As DbSet(Of CustomerServiceIssueType)
            Get
                Return _CustomerServiceIssueType
            End Get
            Set(value As DbSet(Of CustomerServiceIssueType))
                _CustomerServiceIssueType = value
            End Set
        End Property
        Private _CustomerServiceIssueType As DbSet(Of CustomerServiceIssueType)

        Public Overridable Property FoodBasketAnalysisOutcomes() As DbSet(Of FoodBasketAnalysisOutcome)
            Get
                Return _FoodBasketAnalysisOutcomes
            End Get
            Set(value As DbSet(Of FoodBasketAnalysisOutcome))
                _FoodBasketAnalysisOutcomes = value
            End Set
        End Property
        Private _FoodBasketAnalysisOutcomes As DbSet(Of FoodBasketAnalysisOutcome)

        Public Overridable Property PriceAnalysisExceptions() As DbSet(Of PriceAnalysisException)
            Get
                Return _PriceAnalysisExceptions
            End Get
            Set(value As DbSet(Of PriceAnalysisException))
                _PriceAnalysisExceptions = value
            End Set
        End Property
        Private _PriceAnalysisExceptions As DbSet(Of PriceAnalysisException)

        ''' <summary>
        ''' Rows added to NTEAlgorithms and NTEDataInputs in one instance are saved by one
        ''' SaveChanges. Where the model defines foreign keys between them, EF6 orders the inserts
        ''' so that referenced rows go in first.
        ''' </summary>
        Public Overridable Property NTEAlgorithms() As DbSet(Of NTEAlgorithm)
            Get
                Return _NTEAlgorithms
            End Get
            Set(value As DbSet(Of NTEAlgorithm))
                _NTEAlgorithms = value
            End Set
        End Property
        Private _NTEAlgorithms As DbSet(Of NTEAlgorithm)

        Public Overridable Property NTEDataInputs() As DbSet(Of NTEDataInput)
            Get
                Return _NTEDataInputs
            End Get
            Set(value As DbSet(Of NTEDataInput))
                _NTEDataInputs = value
            End Set
        End Property
        Private _NTEDataInputs As DbSet(Of NTEDataInput)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property InvestigationStatus() As DbSet(Of InvestigationStatus)
            Get
                Return _InvestigationStatus
            End Get
            Set(value As DbSet(Of InvestigationStatus))
                _InvestigationStatus = value
            End Set
        End Property
        Private _InvestigationStatus As DbSet(Of InvestigationStatus)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property InvestigationAssessment() As DbSet(Of InvestigationAssessment)
            Get
                Return _InvestigationAssessment
            End Get
            Set(value As DbSet(Of InvestigationAssessment))
                _InvestigationAssessment = value
            End Set
        End Property
        Private _InvestigationAssessment As DbSet(Of InvestigationAssessment)

        Public Overridable Property NewApplicantPriceAcceptanceMethods() As DbSet(Of NewApplicantPriceAcceptanceMethod)
            Get
                Return _NewApplicantPriceAcceptanceMethods
            End Get
            Set(value As DbSet(Of NewApplicantPriceAcceptanceMethod))
                _NewApplicantPriceAcceptanceMethods = value
            End Set
        End Property
        Private _NewApplicantPriceAcceptanceMethods As DbSet(Of NewApplicantPriceAcceptanceMethod)

        ''' <summary>
        ''' GroupBy over ExpenseRevenueCategories followed by a Select of Key and Count runs as a
        ''' SQL GROUP BY. Calling ToList before GroupBy groups the loaded rows in memory instead.
        ''' </summary>
        Public Overridable Property ExpenseRevenueCategories() As DbSet(Of ExpenseRevenueCategory)
            Get
                Return _ExpenseRevenueCategories
            End Get
            Set(value As DbSet(Of ExpenseRevenueCategory))
                _ExpenseRevenueCategories = value
            End Set
        End Property
        Private _ExpenseRevenueCategories As DbSet(Of ExpenseRevenueCategory)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property GrantStatus() As DbSet(Of GrantStatus)
            Get
                Return _GrantStatus
            End Get
            Set(value As DbSet(Of GrantStatus))
                _GrantStatus = value
            End Set
        End Property
        Private _GrantStatus As DbSet(Of GrantStatus)

        ''' <summary>
        ''' GrantTypes is plural, unlike GrantStatus above, so the bare name GrantType inside this
        ''' class still means the entity type.
        ''' </summary>
        Public Overridable Property GrantTypes() As DbSet(Of GrantType)
            Get
                Return _GrantTypes
            End Get
            Set(value As DbSet(Of GrantType))
                _GrantTypes = value
            End Set
        End Property
        Private _GrantTypes As DbSet(Of GrantType)

        Public Overridable Property EncumbranceMethods() As DbSet(Of EncumbranceMethod)
            Get
                Return _EncumbranceMethods
            End Get
            Set(value As DbSet(Of EncumbranceMethod))
                _EncumbranceMethods = value
            End Set
        End Property
        Private _EncumbranceMethods As DbSet(Of EncumbranceMethod)
        Public Overridable Property AccountingPreTransactionCategories() As DbSet(Of AccountingPreTransactionCategory)
            Get
                Return _AccountingPreTransactionCategories
            End Get
            Set(value As DbSet(Of AccountingPreTransactionCategory))
                _AccountingPreTransactionCategories = value
            End Set
        End Property
        Private _AccountingPreTransactionCategories As DbSet(Of AccountingPreTransactionCategory)

        Public Overridable Property MultipleDisqualificationsImplementations() As DbSet(Of MultipleDisqualificationsImplementation)
            Get
                Return _MultipleDisqualificationsImplementations
            End Get
            Set(value As DbSet(Of MultipleDisqualificationsImplementation))
                _MultipleDisqualificationsImplementations = value
            End Set
        End Property
        Private _MultipleDisqualificationsImplementations As DbSet(Of MultipleDisqualificationsImplementation)

        ''' <summary>
        ''' DateTime.Now written inside a query lambda over ViolationReviewPeriodDefinitions is
        ''' translated to the database server's clock. Reading Now into a variable first uses the
        ''' client's clock.
        ''' </summary>
        Public Overridable Property ViolationReviewPeriodDefinitions() As DbSet(Of ViolationReviewPeriodDefinition)
            Get
                Return _ViolationReviewPeriodDefinitions
            End Get
            Set(value As DbSet(Of ViolationReviewPeriodDefinition))
                _ViolationReviewPeriodDefinitions = value
            End Set
        End Property
        Private _ViolationReviewPeriodDefinitions As DbSet(Of ViolationReviewPeriodDefinition)

        Public Overridable Property ComplianceBuyAssessments() As DbSet(Of ComplianceBuyAssessment)
            Get
                Return _ComplianceBuyAssessments
            End Get
            Set(value As DbSet(Of ComplianceBuyAssessment))
                _ComplianceBuyAssessments = value
            End Set
        End Property
        Private _ComplianceBuyAssessments As DbSet(Of ComplianceBuyAssessment)

        Public Overridable Property ComplianceBuyStatuses() As DbSet(Of ComplianceBuyStatus)
            Get
                Return _ComplianceBuyStatuses
            End Get
            Set(value As DbSet(Of ComplianceBuyStatus))
                _ComplianceBuyStatuses = value
            End Set
        End Property
        Private _ComplianceBuyStatuses As DbSet(Of ComplianceBuyStatus)

        Public Overridable Property LocationTypes() As DbSet(Of LocationType)
            Get
                Return _LocationTypes
            End Get
            Set(value As DbSet(Of LocationType))
                _LocationTypes = value
            End Set
        End Property
        Private _LocationTypes As DbSet(Of LocationType)

        Public Overridable Property AlgorithmDomains() As DbSet(Of AlgorithmDomain)
            Get
                Return _AlgorithmDomains
            End Get
            Set(value As DbSet(Of AlgorithmDomain))
                _AlgorithmDomains = value
            End Set
        End Property
        Private _AlgorithmDomains As DbSet(Of AlgorithmDomain)

        ''' <summary>
        ''' AlgorithmOperator is a plain identifier, so unlike [Operator] in Operators this type
        ''' argument needs no brackets.
        ''' </summary>
        Public Overridable Property AlgorithmOperators() As DbSet(Of AlgorithmOperator)
            Get
                Return _AlgorithmOperators
            End Get
            Set(value As DbSet(Of AlgorithmOperator))
                _AlgorithmOperators = value
            End Set
        End Property
        Private _AlgorithmOperators As DbSet(Of AlgorithmOperator)

        Public Overridable Property AlgorithmPlaceholders() As DbSet(Of AlgorithmPlaceholder)
            Get
                Return _AlgorithmPlaceholders
            End Get
            Set(value As DbSet(Of AlgorithmPlaceholder))
                _AlgorithmPlaceholders = value
            End Set
        End Property
        Private _AlgorithmPlaceholders As DbSet(Of AlgorithmPlaceholder)

        Public Overridable Property AlgorithmFunctions() As DbSet(Of AlgorithmFunction)
            Get
                Return _AlgorithmFunctions
            End Get
            Set(value As DbSet(Of AlgorithmFunction))
                _AlgorithmFunctions = value
            End Set
        End Property
        Private _AlgorithmFunctions As DbSet(Of AlgorithmFunction)

        Public Overridable Property VendorHighRiskReasons() As DbSet(Of VendorHighRiskReason)
            Get
                Return _VendorHighRiskReasons
            End Get
            Set(value As DbSet(Of VendorHighRiskReason))
                _VendorHighRiskReasons = value
            End Set
        End Property
        Private _VendorHighRiskReasons As DbSet(Of VendorHighRiskReason)

        Public Overridable Property PreferredMethodsOfContact() As DbSet(Of PreferredMethodOfContact)
            Get
                Return _PreferredMethodsOfContact
            End Get
            Set(value As DbSet(Of PreferredMethodOfContact))
                _PreferredMethodsOfContact = value
            End Set
        End Property
        Private _PreferredMethodsOfContact As DbSet(Of PreferredMethodOfContact)

        Public Overridable Property AppPermissionTypes() As DbSet(Of AppPermissionType)
            Get
                Return _AppPermissionTypes
            End Get
            Set(value As DbSet(Of AppPermissionType))
                _AppPermissionTypes = value
            End Set
        End Property
        Private _AppPermissionTypes As DbSet(Of AppPermissionType)

        Public Overridable Property ExternalFactorComparisonMetrics() As DbSet(Of ExternalFactorComparisonMetric)
            Get
                Return _ExternalFactorComparisonMetrics
            End Get
            Set(value As DbSet(Of ExternalFactorComparisonMetric))
                _ExternalFactorComparisonMetrics = value
            End Set
        End Property
        Private _ExternalFactorComparisonMetrics As DbSet(Of ExternalFactorComparisonMetric)

        Public Overridable Property ForecastComponentTypes() As DbSet(Of ForecastComponentType)
            Get
                Return _ForecastComponentTypes
            End Get
            Set(value As DbSet(Of ForecastComponentType))
                _ForecastComponentTypes = value
            End Set
        End Property
        Private _ForecastComponentTypes As DbSet(Of ForecastComponentType)

        Public Overridable Property ReportStatuses() As DbSet(Of ReportStatus)
            Get
                Return _ReportStatuses
            End Get
            Set(value As DbSet(Of ReportStatus))
                _ReportStatuses = value
            End Set
        End Property
        Private _ReportStatuses As DbSet(Of ReportStatus)

        Public Overridable Property HearingOutcomes() As DbSet(Of HearingOutcome)
            Get
                Return _HearingOutcomes
            End Get
            Set(value As DbSet(Of HearingOutcome))
                _HearingOutcomes = value
            End Set
        End Property
        Private _HearingOutcomes As DbSet(Of HearingOutcome)

        Public Overridable Property HearingReasons() As DbSet(Of HearingReason)
            Get
                Return _HearingReasons
            End Get
            Set(value As DbSet(Of HearingReason))
                _HearingReasons = value
            End Set
        End Property
        Private _HearingReasons As DbSet(Of HearingReason)

        Public Overridable Property HearingTypes() As DbSet(Of HearingType)
            Get
                Return _HearingTypes
            End Get
            Set(value As DbSet(Of HearingType))
                _HearingTypes = value
            End Set
        End Property
        Private _HearingTypes As DbSet(Of HearingType)

        ''' <summary>
        ''' VendorAppealStatuses is plural, whereas CaseAppealStatus further down keeps its type
        ''' name. Only CaseAppealStatus hides its type in expressions inside this class.
        ''' </summary>
        Public Overridable Property VendorAppealStatuses() As DbSet(Of VendorAppealStatus)
            Get
                Return _VendorAppealStatuses
            End Get
            Set(value As DbSet(Of VendorAppealStatus))
                _VendorAppealStatuses = value
            End Set
        End Property
        Private _VendorAppealStatuses As DbSet(Of VendorAppealStatus)

        Public Overridable Property VendorAppealOutcomes() As DbSet(Of VendorAppealOutcome)
            Get
                Return _VendorAppealOutcomes
            End Get
            Set(value As DbSet(Of VendorAppealOutcome))
                _VendorAppealOutcomes = value
            End Set
        End Property
        Private _VendorAppealOutcomes As DbSet(Of VendorAppealOutcome)

        Public Overridable Property InventoryAuditAssessments() As DbSet(Of InventoryAuditAssessment)
            Get
                Return _InventoryAuditAssessments
            End Get
            Set(value As DbSet(Of InventoryAuditAssessment))
                _InventoryAuditAssessments = value
            End Set
        End Property
        Private _InventoryAuditAssessments As DbSet(Of InventoryAuditAssessment)

        Public Overridable Property InventoryAuditStatuses() As DbSet(Of InventoryAuditStatus)
            Get
                Return _InventoryAuditStatuses
            End Get
            Set(value As DbSet(Of InventoryAuditStatus))
                _InventoryAuditStatuses = value
            End Set
        End Property
        Private _InventoryAuditStatuses As DbSet(Of InventoryAuditStatus)

        Public Overridable Property MonitoringVisitObservations() As DbSet(Of MonitoringVisitObservation)
            Get
                Return _MonitoringVisitObservations
            End Get
            Set(value As DbSet(Of MonitoringVisitObservation))
                _MonitoringVisitObservations = value
            End Set
        End Property
        Private _MonitoringVisitObservations As DbSet(Of MonitoringVisitObservation)
        ''' <summary>
        ''' ViolationTypes, SanctionTransactionTypes and SanctionType are three separate sets. Of
        ''' these, only SanctionType is named exactly after its type.
        ''' </summary>
        Public Overridable Property ViolationTypes() As DbSet(Of ViolationType)
            Get
                Return _ViolationTypes
            End Get
            Set(value As DbSet(Of ViolationType))
                _ViolationTypes = value
            End Set
        End Property
        Private _ViolationTypes As DbSet(Of ViolationType)

        Public Overridable Property AppointmentMadeTypes() As DbSet(Of AppointmentMadeType)
            Get
                Return _AppointmentMadeTypes
            End Get
            Set(value As DbSet(Of AppointmentMadeType))
                _AppointmentMadeTypes = value

            End Set
        End Property
        Private _AppointmentMadeTypes As DbSet(Of AppointmentMadeType)

        Public Overridable Property AppointmentStatuses() As DbSet(Of AppointmentStatus)
            Get
                Return _AppointmentStatuses
            End Get
            Set(value As DbSet(Of AppointmentStatus))
                _AppointmentStatuses = value

            End Set
        End Property
        Private _AppointmentStatuses As DbSet(Of AppointmentStatus)

        ''' <summary>
        ''' Each of the five PendingList properties starting here has its own entity type, so a row
        ''' added through one cannot be read through another.
        ''' </summary>
        Public Overridable Property PendingListStatuses() As DbSet(Of PendingListStatus)
            Get
                Return _PendingListStatuses
            End Get
            Set(value As DbSet(Of PendingListStatus))
                _PendingListStatuses = value
            End Set
        End Property
        Private _PendingListStatuses As DbSet(Of PendingListStatus)

        Public Overridable Property PendingListOverrideReasons() As DbSet(Of PendingListOverrideReason)
            Get
                Return _PendingListOverrideReasons
            End Get
            Set(value As DbSet(Of PendingListOverrideReason))
                _PendingListOverrideReasons = value
            End Set
        End Property
        Private _PendingListOverrideReasons As DbSet(Of PendingListOverrideReason)

        Public Overridable Property PendingListAddedReasons() As DbSet(Of PendingListAddedReason)
            Get
                Return _PendingListAddedReasons
            End Get
            Set(value As DbSet(Of PendingListAddedReason))
                _PendingListAddedReasons = value
            End Set
        End Property
        Private _PendingListAddedReasons As DbSet(Of PendingListAddedReason)

        Public Overridable Property PendingListRemovedReasons() As DbSet(Of PendingListRemovedReason)
            Get
                Return _PendingListRemovedReasons
            End Get
            Set(value As DbSet(Of PendingListRemovedReason))
                _PendingListRemovedReasons = value
            End Set
        End Property
        Private _PendingListRemovedReasons As DbSet(Of PendingListRemovedReason)

        Public Overridable Property PendingListClearReasons() As DbSet(Of PendingListClearReason)
            Get
                Return _PendingListClearReasons
            End Get
            Set(value As DbSet(Of PendingListClearReason))
                _PendingListClearReasons = value
            End Set
        End Property
        Private _PendingListClearReasons As DbSet(Of PendingListClearReason)

        Public Overridable Property AlternateFundingSources() As DbSet(Of AlternateFundingSource)
            Get
                Return _AlternateFundingSources
            End Get
            Set(value As DbSet(Of AlternateFundingSource))
                _AlternateFundingSources = value
            End Set
        End Property
        Private _AlternateFundingSources As DbSet(Of AlternateFundingSource)

        Public Overridable Property AppointmentCancelReasons() As DbSet(Of AppointmentCancelReason)
            Get
                Return _AppointmentCancelReasons
            End Get
            Set(value As DbSet(Of AppointmentCancelReason))
                _AppointmentCancelReasons = value
            End Set
        End Property
        Private _AppointmentCancelReasons As DbSet(Of AppointmentCancelReason)

        Public Overridable Property AppointmentRescheduleReasons() As DbSet(Of AppointmentRescheduleReason)
            Get
                Return _AppointmentRescheduleReasons
            End Get
            Set(value As DbSet(Of AppointmentRescheduleReason))
                _AppointmentRescheduleReasons = value
            End Set
        End Property
        Private _AppointmentRescheduleReasons As DbSet(Of AppointmentRescheduleReason)

        Public Overridable Property EventTypes() As DbSet(Of EventType)
            Get
                Return _EventTypes
            End Get
            Set(value As DbSet(Of EventType))
                _EventTypes = value
            End Set
        End Property
        Private _EventTypes As DbSet(Of EventType)

        Public Overridable Property StaffRoleCodes() As DbSet(Of StaffRoleCode)
            Get
                Return _StaffRoleCodes
            End Get
            Set(value As DbSet(Of StaffRoleCode))
                _StaffRoleCodes = value
            End Set
        End Property
        Private _StaffRoleCodes As DbSet(Of StaffRoleCode)

        Public Overridable Property TrainingEventTypes() As DbSet(Of TrainingEventType)
            Get
                Return _TrainingEventTypes
            End Get
            Set(value As DbSet(Of TrainingEventType))
                _TrainingEventTypes = value
            End Set
        End Property
        Private _TrainingEventTypes As DbSet(Of TrainingEventType)

        Public Overridable Property VendorRepresentativeTypes() As DbSet(Of VendorRepresentativeType)
            Get
                Return _VendorRepresentativeTypes
            End Get
            Set(value As DbSet(Of VendorRepresentativeType))
                _VendorRepresentativeTypes = value
            End Set
        End Property
        Private _VendorRepresentativeTypes As DbSet(Of VendorRepresentativeType)

        Public Overridable Property FundConversionTypes() As DbSet(Of FundConversionType)
            Get
                Return _FundConversionTypes
            End Get
            Set(value As DbSet(Of FundConversionType))
                _FundConversionTypes = value
            End Set
        End Property
        Private _FundConversionTypes As DbSet(Of FundConversionType)

        Public Overridable Property MedicaidVerificationResponses() As DbSet(Of MedicaidVerificationResponse)
            Get
                Return _MedicaidVerificationResponses
            End Get
            Set(value As DbSet(Of MedicaidVerificationResponse))
                _MedicaidVerificationResponses = value
            End Set
        End Property
        Private _MedicaidVerificationResponses As DbSet(Of MedicaidVerificationResponse)

        Public Overridable Property AdjunctProofs() As DbSet(Of AdjunctProof)
            Get
                Return _AdjunctProofs
            End Get
            Set(value As DbSet(Of AdjunctProof))
                _AdjunctProofs = value
            End Set
        End Property
        Private _AdjunctProofs As DbSet(Of AdjunctProof)

        Public Overridable Property FtpConfigTypes() As DbSet(Of FtpConfigType)
            Get
                Return _FtpConfigTypes
            End Get
            Set(value As DbSet(Of FtpConfigType))
                _FtpConfigTypes = value
            End Set
        End Property
        Private _FtpConfigTypes As DbSet(Of FtpConfigType)

        Public Overridable Property SanctionTransactionTypes() As DbSet(Of SanctionTransactionType)
            Get
                Return _SanctionTransactionTypes
            End Get
            Set(value As DbSet(Of SanctionTransactionType))
                _SanctionTransactionTypes = value
            End Set
        End Property
        Private _SanctionTransactionTypes As DbSet(Of SanctionTransactionType)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property CaseInvestigationReason() As DbSet(Of CaseInvestigationReason)
            Get
                Return _CaseInvestigationReason
            End Get
            Set(value As DbSet(Of CaseInvestigationReason))
                _CaseInvestigationReason = value
            End Set
        End Property
        Private _CaseInvestigationReason As DbSet(Of CaseInvestigationReason)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property SanctionStatus() As DbSet(Of SanctionStatus)
            Get
                Return _SanctionStatus
            End Get
            Set(value As DbSet(Of SanctionStatus))
                _SanctionStatus = value
            End Set
        End Property
        Private _SanctionStatus As DbSet(Of SanctionStatus)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property SanctionTerm() As DbSet(Of SanctionTerm)
            Get
                Return _SanctionTerm
            End Get
            Set(value As DbSet(Of SanctionTerm))
                _SanctionTerm = value
            End Set
        End Property
        Private _SanctionTerm As DbSet(Of SanctionTerm)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property SanctionType() As DbSet(Of SanctionType)
            Get
                Return _SanctionType
            End Get
            Set(value As DbSet(Of SanctionType))
                _SanctionType = value
            End Set
        End Property
        Private _SanctionType As DbSet(Of SanctionType)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property CaseAppealReason() As DbSet(Of CaseAppealReason)
            Get
                Return _CaseAppealReason
            End Get
            Set(value As DbSet(Of CaseAppealReason))
                _CaseAppealReason = value
            End Set
        End Property
        Private _CaseAppealReason As DbSet(Of CaseAppealReason)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property CaseAppealStatus() As DbSet(Of CaseAppealStatus)
            Get
                Return _CaseAppealStatus
            End Get
            Set(value As DbSet(Of CaseAppealStatus))
                _CaseAppealStatus = value
            End Set
        End Property
        Private _CaseAppealStatus As DbSet(Of CaseAppealStatus)

        Public Overridable Property ChildCertificationAgeCategories() As DbSet(Of ChildCertificationAgeCategory)
            Get
                Return _ChildCertificationAgeCategories
            End Get
            Set(value As DbSet(Of ChildCertificationAgeCategory))
                _ChildCertificationAgeCategories = value
            End Set
        End Property
        Private _ChildCertificationAgeCategories As DbSet(Of ChildCertificationAgeCategory)

        Public Overridable Property ExpenseReportStatuses() As DbSet(Of ExpenseReportStatus)
            Get
                Return _ExpenseReportStatuses
            End Get
            Set(value As DbSet(Of ExpenseReportStatus))
                _ExpenseReportStatuses = value
            End Set
        End Property

        Private _ExpenseReportStatuses As DbSet(Of ExpenseReportStatus)
        Public Overridable Property NonAnalysisOpenInvestigationReasons() As DbSet(Of NonAnalysisOpenInvestigationReason)
            Get
                Return _NonAnalysisOpenInvestigationReasons
            End Get
            Set(value As DbSet(Of NonAnalysisOpenInvestigationReason))

                _NonAnalysisOpenInvestigationReasons = value
            End Set
        End Property
        Private _NonAnalysisOpenInvestigationReasons As DbSet(Of NonAnalysisOpenInvestigationReason)

        Public Overridable Property PotentialEligibleTypes() As DbSet(Of PotentialEligibleType)
            Get
                Return _PotentialEligibleTypes
            End Get
            Set(value As DbSet(Of PotentialEligibleType))
                _PotentialEligibleTypes = value
            End Set
        End Property
        Private _PotentialEligibleTypes As DbSet(Of PotentialEligibleType)

        Public Overridable Property MedicaidBillingDetailStatuses() As DbSet(Of MedicaidBillingDetailStatus)
            Get
                Return _MedicaidBillingDetailStatuses
            End Get
            Set(value As DbSet(Of MedicaidBillingDetailStatus))
                _MedicaidBillingDetailStatuses = value
            End Set
        End Property

        Private _MedicaidBillingDetailStatuses As DbSet(Of MedicaidBillingDetailStatus)
        Public Overridable Property WaitListRemovalReasons() As DbSet(Of WaitListRemovalReason)
            Get
                Return _WaitListRemovalReasons
            End Get
            Set(value As DbSet(Of WaitListRemovalReason))
                _WaitListRemovalReasons = value
            End Set
        End Property
        Private _WaitListRemovalReasons As DbSet(Of WaitListRemovalReason)

        Public Overridable Property DashboardTypes() As DbSet(Of DashboardType)
            Get
                Return _DashboardTypes
            End Get
            Set(value As DbSet(Of DashboardType))
                _DashboardTypes = value
            End Set
        End Property
        Private _DashboardTypes As DbSet(Of DashboardType)

        Public Overridable Property OrganizationTypes() As DbSet(Of OrganizationType)
            Get
                Return _OrganizationTypes
            End Get
            Set(value As DbSet(Of OrganizationType))
                _OrganizationTypes = value
            End Set
        End Property
        Private _OrganizationTypes As DbSet(Of OrganizationType)

        ''' <summary>
        ''' Region is not a reserved word, so DbSet(Of Region) needs no brackets. The word is
        ''' special only in the #Region preprocessor directive.
        ''' </summary>
        Public Overridable Property Regions() As DbSet(Of Region)
            Get
                Return _Regions
            End Get
            Set(value As DbSet(Of Region))
                _Regions = value
            End Set
        End Property
        Private _Regions As DbSet(Of Region)
        ''' <summary>
        ''' EBTErrorCodes and EbtMessageTypes capitalize their prefix differently. VB ignores case,
        ''' so EbtErrorCodes in code resolves to this property, and a new property named
        ''' EBTMessageTypes would clash with EbtMessageTypes.
        ''' </summary>
        Public Overridable Property EBTErrorCodes() As DbSet(Of EBTErrorCode)
            Get
                Return _EBTErrorCodes
            End Get
            Set(value As DbSet(Of EBTErrorCode))
                _EBTErrorCodes = value
            End Set
        End Property
        Private _EBTErrorCodes As DbSet(Of EBTErrorCode)

        Public Overridable Property EbtMessageTypes() As DbSet(Of EbtMessageType)
            Get
                Return _EbtMessageTypes
            End Get
            Set(value As DbSet(Of EbtMessageType))
                _EbtMessageTypes = value
            End Set
        End Property
        Private _EbtMessageTypes As DbSet(Of EbtMessageType)

        Public Overridable Property StaffEventStatuses() As DbSet(Of StaffEventStatus)
            Get
                Return _StaffEventStatuses
            End Get
            Set(value As DbSet(Of StaffEventStatus))
                _StaffEventStatuses = value
            End Set
        End Property
        Private _StaffEventStatuses As DbSet(Of StaffEventStatus)

        Public Overridable Property EBTRedemptionTransactionTypes() As DbSet(Of EBTRedemptionTransactionType)
            Get
                Return _EBTRedemptionTransactionTypes
            End Get
            Set(value As DbSet(Of EBTRedemptionTransactionType))
                _EBTRedemptionTransactionTypes = value
            End Set
        End Property
        Private _EBTRedemptionTransactionTypes As DbSet(Of EBTRedemptionTransactionType)

        Public Overridable Property StaffTrainingStatuses() As DbSet(Of StaffTrainingStatus)
            Get
                Return _StaffTrainingStatuses
            End Get
            Set(value As DbSet(Of StaffTrainingStatus))
                _StaffTrainingStatuses = value
            End Set
        End Property
        Private _StaffTrainingStatuses As DbSet(Of StaffTrainingStatus)

        Public Overridable Property OutreachOrganizationSiteTypes() As DbSet(Of OutreachOrganizationSiteType)
            Get
                Return _OutreachOrganizationSiteTypes
            End Get
            Set(value As DbSet(Of OutreachOrganizationSiteType))
                _OutreachOrganizationSiteTypes = value
            End Set
        End Property
        Private _OutreachOrganizationSiteTypes As DbSet(Of OutreachOrganizationSiteType)

        Public Overridable Property OutreachOrganizationTypes() As DbSet(Of OutreachOrganizationType)
            Get
                Return _OutreachOrganizationTypes
            End Get
            Set(value As DbSet(Of OutreachOrganizationType))
                _OutreachOrganizationTypes = value
            End Set
        End Property
        Private _OutreachOrganizationTypes As DbSet(Of OutreachOrganizationType)

        Public Overridable Property OutreachIndividualCommunicationPreferences() As DbSet(Of OutreachIndividualCommunicationPreference)
            Get
                Return _OutreachIndividualCommunicationPreferences

            End Get
            Set(value As DbSet(Of OutreachIndividualCommunicationPreference))
                _OutreachIndividualCommunicationPreferences = value
            End Set
        End Property
        Private _OutreachIndividualCommunicationPreferences As DbSet(Of OutreachIndividualCommunicationPreference)

        Public Overridable Property StaffEducationStatuses() As DbSet(Of StaffEducationStatus)
            Get
                Return _StaffEducationStatuses
            End Get
            Set(value As DbSet(Of StaffEducationStatus))
                _StaffEducationStatuses = value
            End Set
        End Property
        Private _StaffEducationStatuses As DbSet(Of StaffEducationStatus)
        Public Overridable Property LocalAgencyAndClinicAnalysisReportTypes() As DbSet(Of LocalAgencyAndClinicAnalysisReportType)
            Get
                Return _LocalAgencyAndClinicAnalysisReportTypes
            End Get
            Set(value As DbSet(Of LocalAgencyAndClinicAnalysisReportType))
                _LocalAgencyAndClinicAnalysisReportTypes = value
            End Set
        End Property
        Private _LocalAgencyAndClinicAnalysisReportTypes As DbSet(Of LocalAgencyAndClinicAnalysisReportType)

        ''' <summary>
        ''' The name DisposeReasons has no link to this context's Dispose method. It is an ordinary
        ''' DbSet property and is not touched when the instance is disposed.
        ''' </summary>
        Public Overridable Property DisposeReasons() As DbSet(Of DisposeReason)
            Get
                Return _DisposeReasons
            End Get
            Set(value As DbSet(Of DisposeReason))
                _DisposeReasons = value
            End Set
        End Property
        Private _DisposeReasons As DbSet(Of DisposeReason)

        Public Overridable Property InventoryReturnStatuses() As DbSet(Of InventoryReturnStatus)
            Get
                Return _InventoryReturnStatuses
            End Get
            Set(value As DbSet(Of InventoryReturnStatus))
                _InventoryReturnStatuses = value
            End Set
        End Property
        Private _InventoryReturnStatuses As DbSet(Of InventoryReturnStatus)

        Public Overridable Property PrintLabelTypes() As DbSet(Of PrintLabelType)
            Get
                Return _PrintLabelTypes
            End Get
            Set(value As DbSet(Of PrintLabelType))
                _PrintLabelTypes = value
            End Set
        End Property
        Private _PrintLabelTypes As DbSet(Of PrintLabelType)

        Public Overridable Property ReferenceTables() As DbSet(Of ReferenceTable)
            Get
                Return _ReferenceTables
            End Get
            Set(value As DbSet(Of ReferenceTable))
                _ReferenceTables = value
            End Set
        End Property
        Private _ReferenceTables As DbSet(Of ReferenceTable)

        Public Overridable Property AutomatedProcessingTypes() As DbSet(Of AutomatedProcessingType)
            Get
                Return _AutomatedProcessingTypes
            End Get
            Set(value As DbSet(Of AutomatedProcessingType))
                _AutomatedProcessingTypes = value
            End Set
        End Property
        Private _AutomatedProcessingTypes As DbSet(Of AutomatedProcessingType)

        Public Overridable Property InventoryTransferRequestStatuses() As DbSet(Of InventoryTransferRequestStatus)
            Get
                Return _InventoryTransferRequestStatuses
            End Get
            Set(value As DbSet(Of InventoryTransferRequestStatus))
                _InventoryTransferRequestStatuses = value
            End Set
        End Property
        Private _InventoryTransferRequestStatuses As DbSet(Of InventoryTransferRequestStatus)

        Public Overridable Property EBTBenefitReconciliationExceptions() As DbSet(Of EBTBenefitReconciliationException)
            Get
                Return _EBTBenefitReconciliationExceptions
            End Get
            Set(value As DbSet(Of EBTBenefitReconciliationException))
                _EBTBenefitReconciliationExceptions = value
            End Set
        End Property
        Private _EBTBenefitReconciliationExceptions As DbSet(Of EBTBenefitReconciliationException)

        Public Overridable Property EBTBenefitReconciliationExceptionOutcomes() As DbSet(Of EBTBenefitReconciliationExceptionOutcome)
            Get
                Return _EBTBenefitReconciliationExceptionOutcomes
            End Get
            Set(value As DbSet(Of EBTBenefitReconciliationExceptionOutcome))
                _EBTBenefitReconciliationExceptionOutcomes = value
            End Set
        End Property
        Private _EBTBenefitReconciliationExceptionOutcomes As DbSet(Of EBTBenefitReconciliationExceptionOutcome)

        Public Overridable Property CustomerServiceIssueResolutionTypes() As DbSet(Of CustomerServiceIssueResolutionType)
            Get
                Return _CustomerServiceIssueResolutionTypes
            End Get
            Set(value As DbSet(Of CustomerServiceIssueResolutionType))
                _CustomerServiceIssueResolutionTypes = value
            End Set
        End Property
        Private _CustomerServiceIssueResolutionTypes As DbSet(Of CustomerServiceIssueResolutionType)

        Public Overridable Property EBTRejectionReasons() As DbSet(Of EBTRejectionReason)
            Get
                Return _EBTRejectionReasons
            End Get
            Set(value As DbSet(Of EBTRejectionReason))
                _EBTRejectionReasons = value
            End Set
        End Property
        Private _EBTRejectionReasons As DbSet(Of EBTRejectionReason)

        Public Overridable Property InventoryTransferRequestSubmitToTypes() As DbSet(Of InventoryTransferRequestSubmitToType)
            Get
                Return _InventoryTransferRequestSubmitToTypes
            End Get
            Set(value As DbSet(Of InventoryTransferRequestSubmitToType))
                _InventoryTransferRequestSubmitToTypes = value
            End Set
        End Property
        Private _InventoryTransferRequestSubmitToTypes As DbSet(Of InventoryTransferRequestSubmitToType)

        Public Overridable Property VendorTerminationReasons() As DbSet(Of VendorTerminationReason)
            Get
                Return _VendorTerminationReasons
            End Get
            Set(value As DbSet(Of VendorTerminationReason))
                _VendorTerminationReasons = value
            End Set
        End Property
        Private _VendorTerminationReasons As DbSet(Of VendorTerminationReason)

        Public Overridable Property ThirdPartyBillingParties() As DbSet(Of ThirdPartyBillingParty)
            Get
                Return _ThirdPartyBillingParties
            End Get
            Set(value As DbSet(Of ThirdPartyBillingParty))
                _ThirdPartyBillingParties = value
            End Set
        End Property
        Private _ThirdPartyBillingParties As DbSet(Of ThirdPartyBillingParty)

        Public Overridable Property SurveyDistributionSystems() As DbSet(Of SurveyDistributionSystem)
            Get
                Return _SurveyDistributionSystems
            End Get
            Set(value As DbSet(Of SurveyDistributionSystem))
                _SurveyDistributionSystems = value
            End Set
        End Property
        Private _SurveyDistributionSystems As DbSet(Of SurveyDistributionSystem)

        Public Overridable Property VendorTrainingLocations() As DbSet(Of VendorTrainingLocation)
            Get
                Return _VendorTrainingLocations
            End Get
            Set(value As DbSet(Of VendorTrainingLocation))
                _VendorTrainingLocations = value
            End Set
        End Property
        Private _VendorTrainingLocations As DbSet(Of VendorTrainingLocation)

        ''' <summary>
        ''' Font and FontStyle are resolved through this namespace and any project-level imports. If
        ''' an import also brought in another type with the same name, the reference would be
        ''' ambiguous and fail to compile.
        ''' </summary>
        Public Overridable Property Fonts() As DbSet(Of Font)
            Get
                Return _Fonts
            End Get
            Set(value As DbSet(Of Font))
                _Fonts = value
            End Set
        End Property
        Private _Fonts As DbSet(Of Font)

        Public Overridable Property FontStyles() As DbSet(Of FontStyle)
            Get
                Return _FontStyles
            End Get
            Set(value As DbSet(Of FontStyle))
                _FontStyles = value
            End Set
        End Property
        Private _FontStyles As DbSet(Of FontStyle)

        Public Overridable Property FontWeights() As DbSet(Of FontWeight)
            Get
                Return _FontWeights
            End Get
            Set(value As DbSet(Of FontWeight))
                _FontWeights = value
            End Set
        End Property
        Private _FontWeights As DbSet(Of FontWeight)

        ''' <summary>
        ''' The property has the same name as its entity type. In expressions inside this class the
        ''' unqualified name means the property.
        ''' </summary>
        Public Overridable Property CndsTransactionStatus() As DbSet(Of CndsTransactionStatus)
            Get
                Return _CndsTransactionStatus
            End Get
            Set(value As DbSet(Of CndsTransactionStatus))
                _CndsTransactionStatus = value
            End Set
        End Property
        Private _CndsTransactionStatus As DbSet(Of CndsTransactionStatus)

        Public Overridable Property PackageTypes() As DbSet(Of PackageType)
            Get
                Return _PackageTypes
            End Get
            Set(value As DbSet(Of PackageType))
                _PackageTypes = value
            End Set
        End Property
        Private _PackageTypes As DbSet(Of PackageType)

        Public Overridable Property MinimumInventoryDefinitionTypes() As DbSet(Of MinimumInventoryDefinitionType)
            Get
                Return _MinimumInventoryDefinitionTypes
            End Get
            Set(value As DbSet(Of MinimumInventoryDefinitionType))
                _MinimumInventoryDefinitionTypes = value
            End Set
        End Property
        Private _MinimumInventoryDefinitionTypes As DbSet(Of MinimumInventoryDefinitionType)

        Public Overridable Property ClinicMonitoringTaskAssessmentStatuses() As DbSet(Of ClinicMonitoringTaskAssessmentStatus)
            Get
                Return _ClinicMonitoringTaskAssessmentStatuses
            End Get
            Set(value As DbSet(Of ClinicMonitoringTaskAssessmentStatus))
                _ClinicMonitoringTaskAssessmentStatuses = value
            End Set
        End Property
        Private _ClinicMonitoringTaskAssessmentStatuses As DbSet(Of ClinicMonitoringTaskAssessmentStatus)

        Public Overridable Property ClinicMonitoringFollowUpStatuses() As DbSet(Of ClinicMonitoringFollowUpStatus)
            Get
                Return _ClinicMonitoringFollowUpStatuses
            End Get
            Set(value As DbSet(Of ClinicMonitoringFollowUpStatus))
                _ClinicMonitoringFollowUpStatuses = value
            End Set
        End Property
        Private _ClinicMonitoringFollowUpStatuses As DbSet(Of ClinicMonitoringFollowUpStatus)

        Public Overridable Property TipReportColumns() As DbSet(Of TipReportColumn)
            Get
                Return _TipReportColumns
            End Get
            Set(value As DbSet(Of TipReportColumn))
                _TipReportColumns = value
            End Set
        End Property
        Private _TipReportColumns As DbSet(Of TipReportColumn)

        Public Overridable Property TipReportColumnCalculations() As DbSet(Of TipReportColumnCalculation)
            Get
                Return _TipReportColumnCalculations
            End Get
            Set(value As DbSet(Of TipReportColumnCalculation))
                _TipReportColumnCalculations = value
            End Set
        End Property
        Private _TipReportColumnCalculations As DbSet(Of TipReportColumnCalculation)

        Public Overridable Property MedicaidFormulas() As DbSet(Of MedicaidFormula)
            Get
                Return _MedicaidFormulas
            End Get
            Set(value As DbSet(Of MedicaidFormula))
                _MedicaidFormulas = value
            End Set
        End Property
        Private _MedicaidFormulas As DbSet(Of MedicaidFormula)

        ''' <summary>
        ''' The entity type name is plural and identical to the property name. In expressions inside
        ''' this class the unqualified name means the property.
        ''' </summary>
        Public Overridable Property InventoryAuditPriceFactorLevels() As DbSet(Of InventoryAuditPriceFactorLevels)
            Get
                Return _InventoryAuditPriceFactorLevels
            End Get
            Set(value As DbSet(Of InventoryAuditPriceFactorLevels))
                _InventoryAuditPriceFactorLevels = value
            End Set
        End Property
        Private _InventoryAuditPriceFactorLevels As DbSet(Of InventoryAuditPriceFactorLevels)

        ''' <summary>
        ''' The entity type name is plural and identical to the property name. In expressions inside
        ''' this class the unqualified name means the property.
        ''' </summary>
        Public Overridable Property InventoryAuditDataSources() As DbSet(Of InventoryAuditDataSources)
            Get
                Return _InventoryAuditDataSources
            End Get
            Set(value As DbSet(Of InventoryAuditDataSources))
                _InventoryAuditDataSources = value
            End Set
        End Property
        Private _InventoryAuditDataSources As DbSet(Of InventoryAuditDataSources)

        ''' <summary>
        ''' HeightWeightDeferredReasons and BloodworkDeferredReasons are distinct entity types with
        ''' distinct sets.
        ''' </summary>
        Public Overridable Property HeightWeightDeferredReasons() As DbSet(Of HeightWeightDeferredReason)
            Get
                Return _HeightWeightDeferredReasons
            End Get
            Set(value As DbSet(Of HeightWeightDeferredReason))
                _HeightWeightDeferredReasons = value
            End Set
        End Property
        Private _HeightWeightDeferredReasons As DbSet(Of HeightWeightDeferredReason)

        ''' <summary>
        ''' A new set follows this same pattern: an Overridable property with a public setter and a
        ''' backing field without an initializer. Its entity type must also be in the model taken
        ''' from the connection string metadata, because OnModelCreating cannot add it. Otherwise
        ''' the first use throws InvalidOperationException saying the type is not part of the model.
        ''' </summary>
        Public Overridable Property AutoBenefitsSearchFilters() As DbSet(Of AutoBenefitsSearchFilter)
            Get
                Return _AutoBenefitsSearchFilters
            End Get
            Set(value As DbSet(Of AutoBenefitsSearchFilter))
                _AutoBenefitsSearchFilters = value
            End Set
        End Property
        Private _AutoBenefitsSearchFilters As DbSet(Of AutoBenefitsSearchFilter)

    End Class
End Namespace
