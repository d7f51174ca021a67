' Holds one pregnancy of a woman as a data-contract model: pregnancy dates, smoking, drinking and
' supplement counts, weights and BMI, and lists of outcomes, health conditions, labor medications
' and scanned documents. Lookup objects are resolved lazily from Configuration.Current by their
' stored IDs, and the woman is read from Cache by WomanID. Some values are derived on read, and
' reading DateOfConception can fill LMP as a side effect. The Add, Clear, Remove, Link and Unlink
' methods call the family data service only when ID is nonzero and then update the in-memory
' lists, so an unsaved pregnancy changes only in memory. SetIsWomanCertifiedWithMyID must run
' before SetIsWomanTemporarilyCertifiedWithMyID, because the second reads the flag the first sets.
Imports Tormevo.Framework
Imports Tormevo.Framework.CommonCode
Imports Tormevo.Model.Lookup
Imports Tormevo.Logging
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
 <KnownType(GetType(WomanAnthropometricContactHistoryItem))> _
Public Class Pregnancy
    Inherits ModelBase

    ''' <summary>
    ''' Builds all three shared pick lists at once, keyed by boxed Integer with string display text.
    ''' Smoking gets 8 entries (0 to 7). Drinking gets 22 entries (0 to 20, then 21 shown as "21 or
    ''' more"). Supplements get 9 entries (0 to 7, then 8 shown as "8 or more"). Any one Available
    ''' property finding its own list Nothing rebuilds all three lists.
    ''' </summary>
    Private Shared Sub InitializeStandardValues()
        m_SmokingValues = New List(Of DictionaryEntry)
        For I As Integer = 0 To 7
            m_SmokingValues.Add(New DictionaryEntry(I, I.ToString))
        Next
        m_DrinkingValues = New List(Of DictionaryEntry)
        For I As Integer = 0 To 20
            m_DrinkingValues.Add(New DictionaryEntry(I, I.ToString))
        Next
        m_DrinkingValues.Add(New DictionaryEntry(21, "21 or more"))
        m_SupplementValues = New List(Of DictionaryEntry)
        For I As Integer = 0 To 7
            m_SupplementValues.Add(New DictionaryEntry(I, I.ToString))
        Next
        m_SupplementValues.Add(New DictionaryEntry(8, "8 or more"))
    End Sub

    ''' <summary>
    ''' The collection fields are created here so the Add and Clear methods, which use the fields
    ''' directly, have lists to work on. InfantFetusCount starts at 1, so a new pregnancy counts as
    ''' a single birth until it is set.
    ''' </summary>
    Public Sub New()
        m_IsTotalWeightGainNegative = False
        m_WomanPregnancyInducedHealthConditions = New List(Of WomanPregnancyInducedHealthCondition)
        m_WomanMedicalHealthConditions = New List(Of WomanMedicalHealthCondition)
        m_PregnancyOutcomes = New List(Of PregnancyOutcome)
        m_LMP = Nothing
        m_DeliveryDate = Nothing
        m_LastSeenByPhysician = Nothing
        m_FirstPrenatalHealthcareVisit = Nothing
        m_InfantFetusCount = 1
        m_PrePregnancyWeight = New Weight(MeasurementType.English, 0)
        m_PrePregnancyHeight = New Length(MeasurementType.English, 0)
        m_NumberOfHealthcareVisits = Nothing
        ' Unlike the other lists, this auto property has no lazy creation in its getter, so this
        ' line is where it gets its empty list.
        Me.PregnancyLaborMedications = New List(Of PregnancyLaborMedication)
    End Sub

#Region "Public Properties"

    <DataMember()> _
    Public Property IsPrePregnancyMeasurementStandard() As Boolean

    <DataMember()> _
    Public Property CommentThreadID() As Integer?

    <DataMember()> _
    Public Property WomanID() As Integer


    <DataMember()> _
    Public Property IsLockedAfterCertification() As Boolean


    Private m_MedicalHomeID As Integer?

    <DataMember()> _
    Public Property MedicalHomeID() As Integer?
        Get
            Return m_MedicalHomeID
        End Get
        Set(ByVal value As Integer?)
            m_MedicalHomeID = value
        End Set
    End Property

    ''' <summary>
    ''' Cached lookup object. Setting MedicalHomeID directly does not clear it, so a value resolved
    ''' earlier stays cached until MedicalHome itself is assigned.
    ''' </summary>
    Private m_MedicalHome As Tormevo.Model.Lookup.MedicalHome

    Public Property MedicalHome() As Tormevo.Model.Lookup.MedicalHome
        Get
            ' The lookup runs only when nothing is cached and the ID is set and nonzero; an ID of
            ' 0 counts as no medical home. Single throws unless exactly one configured medical
            ' home has the ID.
            If m_MedicalHome Is Nothing AndAlso (Me.MedicalHomeID.HasValue AndAlso Me.MedicalHomeID.Value <> 0) Then m_MedicalHome = (From MH In Configuration.Current.MedicalHomes Where MH.ID = Me.MedicalHomeID.Value).Single
            Return m_MedicalHome
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.MedicalHome)
            ' The setter keeps the object and MedicalHomeID in step, and Nothing clears the ID.
            ' CopyValues depends on this when it copies by object.
            m_MedicalHome = value
            If m_MedicalHome Is Nothing Then
                m_MedicalHomeID = Nothing
            Else
                m_MedicalHomeID = m_MedicalHome.ID
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property OnlineApplicantStatusID() As Integer?

    Private m_OnlineApplicantStatus As Tormevo.Model.Lookup.OnlineApplicantStatus

    Public Property OnlineApplicantStatus() As Tormevo.Model.Lookup.OnlineApplicantStatus
        Get
            ' Same lazy lookup as MedicalHome, but First is used, so a missing ID throws and a
            ' duplicate ID takes the first match.
            If m_OnlineApplicantStatus Is Nothing AndAlso (Me.OnlineApplicantStatusID.HasValue AndAlso Me.OnlineApplicantStatusID.Value <> 0) Then m_OnlineApplicantStatus = (From Status In Configuration.Current.OnlineApplicantStatus Where Status.ID = Me.OnlineApplicantStatusID.Value).First
            Return m_OnlineApplicantStatus
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.OnlineApplicantStatus)
            m_OnlineApplicantStatus = value
            If m_OnlineApplicantStatus Is Nothing Then
                Me.OnlineApplicantStatusID = Nothing
            Else
                Me.OnlineApplicantStatusID = m_OnlineApplicantStatus.ID
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property ProofOfPregnancyID() As Integer?

    Private m_ProofOfPregnancy As Tormevo.Model.Lookup.ProofOfPregnancy

    Public Property ProofOfPregnancy() As Tormevo.Model.Lookup.ProofOfPregnancy
        Get
            ' Resolved like OnlineApplicantStatus: only for a nonzero ID, and First throws when no
            ' configured entry matches.
            If m_ProofOfPregnancy Is Nothing AndAlso (Me.ProofOfPregnancyID.HasValue AndAlso Me.ProofOfPregnancyID.Value <> 0) Then m_ProofOfPregnancy = (From Proof In Configuration.Current.ProofOfPregnancy Where Proof.ID = Me.ProofOfPregnancyID.Value).First
            Return m_ProofOfPregnancy
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.ProofOfPregnancy)
            m_ProofOfPregnancy = value
            If m_ProofOfPregnancy Is Nothing Then
                Me.ProofOfPregnancyID = Nothing
            Else
                Me.ProofOfPregnancyID = m_ProofOfPregnancy.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Determines if woman is post partum based on WIC category - Used for showing and hiding nutrtion/cert content. Should likely be moved to a user object.
    ''' </summary>
    Public ReadOnly Property IsWomanPostPartum() As Boolean
        Get
            ' True only for these two WicCategory values. It goes through the Woman property, so
            ' each read reaches Cache when the pregnancy and WomanID are set.
            If Me.Woman.WicCategory = WicCategory.B OrElse Me.Woman.WicCategory = WicCategory.N Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private m_IsWomanCertifiedWithMyID As Boolean
    ''' <summary>
    ''' Provides a method for querying if client holds this pregnancy. Used to lock form states.
    ''' </summary>
    ''' <returns>Boolean value determining if client holds this pregnancy.</returns>
    Public ReadOnly Property IsWomanCertifiedWithMyID() As Boolean
        Get
            Return m_IsWomanCertifiedWithMyID
        End Get
    End Property

    ''' <summary>
    ''' Must be called before either flag is read, because the getters only return the stored field.
    ''' A pregnancy with ID 0 is never certified and no query is made; otherwise the flag is true
    ''' only when the woman's active certification points at this pregnancy's ID.
    ''' </summary>
    Public Sub SetIsWomanCertifiedWithMyID()
        If Me.ID Then
            Dim ActiveCert As Certification = DataServicesFactory.GetCertificationDataService.GetActiveCertification(Me.WomanID)
            If ActiveCert IsNot Nothing AndAlso Me.ID = ActiveCert.PregnancyID Then
                m_IsWomanCertifiedWithMyID = True
            Else
                m_IsWomanCertifiedWithMyID = False
            End If
        Else
            m_IsWomanCertifiedWithMyID = False
        End If
    End Sub

    Private m_IsWomanTemporarilyCertifiedWithMyID As Boolean
    ''' <summary>
    ''' Provides a method for screening covert from local impact screens. Used to lock form states.
    ''' </summary>
    ''' <returns>Boolean value determining if the client is a local covert with this pregnancy.</returns>
    Public ReadOnly Property IsWomanTemporarilyCertifiedWithMyID() As Boolean
        Get
            Return m_IsWomanTemporarilyCertifiedWithMyID
        End Get
    End Property

    ''' <summary>
    ''' Depends on SetIsWomanCertifiedWithMyID having run first; if the certified flag is still
    ''' False, this flag ends False without a query. It queries the active certification again and
    ''' requires a TemporaryEndDate of today or later. For example, an end date equal to today still
    ''' counts as temporary.
    ''' </summary>
    Public Sub SetIsWomanTemporarilyCertifiedWithMyID()
        If Me.ID Then
            If Me.m_IsWomanCertifiedWithMyID Then
                Dim ActiveCert As Certification = DataServicesFactory.GetCertificationDataService.GetActiveCertification(Me.WomanID)
                If Not ActiveCert Is Nothing AndAlso Me.ID = ActiveCert.PregnancyID AndAlso ActiveCert.TemporaryEndDate.HasValue AndAlso ActiveCert.TemporaryEndDate.Value >= TormevoDate.Today.Date Then
                    m_IsWomanTemporarilyCertifiedWithMyID = True
                Else
                    m_IsWomanTemporarilyCertifiedWithMyID = False
                End If
            Else
                m_IsWomanTemporarilyCertifiedWithMyID = False
            End If
        Else
            m_IsWomanTemporarilyCertifiedWithMyID = False
        End If
    End Sub

    Public ReadOnly Property AgeAtConception() As Age
        Get
            ' Nothing when no conception date can be derived; otherwise the woman's age at that
            ' date, using Woman.DateOfBirth.
            If Me.DateOfConception.HasValue Then
                Return New Age(Me.Woman.DateOfBirth, Me.DateOfConception.Value)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reading this can change LMP. With no LMP it is first derived from DeliveryDate and outcomes,
    ''' then, if still missing, set to LatestEDD minus 280 days. Conception is LMP plus 14 days, so
    ''' with only an EDD the result is 266 days before it.
    ''' </summary>
    Public ReadOnly Property DateOfConception() As Date?
        Get
            If Me.LMP.HasValue = False Then
                SetLMPForDeliverDate()
            End If
            If Me.LMP.HasValue = False AndAlso Me.m_LatestEDD.HasValue = True Then
                m_LMP = DateAndTime.DateAdd(DateInterval.Day, -280, Me.LatestEDD.Value)
            End If
            If Me.LMP.HasValue = True Then
                Return Me.LMP.Value.Date.AddDays(14)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property CurrentWeeksInGestation() As Integer
        Get
            Dim ret As Integer
            If Me.LatestEDD.HasValue AndAlso Me.LMP.HasValue Then
                ' Counts the weeks from today to LatestEDD, as Age reports them, and subtracts
                ' that from a 40-week term. For example, 12 weeks left gives week 28. LMP must be
                ' set even though it is not used in the sum, and a result of zero or less (past
                ' the EDD) returns 0.
                Dim CurrentAge As New Age(TormevoDate.Today.Date, Me.LatestEDD.Value)
                ret = 40 - CurrentAge.AgeInWeeks
                If ret > 0 Then
                    Return ret
                End If
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property IsMaternalSmoking() As Boolean
        Get
            ' Comparing a Nothing count with 0 gives Nothing, which If treats as False, so unset
            ' counts never make this true.
            If Me.CigarettePrePregnancy > 0 OrElse _
                Me.CigarettePrenatalFirstTrimester > 0 OrElse _
                Me.CigarettePrenatalSecondTrimester > 0 OrElse _
                Me.CigaretteLastTrimester > 0 OrElse _
                Me.CigarettePostpartum > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Shared m_SmokingValues As List(Of DictionaryEntry)

    ''' <summary>
    ''' Returns the shared list itself, so a caller that changes it changes it for every pregnancy.
    ''' </summary>
    Public Shared ReadOnly Property AvailableSmokingAmounts() As List(Of DictionaryEntry)
        Get
            If m_SmokingValues Is Nothing Then InitializeStandardValues()
            Return m_SmokingValues
        End Get
    End Property

    Private Shared m_DrinkingValues As List(Of DictionaryEntry)

    Public Shared ReadOnly Property AvailableDrinkingAmounts() As List(Of DictionaryEntry)
        Get
            If m_DrinkingValues Is Nothing Then InitializeStandardValues()
            Return m_DrinkingValues
        End Get
    End Property

    Private Shared m_SupplementValues As List(Of DictionaryEntry)

    Public Shared ReadOnly Property AvailableSupplementAmounts() As List(Of DictionaryEntry)
        Get
            If m_SupplementValues Is Nothing Then InitializeStandardValues()
            Return m_SupplementValues
        End Get
    End Property

    Private m_Woman As Woman
    Public Property Woman() As Woman
        Get
            ' When ID is nonzero and WomanID is positive, every read goes back to Cache and
            ' replaces the stored woman; the value given to the setter is returned only for an
            ' unsaved pregnancy or one without a WomanID.
            If Me.ID AndAlso Me.WomanID > 0 Then
                m_Woman = Cache.Retrieve(Of Woman)(Me.WomanID)
            End If
            Return m_Woman
        End Get
        Set(ByVal value As Woman)
            ' The value must not be Nothing, because its ID is read to keep WomanID in step.
            m_Woman = value
            Me.WomanID = value.ID
        End Set
    End Property

    Private m_LMP As Date?

    <DataMember()> _
    Public Property LMP() As Date?
        Get
            Return m_LMP
        End Get
        Set(ByVal value As Date?)
            m_LMP = value
        End Set
    End Property

    ''' <summary>
    ''' EstDeliveryDate
    ''' </summary>
    Private m_LatestEDD As Date?

    <DataMember()> _
    Public Property LatestEDD() As Date?
        Get
            Return m_LatestEDD
        End Get
        Set(ByVal value As Date?)
            m_LatestEDD = value
        End Set
    End Property

    Private m_DeliveryDate As Date?

    <DataMember()> _
    Public Property DeliveryDate() As Date?
        Get
            Return m_DeliveryDate
        End Get
        Set(ByVal value As Date?)
            m_DeliveryDate = value
        End Set
    End Property

    Private m_FirstPrenatalHealthcareVisit As Date?

    <DataMember()> _
    Public Property FirstPrenatalHealthcareVisit() As Date?
        Get
            Return m_FirstPrenatalHealthcareVisit
        End Get
        Set(ByVal value As Date?)
            m_FirstPrenatalHealthcareVisit = value
        End Set
    End Property

    Private m_LastSeenByPhysician As Date?

    <DataMember()> _
    Public Property LastSeenByPhysician() As Date?
        Get
            Return m_LastSeenByPhysician
        End Get
        Set(ByVal value As Date?)
            m_LastSeenByPhysician = value
        End Set
    End Property

    Private m_NumberOfHealthcareVisits As Integer?
    <DataMember()> _
    Public Overridable Property NumberOfHealthcareVisits() As Integer?
        Get
            Return m_NumberOfHealthcareVisits
        End Get
        Set(ByVal value As Integer?)
            m_NumberOfHealthcareVisits = value
        End Set
    End Property

    Private m_PrePregnancyDietarySupplementCount As Integer?

    <DataMember()> _
    Public Property PrePregnancyDietarySupplementCount() As Integer?
        Get
            Return m_PrePregnancyDietarySupplementCount
        End Get
        Set(ByVal value As Integer?)
            m_PrePregnancyDietarySupplementCount = value
        End Set
    End Property

    Private m_IsDietarySupplementTakenDuringPregnancy As Boolean

    <DataMember()> _
    Public Property IsDietarySupplementTakenDuringPregnancy() As Boolean
        Get
            Return m_IsDietarySupplementTakenDuringPregnancy
        End Get
        Set(ByVal value As Boolean)
            m_IsDietarySupplementTakenDuringPregnancy = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the trimester count from months since LMP, where a month is 30.4375 days (365.25 /
    ''' 12). For example, 100 days gives about 3.29 months and the second-trimester count, and 200
    ''' days gives about 6.57 and the last-trimester count. With no LMP the first-trimester count is
    ''' used.
    ''' </summary>
    Public ReadOnly Property CigaretteToday() As Integer?
        Get
            If Me.LMP.HasValue Then
                Dim DaysDiff As Double = DateAndTime.DateDiff(DateInterval.Day, Me.LMP.Value, TormevoDate.Today.Date) / 30.4375
                If DaysDiff >= 6 Then
                    Return Me.CigaretteLastTrimester
                ElseIf DaysDiff >= 3 Then
                    Return Me.CigarettePrenatalSecondTrimester
                Else
                    Return Me.CigarettePrenatalFirstTrimester
                End If
            Else
                Return Me.CigarettePrenatalFirstTrimester
            End If
        End Get
    End Property

    <DataMember()> Public Property CigarettePrePregnancy() As Integer?

    <DataMember()> Public Property CigarettePrenatalFirstTrimester() As Integer?

    <DataMember()> Public Property CigarettePrenatalSecondTrimester() As Integer?

    <DataMember()> Public Property CigaretteLastTrimester() As Integer?

    <DataMember()> Public Property CigarettePostpartum() As Integer?

    <DataMember()> Public Property DrinksPrePregnancy() As Integer?

    <DataMember()> Public Property DrinksLastTrimester() As Integer?

    <DataMember()> Public Property IsCurrentlyBreastFeeding() As Boolean?

    <DataMember()> Public Property DoesWomanSmoke() As Boolean?

    Private m_Gravida As Integer?

    <DataMember()> _
    Public Property Gravida() As Integer?
        Get
            Return m_Gravida
        End Get
        Set(ByVal value As Integer?)
            m_Gravida = value
        End Set
    End Property

    Private m_Para As Integer?

    <DataMember()> _
    Public Property Para() As Integer?
        Get
            Return m_Para
        End Get
        Set(ByVal value As Integer?)
            m_Para = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1 in the constructor and is copied in CopyValues.
    ''' </summary>
    Private m_InfantFetusCount As Integer?
    <DataMember()> _
    Public Property InfantFetusCount() As Integer?
        Get
            Return m_InfantFetusCount
        End Get
        Set(ByVal value As Integer?)
            m_InfantFetusCount = value
        End Set
    End Property

    ''' <summary>
    ''' Grams are the stored unit; PrePregnancyWeight is only a Weight view over this value.
    ''' </summary>
    <DataMember()> Public Property PrePregnancyWeightInGrams() As Decimal?

    Private m_PrePregnancyWeight As Weight
    Private m_PrePregnancyHeight As Length

    ''' <summary>
    ''' Rebuilt from grams on every read, with Nothing grams shown as 0. The setter stores the
    ''' weight's total in grams, whatever unit it was entered in.
    ''' </summary>
    Public Property PrePregnancyWeight() As Weight
        Get
            Return New Weight(MeasurementType.English, If(Me.PrePregnancyWeightInGrams.HasValue, Me.PrePregnancyWeightInGrams.Value, 0D))
        End Get
        Set(ByVal value As Weight)
            Me.PrePregnancyWeightInGrams = value.TotalWeightInGrams
        End Set
    End Property

    <DataMember()> Public Property WeightAtDeliveryInGrams() As Decimal?

    ''' <summary>
    ''' Same grams-backed pattern as PrePregnancyWeight: a missing value reads as a weight of 0.
    ''' </summary>
    Public Property WeightAtDelivery() As Weight
        Get
            If Me.WeightAtDeliveryInGrams.HasValue = True Then
                Return New Weight(MeasurementType.English, Me.WeightAtDeliveryInGrams.Value)
            End If
            Return New Weight(MeasurementType.English, 0)
        End Get
        Set(ByVal value As Weight)
            Me.WeightAtDeliveryInGrams = value.TotalWeightInGrams
        End Set
    End Property

    Private m_PrePregnancyBMI As Decimal?

    <DataMember()> _
    Public Property PrePregnancyBMI() As Decimal?
        Get
            Return m_PrePregnancyBMI
        End Get
        Set(ByVal value As Decimal?)
            m_PrePregnancyBMI = value
        End Set
    End Property

    Private m_IsWicPregnancy As Boolean?

    <DataMember()> _
    Public Property IsWicPregnancy() As Boolean?
        Get
            Return m_IsWicPregnancy
        End Get
        Set(ByVal value As Boolean?)
            m_IsWicPregnancy = value
        End Set
    End Property

    Private m_PregnancyOutcomes As List(Of PregnancyOutcome)

    ''' <summary>
    ''' For a saved pregnancy the outcomes load once from the family data service, and each outcome,
    ''' its child and the child's application get back-references to this pregnancy and outcome. An
    ''' unsaved pregnancy gets an empty list. Once the field is not Nothing it is never reloaded,
    ''' which is why AddPregnancyOutcome reads this property before appending.
    ''' </summary>
    Public Property PregnancyOutcomes() As List(Of PregnancyOutcome)
        Get
            If Me.ID AndAlso m_PregnancyOutcomes Is Nothing Then
                Dim ds As IFamilyDataService
                ds = DataServicesFactory.GetFamilyDataservice()
                m_PregnancyOutcomes = ds.GetPregnancyOutcomes(ID)
                For Each outcome As PregnancyOutcome In m_PregnancyOutcomes
                    outcome.Pregnancy = Me
                    If outcome.ChildID.HasValue = True Then
                        outcome.Child.PregnancyOutcome = outcome
                        outcome.Child.Application.PregnancyOutcome = outcome
                    End If
                Next
            ElseIf m_PregnancyOutcomes Is Nothing Then
                m_PregnancyOutcomes = New List(Of PregnancyOutcome)
            End If
            Return m_PregnancyOutcomes
        End Get
        Set(ByVal value As List(Of PregnancyOutcome))
            ' Nothing is stored as an empty list, so later Add and Remove calls on the field have
            ' a list to work on.
            If value Is Nothing Then
                m_PregnancyOutcomes = New List(Of PregnancyOutcome)
            Else
                m_PregnancyOutcomes = value
            End If
        End Set
    End Property

    Private m_WomanPregnancyInducedHealthConditions As List(Of WomanPregnancyInducedHealthCondition)

    <DataMember()> _
    Public Property WomanPregnancyInducedHealthConditions() As List(Of WomanPregnancyInducedHealthCondition)
        Get
            ' The list is created on demand because the field can be Nothing, for example after
            ' data-contract deserialization, which does not run the constructor.
            If m_WomanPregnancyInducedHealthConditions Is Nothing Then m_WomanPregnancyInducedHealthConditions = New List(Of WomanPregnancyInducedHealthCondition)
            Return m_WomanPregnancyInducedHealthConditions
        End Get
        Set(ByVal value As List(Of WomanPregnancyInducedHealthCondition))
            m_WomanPregnancyInducedHealthConditions = value
        End Set
    End Property

    Private m_WomanMedicalHealthConditions As List(Of WomanMedicalHealthCondition)

    <DataMember()> _
    Public Property WomanMedicalHealthConditions() As List(Of WomanMedicalHealthCondition)
        Get
            If m_WomanMedicalHealthConditions Is Nothing Then m_WomanMedicalHealthConditions = New List(Of WomanMedicalHealthCondition)
            Return m_WomanMedicalHealthConditions
        End Get
        Set(ByVal value As List(Of WomanMedicalHealthCondition))
            m_WomanMedicalHealthConditions = value
        End Set
    End Property
    Private m_ScannedDocuments As IList(Of PregnancyScannedDocument)

    <DataMember()> _
    Public Property ScannedDocuments() As IList(Of PregnancyScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then m_ScannedDocuments = New List(Of PregnancyScannedDocument)
            Return m_ScannedDocuments
        End Get
        Private Set(ByVal value As IList(Of PregnancyScannedDocument))
            If value IsNot Nothing Then
                m_ScannedDocuments = value.ToList
            Else
                m_ScannedDocuments = New List(Of PregnancyScannedDocument)
            End If
        End Set
    End Property

    <DataMember()> Public Property PregnancyLaborMedications() As List(Of PregnancyLaborMedication)

    Public ReadOnly Property WeightGroup() As Integer
        Get
            Return Me.GetWeightGroup
        End Get
    End Property

    Private m_IsTotalWeightGainNegative As Boolean
    Public ReadOnly Property IsTotalWeightGainNegative() As Boolean
        Get
            ' If either weight is Nothing, the comparison yields Nothing and the flag is
            ' False. The flag is recomputed on every read.
            If Me.WeightAtDeliveryInGrams < Me.PrePregnancyWeightInGrams Then
                m_IsTotalWeightGainNegative = True
            Else
                m_IsTotalWeightGainNegative = False
            End If
            Return m_IsTotalWeightGainNegative
        End Get
    End Property

    ''' <summary>
    ''' Gives the size of the change and drops its sign, so a loss shows as a positive weight;
    ''' IsTotalWeightGainNegative tells which way it went. For example, 70000 g before and 68000 g
    ''' at delivery gives 2000 g. Both weights must be set and above 0, or the result is 0.
    ''' </summary>
    Public ReadOnly Property TotalWeightGain() As Weight
        Get
            If Me.PrePregnancyWeightInGrams > 0 AndAlso Me.WeightAtDeliveryInGrams > 0 Then
                Dim Value As Decimal = Math.Abs((Me.WeightAtDeliveryInGrams - Me.PrePregnancyWeightInGrams).Value)
                Return New Weight(MeasurementType.English, Value)
            Else
                Return New Weight(MeasurementType.English, 0)
            End If
        End Get
    End Property

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Does nothing without a DeliveryDate. Otherwise LMP is DeliveryDate minus the longest
    ''' WeeksGestation among outcomes already in the field, or 40 weeks when there is no maximum.
    ''' For example, outcomes of 38 and 39 weeks set LMP 39 weeks before delivery. It reads the
    ''' field, not the property, so it never triggers loading outcomes.
    ''' </summary>
    Public Sub SetLMPForDeliverDate()
        If Not Me.DeliveryDate.HasValue Then
            Exit Sub
        End If
        Dim Weeks As Integer?
        If Not m_PregnancyOutcomes Is Nothing Then
            Weeks = m_PregnancyOutcomes.Select(Function(_Item) _Item.WeeksGestation).Max
        End If
        If Not Weeks.HasValue Then
            Weeks = 40
        End If
        m_LMP = DateAndTime.DateAdd(DateInterval.WeekOfYear, 0 - Weeks.Value, m_DeliveryDate.Value)
    End Sub

    Public Function GetWeightGroup() As Integer
        Dim WeightGroup As Integer
        If Me.PrePregnancyBMI IsNot Nothing AndAlso Me.PrePregnancyBMI > 0 Then
            ' BMI is rounded to one decimal, away from zero, before the band checks. For example,
            ' 24.95 becomes 25.0 and falls in group 3, and 18.45 becomes 18.5 and falls in group
            ' 2. A missing or non-positive BMI falls back to group 2.
            Select Case Decimal.Round(Me.PrePregnancyBMI.Value, 1, MidpointRounding.AwayFromZero)
                Case Is >= 30D
                    WeightGroup = 4
                Case Is >= 25D
                    WeightGroup = 3
                Case Is >= 18.5D
                    WeightGroup = 2
                Case Is < 18.5D
                    WeightGroup = 1
            End Select
        Else
            WeightGroup = 2
        End If
        Return WeightGroup
    End Function

    ''' <summary>
    ''' Sets the back-reference before adding. Going through the property makes sure the list
    ''' exists.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As PregnancyScannedDocument)
        scannedDoc.Pregnancy = Me
        Me.ScannedDocuments.Add(scannedDoc)
    End Sub

    ''' <summary>
    ''' Nothing, and documents not in the list, are ignored. Contains goes through the property,
    ''' which creates the list if needed, before Remove works on the field.
    ''' </summary>
    Public Sub RemoveScannedDocument(ByVal scannedDoc As PregnancyScannedDocument)
        If scannedDoc IsNot Nothing AndAlso Me.ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    ''' <summary>
    ''' For a saved pregnancy the condition is written to the data store first and takes its new ID
    ''' from it. With IsUpdatingPersistanceOnly True, the in-memory list is left alone; for an
    ''' unsaved pregnancy that means nothing happens.
    ''' </summary>
    Public Sub AddWomanMedicalHealthCondition(ByVal PregnancyNutritionRelatedHealthCondition As WomanMedicalHealthCondition, ByVal IsUpdatingPersistanceOnly As Boolean)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
            PregnancyNutritionRelatedHealthCondition.ID = ds.AddPregnancyNutritionRelatedHealthCondition(Me.ID, PregnancyNutritionRelatedHealthCondition.HealthCondition.ID, PregnancyNutritionRelatedHealthCondition.CommentThreadID)
        End If
        If Not IsUpdatingPersistanceOnly Then
            PregnancyNutritionRelatedHealthCondition.Pregnancy = Me
            m_WomanMedicalHealthConditions.Add(PregnancyNutritionRelatedHealthCondition)
        End If
    End Sub

    ''' <summary>
    ''' Same persist-then-attach pattern as the health conditions. The stored link is PregnancyID,
    ''' not an object reference, so an unsaved pregnancy gives the medication PregnancyID 0.
    ''' </summary>
    Public Sub AddPregnancyLaborMedication(ByVal LaborMedication As PregnancyLaborMedication, ByVal IsUpdatingPersistanceOnly As Boolean)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
            LaborMedication.ID = ds.AddPregnancyLaborMedication(Me.ID, LaborMedication.LaborMedicationID)
        End If
        If Not IsUpdatingPersistanceOnly Then
            LaborMedication.PregnancyID = Me.ID
            Me.PregnancyLaborMedications.Add(LaborMedication)
        End If
    End Sub

    ''' <summary>
    ''' For a saved pregnancy, all stored labor medications are deleted before the in-memory list is
    ''' cleared.
    ''' </summary>
    Public Sub ClearPregnancyLaborMedications()
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
            ds.DeleteAllPregnancyLaborMedications(Me.ID)
        End If
        Me.PregnancyLaborMedications.Clear()
    End Sub

    ''' <summary>
    ''' Deletes every stored nutrition-related condition of a saved pregnancy, then clears the field
    ''' directly.
    ''' </summary>
    Public Sub ClearWomanMedicalHealthConditions()
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
            ds.DeleteAllPregnancyNutritionRelatedHealthConditions(Me.ID)
        End If
        m_WomanMedicalHealthConditions.Clear()
    End Sub

    ''' <summary>
    ''' Mirrors AddWomanMedicalHealthCondition for pregnancy-induced conditions: write and take the
    ''' ID when saved, attach in memory unless IsUpdatingPersistanceOnly.
    ''' </summary>
    Public Sub AddWomanPregnancyInducedHealthCondition(ByVal PregnancyInducedHealthCondition As WomanPregnancyInducedHealthCondition, ByVal IsUpdatingPersistanceOnly As Boolean)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
            PregnancyInducedHealthCondition.ID = ds.AddPregnancyInducedHealthCondition(Me.ID, PregnancyInducedHealthCondition.HealthCondition.ID, PregnancyInducedHealthCondition.CommentThreadID)
        End If
        If Not IsUpdatingPersistanceOnly Then
            PregnancyInducedHealthCondition.Pregnancy = Me
            m_WomanPregnancyInducedHealthConditions.Add(PregnancyInducedHealthCondition)
        End If
    End Sub

    Public Sub ClearWomanPregnancyInducedHealthConditions()
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
            ds.DeleteAllPregnancyInducedHealthConditions(Me.ID)
        End If
        m_WomanPregnancyInducedHealthConditions.Clear()
    End Sub

    Public Sub AddPregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome, ByVal IsUpdatingPersistanceOnly As Boolean)
        ' The outcomes are loaded before the insert. If the lazy load ran after the insert, it
        ' would bring back the new outcome from the data store and the Add below would list it
        ' twice.
        If Not IsUpdatingPersistanceOnly AndAlso m_PregnancyOutcomes Is Nothing Then m_PregnancyOutcomes = Me.PregnancyOutcomes
        If Me.ID Then
            PregnancyOutcome.PregnancyID = Me.ID
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()
            PregnancyOutcome.ID = ds.AddPregnancyOutcome(PregnancyOutcome)
        End If
        If Not IsUpdatingPersistanceOnly Then
            PregnancyOutcome.Pregnancy = Me
            m_PregnancyOutcomes.Add(PregnancyOutcome)
        End If
    End Sub


    ''' <summary>
    ''' The outcome row is removed from the store for a saved pregnancy, and the back-reference is
    ''' cleared before the outcome leaves the in-memory list.
    ''' </summary>
    Public Sub RemovePregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()
            ds.RemovePregnancyOutcome(PregnancyOutcome.ID)
        End If
        PregnancyOutcome.Pregnancy = Nothing
        m_PregnancyOutcomes.Remove(PregnancyOutcome)
    End Sub

    ''' <summary>
    ''' Shared, so it works from an ID alone through the certification data service, without a
    ''' loaded pregnancy.
    ''' </summary>
    Public Shared Sub DeletePregnancyFromHistory(ByVal _ID As Integer)
        DataServicesFactory.GetCertificationDataService().DeletePregnancyFromHistory(_ID)
    End Sub

    ''' <summary>
    ''' Links an existing outcome rather than inserting one, and marks it as available for automatic
    ''' DYAD linking. The field is used directly, so a saved pregnancy whose outcomes were never
    ''' loaded gets a list holding only this outcome.
    ''' </summary>
    Public Sub LinkPregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()
            ds.LinkPregnancyOutcomeForPregnancy(Me.ID, PregnancyOutcome.ID)
        End If
        PregnancyOutcome.Pregnancy = Me
        PregnancyOutcome.CanBeAutoDYADLinked = True
        If m_PregnancyOutcomes Is Nothing Then m_PregnancyOutcomes = New List(Of PregnancyOutcome)
        m_PregnancyOutcomes.Add(PregnancyOutcome)
    End Sub

    ''' <summary>
    ''' The caller's CanBeAutoDYADLinked goes both to the data service and onto the outcome. The
    ''' final False argument sets this apart from UnlinkPregnancyOutcomeFromChildHealth.
    ''' </summary>
    Public Sub UnlinkPregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome, ByVal CanBeAutoDYADLinked As Boolean)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()
            ds.UnlinkPregnancyOutcomeForPregnancy(Me.ID, PregnancyOutcome.ID, CanBeAutoDYADLinked, False)
        End If
        PregnancyOutcome.Pregnancy = Nothing
        PregnancyOutcome.CanBeAutoDYADLinked = CanBeAutoDYADLinked
        If Not m_PregnancyOutcomes Is Nothing Then
            m_PregnancyOutcomes.Remove(PregnancyOutcome)
        End If
    End Sub

    ''' <summary>
    ''' Passes True as the last argument and leaves the outcome in this pregnancy's list. In memory,
    ''' CanBeAutoDYADLinked is set False whatever the caller passed; the argument only goes to the
    ''' data service.
    ''' </summary>
    Public Sub UnlinkPregnancyOutcomeFromChildHealth(ByVal PregnancyOutcome As PregnancyOutcome, ByVal CanBeAutoDYADLinked As Boolean)
        If Me.ID Then
            Dim ds As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()
            ds.UnlinkPregnancyOutcomeForPregnancy(Me.ID, PregnancyOutcome.ID, CanBeAutoDYADLinked, True)
        End If
        PregnancyOutcome.Pregnancy = Nothing
        PregnancyOutcome.CanBeAutoDYADLinked = False
    End Sub

    Public Sub ClearPregnancyOutcomes()
        ' Iterates a ToList snapshot because RemovePregnancyOutcome removes from the same list,
        ' and changing a List during For Each throws.
        For Each outcome As PregnancyOutcome In Me.PregnancyOutcomes.ToList
            RemovePregnancyOutcome(outcome)
        Next
    End Sub

    ''' <summary>
    ''' Writes straight to the store for the given ID; it does not change this instance's
    ''' WeightAtDeliveryInGrams.
    ''' </summary>
    Public Sub UpdatePregnancyWeightAtDelivery(ByVal PregnancyId As Integer, ByVal WeightAtDeliveryInGrams As Decimal)
        Dim ds As IFamilyDataService
        ds = DataServicesFactory.GetFamilyDataservice
        ds.UpdatePregnancyWeightAtDelivery(PregnancyId, WeightAtDeliveryInGrams)
    End Sub

    Public Function GetUnlinkedOutcomes() As List(Of PregnancyOutcome)
        ' OrElse tests for Nothing first, so the = 0 comparison only sees a value. Outcomes with
        ' ChildID 0 count as unlinked too.
        Return Me.PregnancyOutcomes.Where(Function(_Item) _Item.ChildID Is Nothing OrElse _Item.ChildID = 0).ToList
    End Function

    Public Function GetWomanLatestHeight() As Length
        Return (DataServicesFactory.GetCertificationDataService().GetWomanLatestHeight(Me.WomanID))

    End Function
    ''' <summary>
    ''' Finds children by a date-of-birth match with DeliveryDate, not by outcome links; returns
    ''' Nothing, not an empty list, when there is no delivery date.
    ''' </summary>
    Public Function GetChildsByDateOfDelivery() As List(Of Child)
        If (Me.DeliveryDate.HasValue = True) Then
            Dim df As IFamilyDataService
            df = DataServicesFactory.GetFamilyDataservice
            Return df.GetChildsByDOB(Me.DeliveryDate.Value)

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies into an existing pregnancy. Lookups go through their object properties so the
    ''' destination's IDs follow, and reading them here may resolve them from configuration. Because
    ''' ID is set first, reading Destination.PregnancyOutcomes may load stored outcomes, which are
    ''' then cleared. Outcomes are deep copied, and scanned documents are the same instances in the
    ''' destination's own list. The labor medication and condition lists are assigned, so both
    ''' pregnancies then share those list objects. The certification flags are copied through the
    ''' private fields, which the same class can reach.
    ''' </summary>
    Public Sub CopyValues(ByVal Destination As Pregnancy)
        With Destination
            .ID = Me.ID
            .LMP = Me.m_LMP
            .WomanID = Me.WomanID
            .LatestEDD = Me.m_LatestEDD
            .DeliveryDate = Me.m_DeliveryDate
            .MedicalHome = Me.MedicalHome

            .FirstPrenatalHealthcareVisit = Me.m_FirstPrenatalHealthcareVisit
            .LastSeenByPhysician = Me.m_LastSeenByPhysician
            .NumberOfHealthcareVisits = Me.m_NumberOfHealthcareVisits
            .PrePregnancyDietarySupplementCount = Me.m_PrePregnancyDietarySupplementCount
            .IsDietarySupplementTakenDuringPregnancy = Me.m_IsDietarySupplementTakenDuringPregnancy
            .DoesWomanSmoke = Me.DoesWomanSmoke
            .CigarettePrePregnancy = Me.CigarettePrePregnancy
            .CigarettePrenatalFirstTrimester = Me.CigarettePrenatalFirstTrimester
            .CigarettePrenatalSecondTrimester = Me.CigarettePrenatalSecondTrimester
            .CigaretteLastTrimester = Me.CigaretteLastTrimester
            .CigarettePostpartum = Me.CigarettePostpartum
            .DrinksLastTrimester = Me.DrinksLastTrimester
            .DrinksPrePregnancy = Me.DrinksPrePregnancy
            .Gravida = Me.m_Gravida
            .Para = Me.m_Para
            .InfantFetusCount = Me.m_InfantFetusCount
            .PrePregnancyBMI = Me.m_PrePregnancyBMI
            .IsWicPregnancy = Me.m_IsWicPregnancy
            .ProofOfPregnancy = Me.ProofOfPregnancy
            ' Goes through the Weight property, so the destination stores the same grams value as
            ' the source.
            .PrePregnancyWeight = Me.PrePregnancyWeight
            .WeightAtDeliveryInGrams = Me.WeightAtDeliveryInGrams
            .IsCurrentlyBreastFeeding = Me.IsCurrentlyBreastFeeding
            .CommentThreadID = Me.CommentThreadID
            .IsLockedAfterCertification = Me.IsLockedAfterCertification
            .OnlineApplicantStatus = Me.OnlineApplicantStatus
            .PregnancyOutcomes.Clear()
            For Each outcome In Me.PregnancyOutcomes
                Dim dpOutcome As New PregnancyOutcome
                outcome.CopyValues(dpOutcome)
                .PregnancyOutcomes.Add(dpOutcome)
            Next
            .ScannedDocuments.Clear()
            For Each doc In Me.ScannedDocuments
                .ScannedDocuments.Add(doc)
            Next
            .PregnancyLaborMedications.Clear()
            .PregnancyLaborMedications = Me.PregnancyLaborMedications
            .WomanMedicalHealthConditions.Clear()
            .WomanMedicalHealthConditions = Me.WomanMedicalHealthConditions
            .WomanPregnancyInducedHealthConditions.Clear()
            .WomanPregnancyInducedHealthConditions = Me.WomanPregnancyInducedHealthConditions
            .m_IsWomanCertifiedWithMyID = Me.m_IsWomanCertifiedWithMyID
            .m_IsWomanTemporarilyCertifiedWithMyID = Me.m_IsWomanTemporarilyCertifiedWithMyID
        End With
    End Sub
#End Region

End Class
