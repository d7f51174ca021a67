' Holds one food subcategory record, serialized through DataContract, and resolves its related
' objects (food category, unit of measure, distribution-rule settings) lazily by ID from the
' cache, configuration or a loader, keeping each in a backing field. Date-based checks fetch the
' subcategory's FoodSubcategoryAuthorization rows and pick one timeframe by start and end date.
' That timeframe drives the active flags and the reconstituted fluid ounces used to convert
' quantities between ounces and cans. The shared functions read subcategory lists cached per food
' category (key 0 for all) and filter them by activity and by foods with a nonzero allowance.
' SaveFoodSubcategory writes through the food data service and drops the key-0 list so later reads
' reload it.
Option Explicit On
Option Strict On
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Data

<Serializable>
<DataContract>
Partial Public Class FoodSubcategory
    Inherits ModelBase


    ''' <summary>
    ''' ShortenedDescription uses this instead of Description when it holds at least one character;
    ''' a string of spaces still counts as set.
    ''' </summary>
    <DataMember()>
Public Property ShortDescription As String

    ''' <summary>
    ''' Key of the distribution-rule object; reading FoodDistributionRuleMaximumQuantityPerFI writes
    ''' 1 here when it is Nothing, so a plain read can change what gets serialized or copied.
    ''' </summary>
    <DataMember()>
    Public Property FoodDistributionRuleMaximumQuantityPerFIID As Integer?

    ''' <summary>
    ''' Loaded once from the ID and kept until the setter replaces it; changing the ID alone does
    ''' not reload it.
    ''' </summary>
    Private m_FoodDistributionRuleMaximumQuantityPerFI As FoodDistributionRuleMaximumQuantityPerFI
    <DataMember()>
    Public Property FoodDistributionRuleMaximumQuantityPerFI As FoodDistributionRuleMaximumQuantityPerFI
        Get

            ' Default the key to 1 before loading, so the getter always has an ID to load by and
            ' writes that default back into the serialized ID property.
            If FoodDistributionRuleMaximumQuantityPerFIID Is Nothing Then
                FoodDistributionRuleMaximumQuantityPerFIID = 1
            End If
            ' Load only on first use; later reads return the same instance, so edits made through
            ' FoodDistributionRule or MaximumQuantityPerFI stay on it.
            If m_FoodDistributionRuleMaximumQuantityPerFI Is Nothing Then
                m_FoodDistributionRuleMaximumQuantityPerFI = Tormevo.Model.FoodDistributionRuleMaximumQuantityPerFI.GetFoodDistributionRuleMaximumQuantityPerFI(CInt(FoodDistributionRuleMaximumQuantityPerFIID))
            End If
            Return m_FoodDistributionRuleMaximumQuantityPerFI

        End Get
        Set(value As FoodDistributionRuleMaximumQuantityPerFI)
            ' A Nothing value clears the cached object but leaves the ID, so the next read reloads
            ' the object for the old ID rather than returning Nothing.
            m_FoodDistributionRuleMaximumQuantityPerFI = value
            If value IsNot Nothing Then FoodDistributionRuleMaximumQuantityPerFIID = value.ID
        End Set
    End Property


    ''' <summary>
    ''' Passes straight through to the distribution-rule object, so reading or writing it first
    ''' triggers that object's lazy load and the default-ID rule above; nothing is stored on this
    ''' class.
    ''' </summary>
    Public Property FoodDistributionRule As Tormevo.Model.Lookup.FoodDistributionRule
        Get
            Return FoodDistributionRuleMaximumQuantityPerFI.FoodDistributionRule
        End Get
        Set(value As Tormevo.Model.Lookup.FoodDistributionRule)
            FoodDistributionRuleMaximumQuantityPerFI.FoodDistributionRule = value
        End Set
    End Property

    ''' <summary>
    ''' A stored maximum of 0 reads back as Nothing, so 0 and "no limit" cannot be told apart:
    ''' setting 0 and setting Nothing both read back as Nothing, while 2.5 reads back as 2.5.
    ''' </summary>
    Public Property MaximumQuantityPerFI As Decimal?
        Get
            'return the maximum quantity if one is set, else return nothing/null.
            If FoodDistributionRuleMaximumQuantityPerFI.MaximumQuantityPerFI IsNot Nothing _
              AndAlso FoodDistributionRuleMaximumQuantityPerFI.MaximumQuantityPerFI.MaximumQuantity <> 0 Then

                Return FoodDistributionRuleMaximumQuantityPerFI.MaximumQuantityPerFI.MaximumQuantity
            End If
            Return Nothing
        End Get
        Set(value As Decimal?)
            ' Nothing is stored as 0, which the getter turns back into Nothing. The setter
            ' dereferences the nested MaximumQuantityPerFI object, so that object must exist
            ' before assigning.
            Dim maximumQuantity As Decimal = If(value.HasValue, value.Value, 0)
            FoodDistributionRuleMaximumQuantityPerFI.MaximumQuantityPerFI.MaximumQuantity = maximumQuantity

        End Set

    End Property

    Private m_FoodCategory As FoodCategory
    ''' <summary>
    ''' Loaded from the cached subcategory-independent category list (key 0) only when no object is
    ''' held and the ID is above zero; with ID 0 it returns Nothing, and the Is* category checks
    ''' then fail on the member access.
    ''' </summary>
    Public Property FoodCategory() As FoodCategory
        Get
            If m_FoodCategory Is Nothing AndAlso m_FoodCategoryID > 0 Then
                m_FoodCategory = Cache.RetrieveFromList(Of FoodCategory)(0, m_FoodCategoryID)
            End If
            Return m_FoodCategory
        End Get
        Set(ByVal Value As FoodCategory)
            m_FoodCategory = Value
            ' Assigning Nothing keeps the old ID, so the next read loads that category again from
            ' the cache.
            If Value IsNot Nothing Then m_FoodCategoryID = Value.ID
        End Set
    End Property
    ''' <summary>
    ''' Setting the ID does not clear a category already loaded into m_FoodCategory, so after an ID
    ''' change the old object is still returned; assign FoodCategory as well to keep them in step.
    ''' </summary>
    Private m_FoodCategoryID As Integer
    <DataMember()>
    Public Property FoodCategoryID() As Integer
        Get
            Return m_FoodCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_FoodCategoryID = Value
        End Set
    End Property
    ''' <summary>
    ''' ProrationType and ProrationTypeID are stored separately; neither setter updates the other.
    ''' </summary>
    Private m_ProrationType As ProrationType
    <DataMember()>
    Public Property ProrationType() As ProrationType
        Get
            Return m_ProrationType
        End Get
        Set(ByVal Value As ProrationType)
            m_ProrationType = Value
        End Set
    End Property

    ''' <summary>
    ''' The Is* category checks below read FoodCategory.CategoryCode, not this value, so the two can
    ''' differ.
    ''' </summary>
    Private m_CategoryCode As String
    <DataMember()>
    Public Property CategoryCode() As String
        Get
            Return m_CategoryCode
        End Get
        Set(ByVal Value As String)
            m_CategoryCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared without trimming: IsBroadband needs exactly "000", and GetFoodsubcategoryID matches
    ''' against a zero-padded code.
    ''' </summary>
    Private m_SubcategoryCode As String
    <DataMember()>
    Public Property SubcategoryCode() As String
        Get
            Return m_SubcategoryCode
        End Get
        Set(ByVal Value As String)
            m_SubcategoryCode = Value
        End Set
    End Property

    Private m_Description As String
    <DataMember()>
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

    ''' <summary>
    ''' Falls back to Description when ShortDescription is Nothing or empty; it returns Nothing only
    ''' when both are unset.
    ''' </summary>
    Public ReadOnly Property ShortenedDescription() As String
        Get

            If ShortDescription IsNot Nothing AndAlso ShortDescription.Length > 0 Then

                Return ShortDescription
            Else
                Return m_Description

            End If


        End Get

    End Property


    Private m_CanProrate As Boolean
    <DataMember()>
    Public Property CanProrate() As Boolean
        Get
            Return m_CanProrate
        End Get
        Set(ByVal Value As Boolean)
            m_CanProrate = Value
        End Set
    End Property
    Private m_MinimumProratedQuantity As Decimal
    <DataMember()>
    Public Property MinimumProratedQuantity() As Decimal
        Get
            Return m_MinimumProratedQuantity
        End Get
        Set(ByVal Value As Decimal)
            m_MinimumProratedQuantity = Value
        End Set
    End Property
    Private m_CanSubstituteForMilk As Boolean
    <DataMember()>
    Public Property CanSubstituteForMilk() As Boolean
        Get
            Return m_CanSubstituteForMilk
        End Get
        Set(ByVal Value As Boolean)
            m_CanSubstituteForMilk = Value
        End Set
    End Property
    Private m_CanSubstituteForEgg As Boolean
    <DataMember()>
    Public Property CanSubstituteForEgg() As Boolean
        Get
            Return m_CanSubstituteForEgg
        End Get
        Set(ByVal Value As Boolean)
            m_CanSubstituteForEgg = Value
        End Set
    End Property
    Private m_CanSubstituteForCash As Boolean
    <DataMember()>
    Public Property CanSubstituteForCash() As Boolean
        Get
            Return m_CanSubstituteForCash
        End Get
        Set(ByVal Value As Boolean)
            m_CanSubstituteForCash = Value
        End Set
    End Property
    Private m_CanSubstituteForBabyFood As Boolean
    <DataMember()>
    Public Property CanSubstituteForBabyFood() As Boolean
        Get
            Return m_CanSubstituteForBabyFood
        End Get
        Set(ByVal Value As Boolean)
            m_CanSubstituteForBabyFood = Value
        End Set
    End Property
    Private m_MilkSubstitutionRate As Decimal
    <DataMember()>
    Public Property MilkSubstitutionRate() As Decimal
        Get
            Return m_MilkSubstitutionRate
        End Get
        Set(ByVal Value As Decimal)
            m_MilkSubstitutionRate = Value
        End Set
    End Property
    Private m_EggSubstitutionRate As Decimal
    <DataMember()>
    Public Property EggSubstitutionRate() As Decimal
        Get
            Return m_EggSubstitutionRate
        End Get
        Set(ByVal Value As Decimal)
            m_EggSubstitutionRate = Value
        End Set
    End Property
    Private m_CashSubstitutionRate As Decimal
    <DataMember()>
    Public Property CashSubstitutionRate() As Decimal
        Get
            Return m_CashSubstitutionRate
        End Get
        Set(ByVal Value As Decimal)
            m_CashSubstitutionRate = Value
        End Set
    End Property
    Private m_BabyFoodSubstitutionRate As Decimal
    <DataMember()>
    Public Property BabyFoodSubstitutionRate() As Decimal
        Get
            Return m_BabyFoodSubstitutionRate
        End Get
        Set(ByVal Value As Decimal)
            m_BabyFoodSubstitutionRate = Value
        End Set
    End Property
    Private m_CanRoundUp As Boolean
    <DataMember()>
    Public Property CanRoundUp() As Boolean
        Get
            Return m_CanRoundUp
        End Get
        Set(ByVal Value As Boolean)
            m_CanRoundUp = Value
        End Set
    End Property


    Private m_IsExcessFrontLoaded As Boolean
    <DataMember()>
    Public Property IsExcessFrontLoaded As Boolean
        Get
            Return m_IsExcessFrontLoaded
        End Get
        Set(value As Boolean)
            m_IsExcessFrontLoaded = value
        End Set
    End Property
    Private m_ExcludeFromFamilyAggregation As Boolean
    <DataMember()>
    Public Property ExcludeFromFamilyAggregation As Boolean
        Get
            Return m_ExcludeFromFamilyAggregation
        End Get
        Set(value As Boolean)
            m_ExcludeFromFamilyAggregation = value
        End Set
    End Property

    ''' <summary>
    ''' Resolved from Configuration.Current.UnitOfMeasures by ctUnitOfMeasureID and kept in
    ''' m_UnitOfMeasure; a Nothing or zero ID skips the lookup and returns Nothing.
    ''' </summary>
    Private m_UnitOfMeasure As Tormevo.Model.Lookup.UnitOfMeasure
    <DataMember()>
    Public Property UnitOfMeasure As Tormevo.Model.Lookup.UnitOfMeasure
        Get
            'get from UnitOfMeasures datacontext
            If m_UnitOfMeasure Is Nothing AndAlso ctUnitOfMeasureID <> 0 Then
                ' Single throws when the ID matches no unit of measure or more than one, so a
                ' stale ID surfaces here as an exception on first read.
                m_UnitOfMeasure = (From i In Configuration.Current.UnitOfMeasures Where i.ID = ctUnitOfMeasureID Select i).Single
            End If
            Return m_UnitOfMeasure
        End Get
        Set(value As Tormevo.Model.Lookup.UnitOfMeasure)
            m_UnitOfMeasure = value
            ' Clearing the unit also clears its ID, unlike FoodCategory and the distribution rule,
            ' whose setters keep the old ID on Nothing.
            If value Is Nothing Then
                ctUnitOfMeasureID = Nothing
            Else
                ctUnitOfMeasureID = m_UnitOfMeasure.ID
            End If
        End Set
    End Property
    ''' <summary>
    ''' Writing the ID directly does not drop a unit already loaded into m_UnitOfMeasure, so set
    ''' UnitOfMeasure when both must change together.
    ''' </summary>
    Private m_ctUnitOfMeasureID As Integer?
    <DataMember()>
    Public Property ctUnitOfMeasureID As Integer?
        Get
            Return m_ctUnitOfMeasureID
        End Get
        Set(value As Integer?)
            m_ctUnitOfMeasureID = value
        End Set
    End Property
    Private m_ProrationTypeID As Integer?
    <DataMember()>
    Public Property ProrationTypeID As Integer?
        Get
            Return m_ProrationTypeID
        End Get
        Set(value As Integer?)
            m_ProrationTypeID = value
        End Set
    End Property
    Private m_DisplayOrder As Integer?
    <DataMember()>
    Public Property DisplayOrder As Integer?
        Get
            Return m_DisplayOrder
        End Get
        Set(value As Integer?)
            m_DisplayOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Return the current reconstituted fluid ounces based
    ''' on the providing "As of" date.
    ''' </summary>
    ''' <param name="AsOfDate">Date applied to the timeframes.</param>
    ''' <returns>0 if no valid timeframe exists.</returns>
    ''' <remarks>Fragile logic for backward compatibility.</remarks>
    Default Public ReadOnly Property ReconstitutedFluidOunces(AsOfDate As Date, IssueDate As Date) As Decimal
        Get

            'Note: this property will poorly behave with overlapping rules...
            'so SQL triggers, MOD form, service calls, and front end logic
            'must be updated to prevent this bad logic by making sure that overlapping
            'rules are impossible.


            Dim rfo As FoodSubcategoryAuthorization = GetTimeframe(AsOfDate, IssueDate)
            ' GetTimeframe picks the latest timeframe that started on or before AsOfDate, even one
            ' that has already ended; with none, or with no ounce value on it, the result is 0,
            ' which ConvertToCans and ConvertToOunces treat as "no conversion".
            If (rfo Is Nothing) Then

                Return 0
            Else
                If (rfo.ReconstitutedFluidOunces IsNot Nothing) Then


                    Return rfo.ReconstitutedFluidOunces.Value

                Else
                    Return 0
                End If

            End If

        End Get
    End Property

    Private m_CanAlter As Boolean
    <DataMember()>
    Public Overridable Property CanAlter() As Boolean
        Get
            Return m_CanAlter
        End Get
        Set(ByVal Value As Boolean)
            m_CanAlter = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the ID of the other subcategory, resolved through the cache by
    ''' DescriptionWithAlternateFoodSubcategory.
    ''' </summary>
    Private m_AlternateSubcategory As Integer?
    <DataMember()>
    Public Overridable Property AlternateSubcategory() As Integer?
        Get
            Return m_AlternateSubcategory
        End Get
        Set(ByVal Value As Integer?)
            m_AlternateSubcategory = Value
        End Set
    End Property
    Private m_CanChooseOptional As Boolean
    <DataMember()>
    Public Overridable Property CanChooseOptional() As Boolean
        Get
            Return m_CanChooseOptional
        End Get
        Set(ByVal Value As Boolean)
            m_CanChooseOptional = Value
        End Set
    End Property
    Private m_ChooseOptionalSubcategory As Integer?
    <DataMember()>
    Public Overridable Property ChooseOptionalSubcategory() As Integer?
        Get
            Return m_ChooseOptionalSubcategory
        End Get
        Set(ByVal Value As Integer?)
            m_ChooseOptionalSubcategory = Value
        End Set
    End Property

    ''' <summary>
    ''' Computed on first read and then cached for the life of the instance, so later changes to
    ''' Description, CanAlter or AlternateSubcategory are not reflected.
    ''' </summary>
    Private m_DescriptionWithAlternateFoodSubcategory As String
    Public ReadOnly Property DescriptionWithAlternateFoodSubcategory As String
        Get
            If m_DescriptionWithAlternateFoodSubcategory Is Nothing Then
                ' Only a value above 0 counts here, as in the optional variant below.
                If CanAlter AndAlso AlternateSubcategory.HasValue AndAlso AlternateSubcategory.Value > 0 Then
                    ' With Description "A" and an alternate whose Description is "B", the result
                    ' is "A ALTERNATE B"; CInt converts the nullable ID, which HasValue has
                    ' already checked.
                    m_DescriptionWithAlternateFoodSubcategory = Description & " ALTERNATE " & GetFoodSubcategory(CInt(AlternateSubcategory)).Description
                Else
                    m_DescriptionWithAlternateFoodSubcategory = Description

                End If
            End If

            Return m_DescriptionWithAlternateFoodSubcategory
        End Get
    End Property

    ''' <summary>
    ''' Cached on first read like the alternate variant, so later edits to the inputs are not
    ''' reflected.
    ''' </summary>
    Private m_DescriptionWithOptionalFoodSubcategory As String
    Public ReadOnly Property DescriptionWithOptionalFoodSubcategory As String
        Get
            If m_DescriptionWithOptionalFoodSubcategory Is Nothing Then
                ' The IsNot Nothing test runs first through AndAlso; the > 0 comparison then sees
                ' a value, and an ID of 3 gives "A OR " followed by subcategory 3's Description.
                If CanChooseOptional AndAlso ChooseOptionalSubcategory IsNot Nothing AndAlso ChooseOptionalSubcategory > 0 Then
                    m_DescriptionWithOptionalFoodSubcategory = Description & " OR " & GetFoodSubcategory(CInt(ChooseOptionalSubcategory)).Description
                Else
                    m_DescriptionWithOptionalFoodSubcategory = Description

                End If
            End If

            Return m_DescriptionWithOptionalFoodSubcategory
        End Get
    End Property

    'the idea with this will be that to use mod, expire dates must be configured to make
    'sure that overlapping start/end/timeframes are incompatible.

    Private m_IsActive As Boolean?
    ''' <summary>
    ''' Cached in m_IsActive after the first read, so an instance held across a day boundary keeps
    ''' the answer computed on the earlier day.
    ''' </summary>
    Public ReadOnly Property IsActiveNow As Boolean
        Get


            If Not m_IsActive.HasValue Then

                ' GetTimeframe returns the latest timeframe already started today, which may
                ' already have ended, hence the end-date check that follows.
                Dim fsa As FoodSubcategoryAuthorization = GetTimeframe(TormevoDate.Today, TormevoDateTime.Now)
                If fsa Is Nothing Then
                    m_IsActive = False

                Else
                    ' True when the chosen timeframe has no end date or ends today or later; a
                    ' timeframe that ended yesterday gives False even though it was the latest
                    ' one.
                    If (fsa.EndDate >= TormevoDate.Today Or fsa.EndDate Is Nothing) Then

                        m_IsActive = True

                    Else
                        m_IsActive = False
                    End If
                End If


            End If
            Return m_IsActive.Value
        End Get
    End Property
    ''' <summary>
    ''' True whenever some timeframe has no end date or ends today or later, including one that has
    ''' not started yet, so it can be true where IsActiveNow is false.
    ''' </summary>
    Public ReadOnly Property IsActiveNowOrInTheFuture() As Boolean
        Get
            Dim foodSubCategoryAuth As FoodSubcategoryAuthorization = GetCurrentOrFutureTimeframe()
            If foodSubCategoryAuth Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses GetOnlyActiveTimeframe, which requires the timeframe to cover today, so both this and
    ''' AuthorizationEndDate return Nothing between timeframes or before the first one starts.
    ''' </summary>
    Public ReadOnly Property AuthorizationStartDate As Date?
        Get
            Dim fsa As FoodSubcategoryAuthorization = GetOnlyActiveTimeframe(TormevoDate.Today)
            If fsa Is Nothing Then
                Return Nothing
            Else
                Return fsa.StartDate

            End If
        End Get
    End Property

    'The end date of the active timeframe.
    Public ReadOnly Property AuthorizationEndDate() As Date?
        Get
            ' Nothing here means either no active timeframe or an active one with no end date;
            ' AuthorizationStartDate tells the two apart.
            Dim fsa As FoodSubcategoryAuthorization = GetOnlyActiveTimeframe(TormevoDate.Today)
            If fsa Is Nothing Then
                Return Nothing
            Else
                Return fsa.EndDate

            End If
        End Get
    End Property

    'As of date is passed in, as it's the condition for which date picker you will end up showing...
    Public Function GetIsActive(AsOfDate As Date) As Boolean
        'We're using Get Only Active and Get only one date - 
        Dim fsa As FoodSubcategoryAuthorization = GetOnlyActiveTimeframe(AsOfDate)
        ' Active means some timeframe covers AsOfDate by date alone, start and end days inclusive.
        If fsa Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Same test as IsActiveNowOrInTheFuture, offered as a method for the shared list filters.
    ''' </summary>
    Public Function GetIsActiveAnytimeInTheFuture() As Boolean
        Dim foodSubCategoryAuth As FoodSubcategoryAuthorization = GetCurrentOrFutureTimeframe()
        If foodSubCategoryAuth Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Widens the window back six months from today, so a timeframe that ended within that span
    ''' still counts.
    ''' </summary>
    Public Function GetIsActiveAnytimeInTheFutureAsOfSixMonthAgo() As Boolean
        Dim foodSubCategoryAuth As FoodSubcategoryAuthorization = GetCurrentOrFutureTimeframeAndIncludePast6Months(TormevoDate.Today)
        If foodSubCategoryAuth Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Returning Nothing from a Decimal function yields 0, so both missing cases return 0, matching
    ''' the default property ReconstitutedFluidOunces.
    ''' </summary>
    Public Function GetRFO(AsOfDate As Date, IssueDate As Date) As Decimal
        Dim fsa As FoodSubcategoryAuthorization = GetTimeframe(AsOfDate, IssueDate)
        If fsa Is Nothing Then
            Return Nothing
        Else
            If (fsa.ReconstitutedFluidOunces IsNot Nothing) Then


                Return fsa.ReconstitutedFluidOunces.Value

            Else
                Return Nothing
            End If

        End If
    End Function

    ''' <summary>
    ''' Pull from DB. Apply only to MOD class if needed.
    ''' </summary>
    ''' <returns>FoodSubcategoryAuthorization</returns>
    ''' <remarks>Eliminate AS OF Date</remarks>
    Public Function GetTimeframe() As FoodSubcategoryAuthorization
        ' Uses the current date and time for both dates; only the date part of AsOfDate is
        ' compared in the selection.
        Return GetTimeframe(TormevoDateTime.Now, TormevoDateTime.Now)
    End Function

    ''' <summary>
    ''' Check if occurring or has occurred by AsOfDate.
    ''' </summary>
    ''' <param name="AsOfDate"></param>
    ''' <returns>FoodSubcategoryAuthorization</returns>
    Public Function GetOnlyActiveTimeframe(ByVal AsOfDate As Date) As FoodSubcategoryAuthorization

        ' The authorizations are fetched on every call by category ID and converted subcategory
        ' ID; this class keeps no copy, so each property that calls a timeframe method repeats the
        ' fetch.
        Dim subCategoryAuthz As List(Of FoodSubcategoryAuthorization) = FoodSubcategoryAuthorization.GetAuthorizations(m_FoodCategoryID, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID))


        ' Keeps timeframes covering AsOfDate by date part, start and end inclusive, and takes the
        ' latest start. For equal starts the latest end wins, and because Nothing sorts below
        ' every date, a dated end sorts ahead of an open one in descending order.
        Dim tf As FoodSubcategoryAuthorization = (From _TF In subCategoryAuthz
                                   Where _TF.FoodSubcategoryID = FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID) And _TF.StartDate.Date <= AsOfDate.Date And (_TF.EndDate Is Nothing OrElse _TF.EndDate.Value.Date >= AsOfDate.Date)
                                   Order By _TF.StartDate Descending, _TF.EndDate Descending
                                    Select _TF).FirstOrDefault


        Return tf

    End Function

    ''' <summary>
    ''' Pull the latest timeframe that started by the as of date.
    ''' </summary>
    ''' <param name="AsOfDate">Date to check for the timeframe.</param>
    ''' <param name="IssueDate">Not used.</param>
    ''' <returns>Timeframe or Nothing.</returns>
    Private Function GetTimeframe(ByVal AsOfDate As Date, IssueDate As Date) As FoodSubcategoryAuthorization


        ' Fetched afresh on each call, as in GetOnlyActiveTimeframe.
        Dim subCategoryAuthz As List(Of FoodSubcategoryAuthorization) = FoodSubcategoryAuthorization.GetAuthorizations(m_FoodCategoryID, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID))


        ' Only the start date is filtered, so an expired timeframe is still returned if it is the
        ' latest one started; IssueDate is not read.
        Dim tf As FoodSubcategoryAuthorization = (From _TF In subCategoryAuthz
                                   Where (_TF.FoodSubcategoryID = FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID) And _TF.StartDate.Date <= AsOfDate.Date)
                                   Order By _TF.StartDate Descending, _TF.EndDate Descending
                                   Select _TF).FirstOrDefault

        Return tf

    End Function


    ''' <summary>
    ''' Find currently active timeframes.
    ''' </summary>
    ''' <returns>FoodSubcategoryAuthorization</returns>
    Public Function GetCurrentOrFutureTimeframe() As FoodSubcategoryAuthorization
        Dim subCategoryAuthz As List(Of FoodSubcategoryAuthorization) = FoodSubcategoryAuthorization.GetAuthorizations(m_FoodCategoryID, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID))

        ' Keeps timeframes with no end or an end on or after today regardless of start, so a
        ' future timeframe starting later outranks one current today in the descending start
        ' order.
        Dim tf As FoodSubcategoryAuthorization = (From _TF In subCategoryAuthz
                                   Where _TF.FoodSubcategoryID = FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID) And (_TF.EndDate Is Nothing OrElse _TF.EndDate.Value.Date >= TormevoDate.Today.Date)
                                   Order By _TF.StartDate Descending, _TF.EndDate Descending
                                   Select _TF).FirstOrDefault

        Return tf
    End Function

    Public Function GetCurrentOrFutureTimeframeAndIncludePast6Months(ByVal AsOfDate As Date) As FoodSubcategoryAuthorization

        Dim subCategoryAuthz As List(Of FoodSubcategoryAuthorization) = FoodSubcategoryAuthorization.GetAuthorizations(m_FoodCategoryID, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID))
        ' AddMonths clamps to the month's length, so an as-of date of August 31 gives the last day
        ' of February.
        Dim asOfDateAsMinus6Months = AsOfDate.AddMonths(-6)
        ' The cutoff keeps AsOfDate's time of day while each end date is reduced to its date part,
        ' so an end date equal to the cutoff day counts only when that time is midnight.
        Dim tf As FoodSubcategoryAuthorization = (From _TF In subCategoryAuthz
                                                  Where _TF.FoodSubcategoryID = FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(ID) And (_TF.EndDate Is Nothing OrElse _TF.EndDate.Value.Date >= asOfDateAsMinus6Months)
                                                  Order By _TF.StartDate Descending, _TF.EndDate Descending
                                                  Select _TF).FirstOrDefault

        Return tf

    End Function

    ''' <summary>
    ''' Convert a quantity into units of cans.
    ''' </summary>
    ''' <param name="Quantity"></param>
    ''' <returns></returns>
    Public Function ConvertToCans(Quantity As Decimal, AsOfDate As Date, IssueDate As Date) As Decimal
        ' With no ounce value the quantity is treated as already counted in cans and returned
        ' unchanged.
        If ReconstitutedFluidOunces(AsOfDate, IssueDate) = 0 Then
            Return Quantity
        End If

        ' Rounds up to whole cans: 100 ounces at 13 per can gives 7.69, truncated to 7 and then
        ' raised to 8, while 26 ounces gives exactly 2. The ounce value is looked up twice, each
        ' time fetching the authorizations.
        Dim vReturns As Decimal = Quantity / ReconstitutedFluidOunces(AsOfDate, IssueDate)
        Dim vNumbers As Decimal = Math.Truncate(vReturns)
        If vReturns > vNumbers Then
            Return vNumbers + 1
        Else
            Return vNumbers
        End If
    End Function
    ''' <summary>
    '''     Converts a quantity into units of ounces.
    ''' </summary>
    ''' <param name="Quantity"></param>
    ''' <returns></returns>

    Public Function ConvertToOunces(Quantity As Integer, AsOfDate As Date, IssueDate As Date) As Decimal
        Dim returnValue As Decimal
        ' Multiplies cans back into ounces, e.g. 8 cans at 13 ounces gives 104; with no ounce
        ' value the quantity passes through unchanged.
        Dim fState As Decimal = ReconstitutedFluidOunces(AsOfDate, IssueDate)
        If fState = 0 Then
            returnValue = Quantity
        Else
            returnValue = Quantity * fState

        End If
        Return returnValue
    End Function
    Public Function IsBroadband() As Boolean

        ' Exact match on the untrimmed code, so " 000" or "00" does not count.
        Return m_SubcategoryCode = "000"
    End Function
    Public Function IsFormula() As Boolean
        ' These category checks load FoodCategory through its lazy getter and trim its code before
        ' comparing; IsInfantSpecialFormula and IsWEMF each match one of the three codes accepted
        ' here.
        Return (FoodCategory.CategoryCode.Trim = "21" OrElse FoodCategory.CategoryCode.Trim = "31" OrElse FoodCategory.CategoryCode.Trim = "41")
    End Function
    Public Function IsInfantSpecialFormula() As Boolean
        Return FoodCategory.CategoryCode.Trim = "31"
    End Function
    Public Function IsWEMF() As Boolean
        Return FoodCategory.CategoryCode.Trim = "41"
    End Function
    Public Function IsInfantMeats() As Boolean
        Return FoodCategory.CategoryCode.Trim = "13"
    End Function
    Public Function IsInfantFruitAndVegetable() As Boolean
        Return FoodCategory.CategoryCode.Trim = "12"
    End Function
    Public Function IsInfantCereal() As Boolean
        Return FoodCategory.CategoryCode.Trim = "09"
    End Function
    Public Function IsMilk() As Boolean
        Return (FoodCategory.CategoryCode.Trim = "51" Or FoodCategory.CategoryCode.Trim = "52")
    End Function

    Public Function IsCheese() As Boolean
        Return FoodCategory.CategoryCode.Trim = "02"
    End Function

    Public Function IsEgg() As Boolean
        Return FoodCategory.CategoryCode.Trim = "03"
    End Function

    Public Function IsJuice() As Boolean
        Return FoodCategory.CategoryCode.Trim = "54"
    End Function

    Public Function IsTofu() As Boolean
        ' Like runs under the default binary comparison, so the match is case-sensitive: "Tofu"
        ' matches but "tofu" does not.
        Return FoodCategory.CategoryCode.Trim = "02" And Me.Description Like "*Tofu*"
    End Function
    Public Function IsFruitAndVegetablesCashValue() As Boolean
        Return FoodCategory.CategoryCode.Trim = "19"
    End Function

    Public Function ConvertToFoodPurchaseSize(ByVal Quantity As Decimal) As IList(Of FoodIssuanceAggregation)
        Return ConvertToFoodPurchaseSize(Quantity, False)
    End Function

    Public Function ConvertToFoodPurchaseSize(ByVal Quantity As Decimal, IsOrOptionSelected As Boolean) As IList(Of FoodIssuanceAggregation)

        ' Uses the unit of measure's Name, so UnitOfMeasure must resolve to an object here.
        Return ConvertToFoodPurchaseSize(Quantity, Me.UnitOfMeasure.Name, IsOrOptionSelected)
    End Function
    Private m_FoodPurchaseSizes As IList(Of FoodPurchaseSize)
    ''' <summary>
    ''' Shares m_FoodPurchaseSizes with ConvertToFoodPurchaseSize, so the sizes are fetched once per
    ''' instance unless the loader returns Nothing, in which case each call fetches again.
    ''' </summary>
    Public Function GetFoodPurchaseSizes() As IList(Of FoodPurchaseSize)
        If m_FoodPurchaseSizes Is Nothing Then
            m_FoodPurchaseSizes = FoodPurchaseSize.GetFoodPurchaseSizesBySubcategoryID(Me.ID)
        End If
        Return m_FoodPurchaseSizes
    End Function


    Public Function ConvertToFoodPurchaseSize(ByVal Quantity As Decimal, UoM As String, IsOrOptionSelected As Boolean) As IList(Of FoodIssuanceAggregation)


        ' Loads the purchase sizes the same way as GetFoodPurchaseSizes, sharing its cache.
        If m_FoodPurchaseSizes Is Nothing Then
            m_FoodPurchaseSizes = FoodPurchaseSize.GetFoodPurchaseSizesBySubcategoryID(Me.ID)
        End If


        Dim RetVal As New List(Of FoodIssuanceAggregation)

        ' With no purchase sizes the whole quantity goes out as a single aggregation in the
        ' subcategory's own units.
        If (m_FoodPurchaseSizes Is Nothing OrElse m_FoodPurchaseSizes.Count = 0) Then
            RetVal.Add(New FoodIssuanceAggregation(Me, Quantity, IsOrOptionSelected))

        Else

            RetVal = New List(Of FoodIssuanceAggregation)
            For Each fps As FoodPurchaseSize In m_FoodPurchaseSizes
                ' Greedy split in the order the sizes are returned: for 10 with factors 4 then 1,
                ' it adds 2 of size 4 and leaves 2, then 2 of size 1. A remainder smaller than
                ' every remaining factor is not placed in any aggregation.
                If Quantity >= fps.ConversionFactor Then
                    RetVal.Add(New FoodIssuanceAggregation(Me, Math.Truncate(Quantity / fps.ConversionFactor), fps.Name, IsOrOptionSelected, fps.ConversionFactor))
                    ' Quantity is the ByVal parameter, so reducing it here affects only this loop.
                    Quantity = Quantity Mod fps.ConversionFactor
                End If

            Next

        End If
        Return RetVal
    End Function

    ''' <summary>
    '''      Rounds the quantity to the next whole unit    
    '''  </summary>
    ''' <remarks>
    '''      The quantities can be decimals when fractional subcat
    '''      are converted to whole units.  Shouldn't necessary be called for fractional baby food.
    ''' </remarks>
    Public Shared Function RoundUp(ByVal Value As Decimal) As Integer

        Dim RetVal As Integer
        ' Value Mod 1 is 0 only for whole numbers, which convert directly; others truncate and add
        ' one, so 2.25 becomes 3 and 4 stays 4, while a negative such as -1.5 becomes 0.
        If Value Mod 1 = 0 Then
            RetVal = CInt(Value)
        Else
            RetVal = CInt(Math.Truncate(Value)) + 1
        End If
        Return RetVal

    End Function


    Public Shared Function ConvertToString(ByVal IsFruitAndVeg As Boolean, Value As Decimal) As String

        Dim RetVal As String
        If IsFruitAndVeg Then
            ' Fruit and vegetable values always show two decimals, e.g. 3 shows as "3.00", using
            ' the current culture's decimal separator.
            RetVal = String.Format("{0:0.00}", Value)
        Else

            ' Other whole values print without decimals, e.g. 3 as "3", while 2.5 prints as
            ' "2.50".
            If Value Mod 1 = 0 Then
                RetVal = System.Convert.ToInt32(Value).ToString
            Else

                RetVal = String.Format("{0:0.00}", Value)
            End If
        End If
        Return RetVal

    End Function

    ''' <summary>
    ''' Copies field by field onto an existing instance. Reading the source's
    ''' FoodDistributionRuleMaximumQuantityPerFI, FoodCategory and UnitOfMeasure can trigger their
    ''' lazy loads on the source, and the target then shares those objects rather than copies of
    ''' them.
    ''' </summary>
    Public Sub CopyTo(ByRef TargetFoodSubcategory As FoodSubcategory)

        Dim t As FoodSubcategory
        t = TargetFoodSubcategory
        t.ID = Me.ID
        t.ShortDescription = Me.ShortDescription
        t.FoodDistributionRuleMaximumQuantityPerFIID = Me.FoodDistributionRuleMaximumQuantityPerFIID
        ' Assigning the object after the ID leaves both in step, since the setter rewrites the ID
        ' from a non-null object.
        t.FoodDistributionRuleMaximumQuantityPerFI = Me.FoodDistributionRuleMaximumQuantityPerFI
        ' The FoodCategory setter sets the ID from a non-null category; the next line then writes
        ' the source's ID again, which also covers a source with no category loaded.
        t.FoodCategory = Me.FoodCategory
        t.FoodCategoryID = Me.FoodCategoryID
        t.ProrationType = Me.ProrationType
        t.SubcategoryCode = Me.SubcategoryCode
        t.Description = Me.Description
        t.CanProrate = Me.CanProrate
        t.MinimumProratedQuantity = Me.MinimumProratedQuantity
        t.CanSubstituteForMilk = Me.CanSubstituteForMilk
        t.MilkSubstitutionRate = Me.MilkSubstitutionRate
        t.CanRoundUp = Me.CanRoundUp
        t.IsExcessFrontLoaded = Me.IsExcessFrontLoaded
        t.ExcludeFromFamilyAggregation = Me.ExcludeFromFamilyAggregation
        ' The setter sets ctUnitOfMeasureID from the object, and Nothing clears it; the next line
        ' then restores the source's ID in either case.
        t.UnitOfMeasure = Me.UnitOfMeasure
        t.ctUnitOfMeasureID = Me.ctUnitOfMeasureID
        t.ProrationTypeID = Me.ProrationTypeID
        t.DisplayOrder = Me.DisplayOrder
        t.CanAlter = Me.CanAlter
        t.AlternateSubcategory = Me.AlternateSubcategory
        t.CanChooseOptional = Me.CanChooseOptional
        t.ChooseOptionalSubcategory = Me.ChooseOptionalSubcategory
        t.CategoryCode = Me.CategoryCode

        ' Clears only the local reference; the caller's variable still holds the target.
        t = Nothing

    End Sub

    Public ReadOnly Property GetQuantityStringbyCategoryCode(ByVal quantity As Decimal, AsOfDate As Date, IssueDate As Date) As String
        Get
            If (Me.IsFruitAndVegetablesCashValue()) Then
                ' Cash-value quantities are held in hundredths, so 1150 becomes 11.50 and is shown
                ' as currency with two decimals.
                Dim actaulValue As Decimal = quantity / 100

                Return FormatCurrency(CDbl(actaulValue), 2)
            Else

                If Me.IsFormula Then
                    ' Formula is shown as whole cans by ConvertToCans, which rounds up, e.g. 100
                    ' ounces at 13 per can shows "8".
                    Return (CInt(ConvertToCans(quantity, AsOfDate, IssueDate))).ToString
                Else
                    ' Whole quantities show without decimals and others with two, e.g. 4 as "4"
                    ' and 4.5 as "4.50", using FormatNumber's regional defaults for grouping.
                    If quantity Mod 1 = 0 Then
                        Return FormatNumber(quantity, 0)
                    Else
                        Return FormatNumber(quantity, 2)
                    End If

                End If
            End If


        End Get
    End Property

    Public ReadOnly Property GetQuantityStringbyCategoryCodeForPrescription(ByVal quantity As Decimal) As String
        Get
            ' Same as GetQuantityStringbyCategoryCode except that formula quantities are not
            ' converted to cans.
            If (Me.IsFruitAndVegetablesCashValue()) Then
                Dim actaulValue As Decimal = quantity / 100

                Return FormatCurrency(CDbl(actaulValue), 2)
            Else

                If quantity Mod 1 = 0 Then
                    Return FormatNumber(quantity, 0)
                Else
                    Return FormatNumber(quantity, 2)
                End If


            End If


        End Get
    End Property

    Public ReadOnly Property ConvertEBTQuantityBackToWICQuantity(ByVal quantity As Decimal, AsOfDate As Date, AsOfIssueDate As Date) As Decimal
        Get
            If (Me.IsFruitAndVegetablesCashValue()) Then
                ' Reverses the display scaling: 11.50 becomes 1150 hundredths.
                Dim actaulValue As Decimal = quantity * 100
                Return actaulValue
            Else

                If Me.IsFormula Then
                    ' Cans are multiplied back into ounces without undoing the rounding, so 100
                    ' ounces shown as 8 cans at 13 per can comes back as 104.
                    Return quantity * Me.ReconstitutedFluidOunces(AsOfDate, AsOfIssueDate)
                Else
                    Return quantity

                End If


            End If


        End Get
    End Property

    Public ReadOnly Property ConvertCVBQuantity(ByVal quantity As Decimal) As String
        Get
            If (Me.IsFruitAndVegetablesCashValue()) Then
                Dim actaulValue As Decimal = quantity / 100

                ' No digit count is passed, so FormatCurrency uses the regional default number of
                ' decimals instead of a fixed two.
                Return FormatCurrency(CDbl(actaulValue))
            Else

                If quantity Mod 1 = 0 Then
                    Return FormatNumber(quantity, 0)
                Else
                    Return FormatNumber(quantity, 2)
                End If


            End If


        End Get
    End Property

    ''' <summary>
    ''' Formula is counted in whole cans (see GetQuantityStringbyCategoryCode).
    ''' </summary>
    Public ReadOnly Property FormulaUnitOfMeasure As String = "Can"
    ''' <summary>
    ''' Plural form used by GetUnitOfMeasureByCategoryCodeForPrirerelCatSubcatFile; the singular
    ''' above serves the other unit-of-measure properties.
    ''' </summary>
    Public ReadOnly Property FormulaUnitOfMeasureForPrirerelCatSubcatFile As String = "Cans"

    Public ReadOnly Property GetUnitOfMeasureByCategoryCode() As String
        Get
            ' Formula always reports the can unit; other subcategories use the unit of measure's
            ' Name and so need UnitOfMeasure to resolve.
            If Me.IsFormula Then
                Return Me.FormulaUnitOfMeasure
            Else
                Return Me.UnitOfMeasure.Name

            End If


        End Get
    End Property

    Public ReadOnly Property GetUnitOfMeasureByCategoryCodeForPrirerelCatSubcatFile() As String
        Get
            If Me.IsFormula Then
                Return Me.FormulaUnitOfMeasureForPrirerelCatSubcatFile
            Else
                Return Me.UnitOfMeasure.Name

            End If


        End Get
    End Property


    Public ReadOnly Property GetAbbreviatedUnitOfMeasure() As String
        Get
            If Me.IsFormula Then
                Return Me.FormulaUnitOfMeasure.ToUpper
            Else

                ' A missing ShortName becomes an empty string before upper-casing, so the result
                ' is "" rather than an exception; a missing UnitOfMeasure still fails.
                Return If(Me.UnitOfMeasure.ShortName, String.Empty).ToUpper

            End If


        End Get
    End Property

    Public Function SaveFoodSubcategory() As FoodSubcategory
        ' The data service returns the stored ID, which is copied back so a new record gets its
        ' key. FoodCategory must resolve here for its ID to be passed.
        Me.ID = DataServicesFactory.GetFoodDataService.AddOrUpdateFoodSubcategory(Me, Me.FoodCategory.ID)
        ' Drops the list cached under key 0, which GetFoodSubcategory and GetAllFoodSubCategories
        ' read, so they reload and see the saved values.
        Cache.RemoveList(GetType(FoodSubcategory), 0)
        Return Me

    End Function

    Public Function GetAssociatedProduct() As Product

        Return DataServicesFactory.GetFoodDataService.GetProductByFoodSubCategoryID(Me.ID)



    End Function

    Public Shared Function GetFoodSubcategory(ByVal FoodSubcategoryID As Integer) As FoodSubcategory
        Return Cache.RetrieveFromList(Of FoodSubcategory)(0, FoodSubcategoryID)
    End Function

    Public Shared Function GetFoodSubcategoryMaintenanceONLY(ByVal FoodSubcategoryID As Integer) As FoodSubcategory
        ' Goes to the data service directly, bypassing the cache that GetFoodSubcategory reads.
        Return DataServicesFactory.GetFoodDataService.GetFoodSubcategory(FoodSubcategoryID)
    End Function

    Public Shared Function GetAllFoodSubCategories() As List(Of FoodSubcategory)
        Return Cache.RetrieveList(Of FoodSubcategory)(0)
    End Function

    Private Shared Function GetAllFoodSubCategoriesPerFC(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategory)
        ' The cache key is the category ID, so passing 0 reads the same key-0 list that
        ' GetAllFoodSubCategories uses.
        Return Cache.RetrieveList(Of FoodSubcategory)(FoodCategoryID)
    End Function

    Public Shared Function GetFoodSubcategories(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategory)
        Dim foodSubcategories As List(Of FoodSubcategory)
        ' Any category ID of 0 or below returns all subcategories; both branches sort by
        ' Description.
        If (FoodCategoryID > 0) Then

            'order here, there ordered in LINQ DAL
            foodSubcategories = GetAllFoodSubCategoriesPerFC(FoodCategoryID)

            Return (From o As FoodSubcategory In foodSubcategories Select o Order By o.Description).ToList

        Else

            foodSubcategories = GetAllFoodSubCategories()

            Return (From o As FoodSubcategory In foodSubcategories Select o Order By o.Description).ToList


        End If

    End Function


    Public Shared Function GetFoodSubcategoriesActiveNow(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategory)

        Dim foodSubcategories As List(Of FoodSubcategory) = GetFoodSubcategories(FoodCategoryID)
        ' IsActiveNow caches per instance, so cached subcategories keep the answer from their
        ' first check.
        Return (From _S As FoodSubcategory In foodSubcategories Select _S Where _S.IsActiveNow).ToList

    End Function
    Public Shared Function GetFoodSubcategoriesActiveAnytimeInTheFuture(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategory)

        Dim foodSubcategories As List(Of FoodSubcategory) = GetFoodSubcategories(FoodCategoryID)
        Return (From _S As FoodSubcategory In foodSubcategories Select _S Where _S.GetIsActiveAnytimeInTheFuture()).ToList

    End Function
    Public Shared Function GetFoodSubcategoriesActiveUpto6MonthsAgoAndAnytimeInTheFuture(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategory)

        Dim foodSubcategories As List(Of FoodSubcategory) = GetFoodSubcategories(FoodCategoryID)
        Return (From _S As FoodSubcategory In foodSubcategories Select _S Where _S.GetIsActiveAnytimeInTheFutureAsOfSixMonthAgo()).ToList

    End Function

    Public Shared Function GetActiveSubcategories(ByVal FoodCategoryID As Integer, AsOfDate As Date) As List(Of FoodSubcategory)

        Dim foodSubcategories As List(Of FoodSubcategory) = GetFoodSubcategories(FoodCategoryID)
        Return (From _S As FoodSubcategory In foodSubcategories Select _S Where _S.GetIsActive(AsOfDate)).ToList

    End Function

    ''' <summary>
    ''' Retrieves all food subcategories that are allowed or valid. Sorted by description.
    ''' </summary>
    ''' <returns>IList(Of FoodSubcategory)</returns>
    ''' <remarks>Returns distinct subcategories.</remarks>
    Public Shared Function GetFoodSubcategoriesAllowed(ByVal FoodCategoryID As Integer, Optional AsOfDate As Date = Nothing) As IList(Of FoodSubcategory)

        Dim foodSubcategories As List(Of FoodSubcategory)

        ' The optional date defaults to Date's default value, so omitting it (or passing that
        ' value) uses today's IsActiveNow check; any other date uses GetIsActive for that date.
        If AsOfDate = Nothing Then

            foodSubcategories = GetFoodSubcategoriesActiveNow(FoodCategoryID)
        Else
            foodSubcategories = GetActiveSubcategories(FoodCategoryID, AsOfDate)
        End If


        ' Foods come from the cache list keyed by the food type of the category, and a subcategory
        ' is kept only if one of those foods belongs to it.
        Dim foods As List(Of Food) = Cache.RetrieveList(Of Food)(Tormevo.Model.FoodCategory.DetermineFoodTypeID(FoodCategoryID))

        Dim localFoodSubcategories As New List(Of FoodSubcategory)

        For Each fsc As FoodSubcategory In foodSubcategories

            Dim localfscID = fsc.ID

            ' A food counts when its maximum quantity is above 0 or its medical documentation
            ' quantity is above 0, with a missing documentation quantity counting as 0.
            If foods.Where(Function(_f) _f.FoodSubcategoryID = localfscID AndAlso (_f.MaximumQuantity > 0 OrElse If(_f.MedicalDocumentationQuantity, 0) > 0)).Any Then

                localFoodSubcategories.Add(fsc)

            End If
        Next


        Dim query = From o As FoodSubcategory In localFoodSubcategories
                                  Select o
                                  Order By o.Description

        Return query.ToList

    End Function

    Public Shared Function GetAllFoodSubcategoriesAllowed(ByVal FoodCategoryID As Integer) As IList(Of FoodSubcategory)

        ' No activity filter is applied here, unlike GetFoodSubcategoriesAllowed; with category ID
        ' 0 this reads the key-0 list of all subcategories.
        Dim foodSubcategories As List(Of FoodSubcategory) = GetAllFoodSubCategoriesPerFC(FoodCategoryID)


        Dim foods As List(Of Food) = Cache.RetrieveList(Of Food)(Tormevo.Model.FoodCategory.DetermineFoodTypeID(FoodCategoryID))

        Dim localFoodSubcategories As New List(Of FoodSubcategory)

        For Each fsc As FoodSubcategory In foodSubcategories

            Dim localfscID = fsc.ID

            If foods.Where(Function(_f) _f.FoodSubcategoryID = localfscID AndAlso (_f.MaximumQuantity > 0 OrElse If(_f.MedicalDocumentationQuantity, 0) > 0)).Any Then

                localFoodSubcategories.Add(fsc)

            End If
        Next


        Dim query = From o As FoodSubcategory In localFoodSubcategories
                    Select o
                             Order By o.Description

        Return query.ToList

    End Function


    Public Shared Sub ClearCache()
        ' Only the key-0 list is removed, as in SaveFoodSubcategory; lists cached under a category
        ' ID are left in place.
        Cache.RemoveList(GetType(FoodSubcategory), 0)
    End Sub

    Public Shared Function GetFoodSubcategoriesWithoutCashValueUOM(ByVal FoodCategoryID As Integer) As IList(Of FoodSubcategory)
        Dim foodSubcategories As List(Of FoodSubcategory) = GetFoodSubcategories(FoodCategoryID)
        ' Keeps subcategories that are not in the cash-value category and have a unit of measure
        ' ID other than 22; a subcategory with no unit ID is excluded.
        Return (From _FS As FoodSubcategory In foodSubcategories Select _FS Where Not _FS.IsFruitAndVegetablesCashValue() And (_FS.ctUnitOfMeasureID.HasValue AndAlso _FS.ctUnitOfMeasureID.Value <> 22)).ToList
    End Function

    Public Function SearchFoodByName(ByVal categoryitem As String, ByVal subcategoryitem As String) As List(Of FoodSubcategory)
        Dim results As IList(Of FoodSubcategory) = DataServicesFactory.GetFoodDataService.SearchFoodByName(categoryitem, subcategoryitem)
        ' Reads no instance state; a Nothing result from the service is passed on as Nothing
        ' rather than an empty list.
        If results IsNot Nothing Then
            Return results.ToList
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetFoodsubcategoryID(ByVal FoodCategoryID As Integer, ByVal SubcategoryCode As String) As Integer
        ' Pads to three characters with leading zeros, so "5" becomes "005" to match stored codes;
        ' longer codes are left as they are.
        SubcategoryCode = SubcategoryCode.PadLeft(3, "0"c)
        ' FirstOrDefault over Integer IDs returns 0 when nothing matches, and the first cached
        ' match when several do.
        Return (From _FSC As FoodSubcategory In GetAllFoodSubCategories() Where _FSC.FoodCategoryID = FoodCategoryID And _FSC.SubcategoryCode = SubcategoryCode Select _FSC.ID).FirstOrDefault
    End Function

    Public Shared Function GetFoodSubCatsAvailableOnPriceSurvey(ByVal PeergroupID As Integer) As List(Of FoodSubcategory)
        Return DataServicesFactory.GetFoodDataService.GetFoodSubCatsAvailableOnPriceSurvey(PeergroupID)
    End Function

    Public Shared Function GetFoodSubCatIDsAvailableOnPriceSurvey(ByVal PeergroupID As Integer) As List(Of Integer)
        ' Collects the IDs in the order the data service returned the subcategories.
        Dim listOfIDs As New List(Of Integer)
        Dim listOfFoodSubcats As List(Of FoodSubcategory) = GetFoodSubCatsAvailableOnPriceSurvey(PeergroupID)
        For Each fsc As FoodSubcategory In listOfFoodSubcats
            listOfIDs.Add(fsc.ID)
        Next
        Return listOfIDs
    End Function

    Public Function IsFoodSubCatRequiredOnPriceSurvey(ByVal PeerGroupID As Integer) As Boolean
        ' Asks the data service with this subcategory's ID and the given peer group.
        Return DataServicesFactory.GetFoodDataService.IsFoodSubCatRequiredOnPriceSurvey(PeerGroupID, Me.ID)

    End Function
End Class
