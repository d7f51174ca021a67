' Provides a database-first Entity Framework context for care plan, nutrition education, breast
' pump issuance, peer counseling, contact and organization data. As with the eligibility context,
' construction binds to the named CarePlanContext connection string and can keep an IDataService
' on the inherited DataService member. Tables are reached through the DbSet properties. The single
' stored query comes in two overloads, which wrap nullable filters in ObjectParameters and run the
' function import through the underlying ObjectContext; the second overload also chooses how
' returned objects merge with ones already tracked.
Imports System
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Infrastructure
Imports Tormevo.Framework
Imports Tormevo.Framework.Application.Exceptions
Imports Tormevo.Framework.Application.Context

Partial Public Class CarePlanContext
    Inherits ContextBase

    ''' <summary>
    ''' DataService is not assigned in this form.
    ''' </summary>
    Public Sub New()
        MyBase.New("name=CarePlanContext")
    End Sub

    ' Constructor that accepts an IDataService data service object
    Public Sub New(ByVal DataService As IDataService)
        MyBase.New("name=CarePlanContext")
        ' The assignment follows the base constructor, so the service is available only once
        ' construction has completed.
        Me.DataService = DataService
    End Sub

    ''' <summary>
    ''' Convention-based model building is blocked here, so a new entity class needs a matching
    ''' entry in the model metadata before it can be queried.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

    ''' <summary>
    ''' Additions or removals made through these sets reach the database only when SaveChanges is
    ''' called on this context.
    ''' </summary>
    Public Overridable Property CarePlanGoals() As DbSet(Of CarePlanGoal)
    Public Overridable Property CarePlanGoalAssigneds() As DbSet(Of CarePlanGoalAssigned)
    Public Overridable Property CarePlanGoalToctWICCategories() As DbSet(Of CarePlanGoalToctWICCategory)
    Public Overridable Property CarePlanStatements() As DbSet(Of CarePlanStatement)
    Public Overridable Property BreastPumpIssuanceAnswers() As DbSet(Of BreastPumpIssuanceAnswer)
    Public Overridable Property BreastPumpIssuanceQuestions() As DbSet(Of BreastPumpIssuanceQuestion)
    Public Overridable Property BreastPumpIssuanceQuestionAnswers() As DbSet(Of BreastPumpIssuanceQuestionAnswer)
    Public Overridable Property NutritionEducationTopics() As DbSet(Of NutritionEducationTopic)
    Public Overridable Property NutritionEducationTopicMethods() As DbSet(Of NutritionEducationTopicMethod)
    Public Overridable Property NutritionEducationContactDetails() As DbSet(Of NutritionEducationContactDetail)
    Public Overridable Property NutritionalEducationProviders() As DbSet(Of NutritionalEducationProvider)
    Public Overridable Property Organizations() As DbSet(Of Organization)
    Public Overridable Property OnlineNutritionEducationResponses() As DbSet(Of OnlineNutritionEducationResponse)
    Public Overridable Property People() As DbSet(Of Person)
    Public Overridable Property ReferralContactDetails() As DbSet(Of ReferralContactDetail)
    Public Overridable Property Contacts() As DbSet(Of Contact)
    Public Overridable Property Individuals() As DbSet(Of Individual)
    Public Overridable Property Signatures() As DbSet(Of Signature)
    Public Overridable Property Addresses() As DbSet(Of Address)
    Public Overridable Property BreastFeedingPeerCounselings() As DbSet(Of BreastFeedingPeerCounseling)
    Public Overridable Property BreastFeedingPeerCounselingTolkBreastfeedingTopics() As DbSet(Of BreastFeedingPeerCounselingTolkBreastfeedingTopic)
    Public Overridable Property BreastFeedingPeerCounselingTolkMaterialGivens() As DbSet(Of BreastFeedingPeerCounselingTolkMaterialGiven)
    Public Overridable Property NutritionEducationContactRefusals() As DbSet(Of NutritionEducationContactRefusal)
    Public Overridable Property NutritionEducationTopicCategories() As DbSet(Of NutritionEducationTopicCategory)
    Public Overridable Property NutritionEducationTopicProviders() As DbSet(Of NutritionEducationTopicProvider)
    Public Overridable Property HoursOfOperations() As DbSet(Of HoursOfOperation)

    ''' <summary>
    ''' Returns BreastPumpIssuanceContact rows filtered by product type, transaction type and an
    ''' as-of date, using the default merge option.
    ''' </summary>
    Public Overloads Overridable Function GetBreastPumpIssuanceContactsByTransactionType(productTypeID As Nullable(Of Integer), transactionTypeID As Nullable(Of Integer), asOfDate As Nullable(Of Date)) As ObjectResult(Of BreastPumpIssuanceContact)
        ' A filter of Nothing is sent as an Integer-typed NULL, and the stored query decides what
        ' NULL means. For example, productTypeID = 3 with transactionTypeID = Nothing sends 3 and
        ' NULL.
        Dim productTypeIDParameter As ObjectParameter = If(productTypeID.HasValue,
            New ObjectParameter("ProductTypeID", productTypeID),
            New ObjectParameter("ProductTypeID", GetType(Integer)))

        Dim transactionTypeIDParameter As ObjectParameter = If(transactionTypeID.HasValue,
            New ObjectParameter("TransactionTypeID", transactionTypeID),
            New ObjectParameter("TransactionTypeID", GetType(Integer)))

        ' When asOfDate is absent it becomes a Date-typed NULL, not a default date.
        Dim asOfDateParameter As ObjectParameter = If(asOfDate.HasValue,
            New ObjectParameter("AsOfDate", asOfDate),
            New ObjectParameter("AsOfDate", GetType(Date)))

        ' The query runs when the result is enumerated, and the result can be read only once.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of BreastPumpIssuanceContact)("GetBreastPumpIssuanceContactsByTransactionType", productTypeIDParameter, transactionTypeIDParameter, asOfDateParameter)
    End Function
    ''' <summary>
    ''' Same call with an explicit MergeOption. For example, NoTracking reads contacts without
    ''' attaching them, and OverwriteChanges replaces values on objects the context already tracks.
    ''' </summary>
    Public Overloads Overridable Function GetBreastPumpIssuanceContactsByTransactionType(productTypeID As Nullable(Of Integer), transactionTypeID As Nullable(Of Integer), asOfDate As Nullable(Of Date), mergeOption As MergeOption) As ObjectResult(Of BreastPumpIssuanceContact)
        Dim productTypeIDParameter As ObjectParameter = If(productTypeID.HasValue,
            New ObjectParameter("ProductTypeID", productTypeID),
            New ObjectParameter("ProductTypeID", GetType(Integer)))

        Dim transactionTypeIDParameter As ObjectParameter = If(transactionTypeID.HasValue,
            New ObjectParameter("TransactionTypeID", transactionTypeID),
            New ObjectParameter("TransactionTypeID", GetType(Integer)))

        Dim asOfDateParameter As ObjectParameter = If(asOfDate.HasValue,
            New ObjectParameter("AsOfDate", asOfDate),
            New ObjectParameter("AsOfDate", GetType(Date)))

        ' mergeOption goes ahead of the parameters because ExecuteFunction takes it as a separate
        ' argument before its ParamArray of ObjectParameters.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of BreastPumpIssuanceContact)("GetBreastPumpIssuanceContactsByTransactionType", mergeOption, productTypeIDParameter, transactionTypeIDParameter, asOfDateParameter)
    End Function

End Class
