' Builds one family's food instrument issuance view and keeps the prepared food instruments'
' per-month aggregations in step with which members are selected and eligible. The constructor
' copies the prepared instruments, builds month headers, and runs Initialize. Initialize decides
' whether a fourth issuance month is allowed, attaches prescriptions and their messages, links
' mothers and infants into participant relationships, flags restrictions, and wraps each member in
' a FoodInstrumentIssuanceHelper. After that, the Update overloads, SetIsSelected and selection
' propagation all end in UpdateFamilyIssuanceAggregation. That method clears every instrument's
' aggregation list and refills it from GetMonthlyFoodIssuanceMembers. Shared state that links
' these steps includes m_ParticipantRelationships, m_AllowFourthMonthOfIssuance, the start and end
' month indexes, and the warning and expired-documentation message properties.
Imports System.Linq.Enumerable 
Public Class FamilyAggregationHelper
    ''' <summary>
    ''' Set by UpdateIssuanceMonthStartandEndIndex: 0 normally, 1 when a fourth issuance month is
    ''' allowed; Initialize starts each woman's month loop from this value.
    ''' </summary>
    Private m_StartIssuanceMonthIndex As Integer
    ''' <summary>
    ''' Set by UpdateIssuanceMonthStartandEndIndex to Count - 2, or Count - 1 with a fourth month;
    ''' AddFoodPrescriptions checks expired medical documentation only for prescription positions up
    ''' to this value.
    ''' </summary>
    Private m_EndIssuanceMonthIndex As Integer

    ''' <summary>
    ''' The public setter stores the value without recomputing anything, and
    ''' UpdateIssuanceMonthStartandEndIndex overwrites it whenever AllowFourthMonthOfIssuance is
    ''' assigned.
    ''' </summary>
    Property StartIssuanceMonthIndex As Integer
        Get
            Return m_StartIssuanceMonthIndex
        End Get
        Set(value As Integer)
            m_StartIssuanceMonthIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Like the start index, a value set here lasts only until the next recalculation, and it
    ''' changes which prescriptions later AddFoodPrescriptions calls check for expired
    ''' documentation.
    ''' </summary>
    Property EndIssuanceMonthIndex As Integer
        Get
            Return m_EndIssuanceMonthIndex
        End Get
        Set(value As Integer)
            m_EndIssuanceMonthIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until Initialize assigns the finished helper list, so the cascading setters
    ''' test for Nothing, while readers through FoodIssuanceMembers rely on construction having
    ''' completed.
    ''' </summary>
    Private m_FoodIssuanceMembers As IList(Of FoodInstrumentIssuanceHelper)


    ''' <summary>
    ''' Only Initialize replaces the list (private setter); the Update overloads change the helpers
    ''' in place.
    ''' </summary>
    Property FoodIssuanceMembers As IList(Of FoodInstrumentIssuanceHelper)

        Get
            Return m_FoodIssuanceMembers
        End Get
        Private Set(value As IList(Of FoodInstrumentIssuanceHelper))
            m_FoodIssuanceMembers = value
        End Set
    End Property

    ''' <summary>
    ''' The prepared instruments must be set before the headers and Initialize read them, and
    ''' Initialize must build FoodIssuanceMembers before aggregation and selection use them.
    ''' PreparedFoodInstruments and ParticipationMonths must each hold at least one entry, because
    ''' Initialize reads the first of each.
    ''' </summary>
    Public Sub New(ByVal FoodIssuanceMembers As IList(Of FoodInstrumentIssuance), _
                            ByVal PreparedFoodInstruments As IList(Of PrepareFoodInstument), _
                            ByVal Participations As IList(Of Participation), _
                            ByVal DelayedSignatureParticipations As IList(Of DelayedSignatureParticipation), _
                            ByVal ParticipationMonths As IList(Of ParticipationMonth), _
                            ByVal FoodPrescriptions As List(Of Tuple(Of Date, FoodPrescription)), _
                            Optional ByVal IsAutoBenefits As Boolean = False, _
                            Optional ByVal AutoBenefitsIssuanceFrequency As Integer = 0)

        ' Both auto-benefits fields are stored before Initialize, because Initialize reads them to
        ' compute the family issuance frequency and aggregation reads IsAutoBenefits.
        m_AutoBenefitsIssuanceFrequency = AutoBenefitsIssuanceFrequency
        m_IsAutoBenefits = IsAutoBenefits
        ' The instruments are copied into a new collection before the headers and Initialize read
        ' m_PreparedFoodInstruments, so the caller's list is never modified by this class.
        m_PreparedFoodInstruments = New ObjectModel.ObservableCollection(Of PrepareFoodInstument)(PreparedFoodInstruments)
        UpdateIssuanceMonthHeaders()
        ' Initialize also assigns AllowFourthMonthOfIssuance, whose setter recomputes the start
        ' and end indexes, so those indexes are current before AddFoodPrescriptions reads
        ' EndIssuanceMonthIndex.
        Initialize(FoodIssuanceMembers, Participations, DelayedSignatureParticipations, ParticipationMonths, FoodPrescriptions)
        UpdateFamilyIssuanceAggregation() 'to include adult household members who either are incapacitate or checkin at farmers market which makes them "selected"


        ' Derives the family-level IsSelected from the enabled members; Initialize already does
        ' this when relationships exist, and this call covers families without any.
        UpdateSelection()


        ' Recomputes the indexes from the final fourth-month flag and the copied instrument count.
        UpdateIssuanceMonthStartandEndIndex()

    End Sub

    Event OnFamilyAggregationUpdate(ByVal KeepWizard As Boolean)


    Private m_AllowFourthMonthOfIssuance As Boolean
    Private m_ShowFourthMonthOfIssuance As Boolean
    ''' <summary>
    ''' Switches GetMonthlyFoodIssuanceMembers to the auto-benefits filter and makes Initialize use
    ''' m_AutoBenefitsIssuanceFrequency instead of the first member's frequency.
    ''' </summary>
    Private m_IsAutoBenefits As Boolean
    Private m_AutoBenefitsIssuanceFrequency As Integer

    ''' <summary>
    ''' Set at construction when every certified member has issuance in the first participation month,
    ''' the family was not issued today and the first month's LDTU, less NumberOfDaysPriorToFDTS, is
    ''' before today. Issuance then covers months 1 to 3 instead of 0 to 2.
    ''' </summary>
    Public Property AllowFourthMonthOfIssuance As Boolean
        Get
            Return m_AllowFourthMonthOfIssuance
        End Get
        Set(value As Boolean)
            m_AllowFourthMonthOfIssuance = value
            ' Every assignment, including the up to three made in Initialize, immediately moves
            ' the start and end month indexes to match the new flag.
            UpdateIssuanceMonthStartandEndIndex()
        End Set
    End Property
    Public ParticipantRelationshipBeginsInMonthX As Integer

    ''' <summary>
    ''' Each pair is (member whose selection drives, member who follows): (mother, fully breastfed
    ''' infant) for the vulnerable exception, and (infant, mother) for a fully formula fed infant.
    ''' </summary>
    Private m_ParticipantRelationships As IList(Of KeyValuePair(Of Integer, Integer))

    Public Property ParticipantRelationships As IList(Of KeyValuePair(Of Integer, Integer))
        Get
            ' Lazy creation lets Initialize call Add without a Nothing check; code that reads
            ' m_ParticipantRelationships directly still finds Nothing if the property was never
            ' touched.
            If m_ParticipantRelationships Is Nothing Then
                m_ParticipantRelationships = New List(Of KeyValuePair(Of Integer, Integer))
            End If
            Return m_ParticipantRelationships
        End Get
        Set(ByVal value As IList(Of KeyValuePair(Of Integer, Integer)))
            m_ParticipantRelationships = value
        End Set
    End Property

    Private m_IsNotRestricted As Boolean

    Property IsNotRestricted As Boolean
        Get
            Return m_IsNotRestricted
        End Get
        Set(value As Boolean)
            m_IsNotRestricted = value
            ' Pushes the flag into every member's IsEnable; during construction
            ' m_FoodIssuanceMembers is still Nothing, so there only the flag changes and
            ' per-helper IsRestricted carries the restriction.
            SetIsNotRestricted(value)
        End Set
    End Property

    ''' <summary>
    ''' Initialize overwrites this for each contradiction it finds, so only the last woman and month
    ''' checked with a mismatch is reported.
    ''' </summary>
    Public Property WarningOrRestrictionMessage As String

    Public Property WarningOrRestrictionHeader As String

    ''' <summary>
    ''' AddFoodPrescriptions sets this once, to the first problem found, and does not reset it
    ''' afterwards, so later calls (including Update) keep the earlier header.
    ''' </summary>
    Public Property ExpiredMedicalDocumentationHeader As String

    ''' <summary>
    ''' Accumulates newline-separated lines across members and calls to AddFoodPrescriptions; it is
    ''' never cleared in this class.
    ''' </summary>
    Public Property ExpiredMedicalDocumentationMessage As String

    Private m_IsSelected As Boolean

    Property IsSelected As Boolean
        Get
            Return m_IsSelected
        End Get
        Set(value As Boolean)
            ' Delegates to SetIsSelected, which cascades to eligible members and re-aggregates.
            SetIsSelected(value)
        End Set
    End Property


    'saving for Audit
    Private m_PreparedFoodInstrumentsAfterDistribution As IList(Of PrepareFoodInstument)
    Property PreparedFoodInstrumentsAfterDistribution As IList(Of PrepareFoodInstument)
        Get
            ' Created lazily so readers get an empty list instead of Nothing.
            If m_PreparedFoodInstrumentsAfterDistribution Is Nothing Then
                m_PreparedFoodInstrumentsAfterDistribution = New List(Of PrepareFoodInstument)
            End If
            Return m_PreparedFoodInstrumentsAfterDistribution
        End Get
        Set(value As IList(Of PrepareFoodInstument))
            m_PreparedFoodInstrumentsAfterDistribution = value
        End Set
    End Property

    Private m_PreparedFoodInstruments As ObjectModel.ObservableCollection(Of PrepareFoodInstument)


    Property PreparedFoodInstruments As ObjectModel.ObservableCollection(Of PrepareFoodInstument)
        Get
            Return m_PreparedFoodInstruments
        End Get
        Private Set(value As ObjectModel.ObservableCollection(Of PrepareFoodInstument))
            m_PreparedFoodInstruments = value
        End Set
    End Property

    Private Sub UpdateIssuanceMonthHeaders()
        ' With no instruments, the existing headers are left as they are rather than cleared.
        If m_PreparedFoodInstruments.Count > 0 Then
            Dim participationmonth As ParticipationMonth
            ' The header sequence starts at the participation month that contains the first
            ' instrument's LDTU, not at the FDTU.
            participationmonth = ParticipationMonth.GetParticipationMonth(m_PreparedFoodInstruments(0).LDTU)
            Dim StartIssuanceDate As Date = participationmonth.StartDate
            IssuanceMonthHeaders.Clear()
            For I = 0 To m_PreparedFoodInstruments.Count - 1
                ' One abbreviated month name per instrument counting forward from that month's
                ' start, for example four instruments from a month starting in March give Mar,
                ' Apr, May, Jun; "MMM" follows the current culture.
                IssuanceMonthHeaders.Add(StartIssuanceDate.AddMonths(I).ToString("MMM"))
            Next
        End If
    End Sub

    Private m_IssuanceMonthHeaders As ObjectModel.ObservableCollection(Of String)
    Property IssuanceMonthHeaders As ObjectModel.ObservableCollection(Of String)
        Get
            If m_IssuanceMonthHeaders Is Nothing Then
                m_IssuanceMonthHeaders = New ObjectModel.ObservableCollection(Of String)
            End If
            Return m_IssuanceMonthHeaders
        End Get
        Set(value As ObjectModel.ObservableCollection(Of String))
            m_IssuanceMonthHeaders = value
        End Set
    End Property


    Public ReadOnly Property ParticipantGridHeader As String
        Get
            ' AndAlso short-circuits, so the DirectCast to Child runs only after Count = 1 and
            ' IsChild have both held.
            If FoodIssuanceMembers.Count = 1 AndAlso FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual.IsChild AndAlso (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).IsFosterChild Then
                Return "Foster Child"
            Else
                Return "Family Issuance Members"
            End If
        End Get
    End Property

    Private m_IsAttended As Boolean

    Public ReadOnly Property IsFosterChild As Boolean
        Get
            ' Same single-member foster child test as ParticipantGridHeader; FosterChild and the
            ' name properties below depend on it.
            Return FoodIssuanceMembers.Count = 1 AndAlso FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual.IsChild AndAlso (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).IsFosterChild
        End Get
    End Property


    Public ReadOnly Property FosterChild As Individual
        Get
            ' Nothing whenever the family is not a single foster child.
            Return If(Me.IsFosterChild, Me.FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Nothing)
        End Get
    End Property


    Public ReadOnly Property FosterChildName As String
        Get
            ' The foster child name properties return String.Empty instead of Nothing when the
            ' test fails.
            If FoodIssuanceMembers.Count = 1 AndAlso FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual.IsChild AndAlso (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).IsFosterChild Then
                Return (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).FullName
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property FosterChildFirstName As String
        Get
            If FoodIssuanceMembers.Count = 1 AndAlso FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual.IsChild AndAlso (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).IsFosterChild Then
                Return (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).FirstNameMiddleInitial
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property FosterChildLastName As String
        Get
            If FoodIssuanceMembers.Count = 1 AndAlso FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual.IsChild AndAlso (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).IsFosterChild Then
                Return (DirectCast(FoodIssuanceMembers(0).FoodInstrumentIssuance.Individual, Child)).LastName
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Property IsAttended As Boolean
        Get
            Return m_IsAttended
        End Get
        Set(value As Boolean)
            ' The family flag is stored even when no members exist; members with IsAttendedEnabled
            ' False keep their own value, and no aggregation is rerun.
            m_IsAttended = value
            If (Not m_FoodIssuanceMembers Is Nothing) AndAlso (Not m_FoodIssuanceMembers.Count = 0) Then
                For Each _Member In m_FoodIssuanceMembers
                    If _Member.IsAttendedEnabled Then
                        ' The member setter is called only when its value actually differs.
                        If Not _Member.IsAttended = value Then
                            _Member.IsAttended = value
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    Private m_IsAttendedEnabled As Boolean

    Property IsAttendedEnabled As Boolean
        Get
            Return m_IsAttendedEnabled
        End Get
        Set(value As Boolean)
            m_IsAttendedEnabled = value
        End Set
    End Property

    Public Property ShowFourthMonthOfIssuance As Boolean
        Get
            Return m_ShowFourthMonthOfIssuance
        End Get
        Set(value As Boolean)
            ' Unlike AllowFourthMonthOfIssuance, this setter leaves the start and end indexes
            ' unchanged.
            m_ShowFourthMonthOfIssuance = value
        End Set
    End Property

    Public Property IsAutoBenefits As Boolean
        Get
            Return m_IsAutoBenefits
        End Get
        Set(value As Boolean)
            ' Neither auto-benefits setter re-aggregates; callers need
            ' UpdateFamilyIssuanceAggregation for the change to reach the instruments.
            m_IsAutoBenefits = value
        End Set
    End Property
    Public Property AutoBenefitsIssuanceFrequency As Integer
        Get
            Return m_AutoBenefitsIssuanceFrequency
        End Get
        Set(value As Integer)
            m_AutoBenefitsIssuanceFrequency = value
        End Set
    End Property

    Public Sub Update(ByVal PreparedFoodInstruments As IList(Of PrepareFoodInstument), _
                      ByVal ParticipationMonths As IList(Of ParticipationMonth), ByVal FirstBenefitProration As ProrationRule, _
                      ByVal FoodPrescriptions As List(Of Tuple(Of Date, FoodPrescription)))
        'update the monthly cash value
        Me.PreparedFoodInstruments = New ObjectModel.ObservableCollection(Of PrepareFoodInstument)(PreparedFoodInstruments)
        ' Headers are rebuilt from the new instruments, but AllowFourthMonthOfIssuance and the
        ' start and end indexes are not recomputed here.
        UpdateIssuanceMonthHeaders()
        For Each _Item In FoodIssuanceMembers
            ' Clearing first keeps repeated Updates from stacking duplicate prescriptions; the
            ' expired-documentation messages are not cleared, so re-added prescriptions append
            ' their lines again.
            _Item.FoodInstrumentIssuance.ClearFoodPrescriptions()
            AddFoodPrescriptions(_Item.FoodInstrumentIssuance, FoodPrescriptions)
            ' The helper receives the caller's list, while this class keeps its own
            ' ObservableCollection copy.
            _Item.Update(PreparedFoodInstruments, ParticipationMonths, FirstBenefitProration)
        Next

        UpdateFamilyIssuanceAggregation()
    End Sub

    Public Sub Update(ByVal IssuanceFreequency As Lookup.IssuanceFrequency)
        For Each _Item In FoodIssuanceMembers
            ' Every member receives the same IssuanceFrequency object, whose NumberOfMonths then
            ' decides which months GetMonthlyFoodIssuanceMembers includes them in.
            _Item.IssuanceFrequency = IssuanceFreequency
        Next
        UpdateFamilyIssuanceAggregation()
    End Sub

    Public Sub Update(ByVal Participations As IList(Of Participation))
        For Each _Member In FoodIssuanceMembers
            ' Participations are matched by IndividualID only, with deleted rows kept, unlike the
            ' dyad lists in Initialize, which exclude deleted rows.
            _Member.FoodInstrumentParticipations = (From Participation In Participations Where Participation.IndividualID = _Member.FoodInstrumentIssuance.Individual.ID).ToList
        Next

        UpdateFamilyIssuanceAggregation()
    End Sub

    Public Sub Update(ByVal DelayedSignatureParticipations As IList(Of DelayedSignatureParticipation))
        For Each _Member In FoodIssuanceMembers
            ' Each member gets only its own delayed-signature rows before the family is
            ' re-aggregated.
            _Member.DelayedSignatureParticipations = (From Participation In DelayedSignatureParticipations Where Participation.IndividualID = _Member.FoodInstrumentIssuance.Individual.ID).ToList
        Next
        UpdateFamilyIssuanceAggregation()
    End Sub

    ''' <summary>
    ''' Returns the issuance records for instrument month Index, taking only members that are
    ''' selected and eligible for that month and, unless auto-benefits apply, whose issuance
    ''' frequency still covers that month.
    ''' </summary>
    Public Function GetMonthlyFoodIssuanceMembers(ByVal Index As Integer) As IList(Of FoodInstrumentIssuance)

        Dim MonthlyFoodIssuanceMembers As New List(Of FoodInstrumentIssuance)
        Dim FoodIssuanceMembersHelper As IList(Of FoodInstrumentIssuanceHelper)
        If IsAutoBenefits Then
            FoodIssuanceMembersHelper = (From _Member In m_FoodIssuanceMembers Where _Member.IsSelected AndAlso _Member.IsEligibleForIssuanceMonthBenefits(Index) Select _Member).ToList
            If FoodIssuanceMembersHelper.Count > 0 AndAlso FoodIssuanceMembersHelper.Count = 1 Then
                ' Only when exactly one member qualifies, that member's
                ' IssuanceFrequency.NumberOfMonths is overwritten with the auto-benefits
                ' frequency, plus one with a fourth month; the change persists on the shared
                ' frequency object.
                FoodIssuanceMembersHelper(0).IssuanceFrequency.NumberOfMonths = AutoBenefitsIssuanceFrequency
                If m_AllowFourthMonthOfIssuance Then
                    FoodIssuanceMembersHelper(0).IssuanceFrequency.NumberOfMonths = AutoBenefitsIssuanceFrequency + 1
                End If
            End If
        Else
            If m_AllowFourthMonthOfIssuance Then
                ' With a fourth month, months run from 1, so NumberOfMonths 3 keeps the member for
                ' Index 1, 2 and 3 (3 is not less than 3).
                FoodIssuanceMembersHelper = (From _Member In m_FoodIssuanceMembers Where _Member.IsSelected AndAlso _Member.IsEligibleForIssuanceMonthBenefits(Index) AndAlso Not _Member.IssuanceFrequency.NumberOfMonths < Index Select _Member).ToList
            Else
                ' Without a fourth month, NumberOfMonths 3 keeps Index 0, 1 and 2 and drops Index
                ' 3, because 3 < 3 + 1.
                FoodIssuanceMembersHelper = (From _Member In m_FoodIssuanceMembers Where _Member.IsSelected AndAlso _Member.IsEligibleForIssuanceMonthBenefits(Index) AndAlso Not _Member.IssuanceFrequency.NumberOfMonths < (Index + 1) Select _Member).ToList
            End If
        End If
        For Each _Member In FoodIssuanceMembersHelper
            ' The helper-level dyad flags are copied onto the issuance record just before it is
            ' returned, so aggregation sees values decided in Initialize.
            _Member.FoodInstrumentIssuance.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood = _Member.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood
            _Member.FoodInstrumentIssuance.ParticipantRelationshipBeginsInMonthX = _Member.ParticipantRelationshipBeginsInMonthX
            _Member.FoodInstrumentIssuance.IsNotLinkedToInfant = _Member.IsNotLinkedToInfant
            MonthlyFoodIssuanceMembers.Add(_Member.FoodInstrumentIssuance)
        Next
        Return MonthlyFoodIssuanceMembers
    End Function

    ''' <summary>
    ''' Sets the family flag without calling UpdateSelection, then re-aggregates after cascading.
    ''' </summary>
    Public Sub SetIsSelected(ByVal Value As Boolean)
        m_IsSelected = Value
        If (Not m_FoodIssuanceMembers Is Nothing) AndAlso (Not m_FoodIssuanceMembers.Count = 0) Then
            For Each _Item In m_FoodIssuanceMembers
                ' Or evaluates all three tests; fully breastfed infants and fully formula feeding
                ' women follow the family selection even when disabled as relationship followers.
                If (_Item.IsEnable Or _Item.IsFullyBreastFedInfant) Or _Item.IsFullyFormulaFeedingWoman Then
                    If Not _Item.IsSelected = Value Then
                        ' The member is only touched when its selection differs from the new
                        ' value.
                        _Item.SetIsSelected(Value)
                    End If
                End If
            Next
        End If
        UpdateFamilyIssuanceAggregation()
    End Sub

    ''' <summary>
    ''' Does not re-aggregate; members' IsEnable values from the relationship rule in Initialize are
    ''' overwritten with Value here.
    ''' </summary>
    Public Sub SetIsNotRestricted(ByVal Value As Boolean)
        If (Not m_FoodIssuanceMembers Is Nothing) AndAlso (Not m_FoodIssuanceMembers.Count = 0) Then
            For Each _Item In m_FoodIssuanceMembers
                If Not _Item.IsEnable = Value Then
                    _Item.IsEnable = Value
                    If Not Value Then
                        ' Disabling also deselects, but enabling again does not restore the
                        ' earlier selection.
                        _Item.SetIsSelected(False)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stores the family flag only, without cascading to members as the IsAttended setter does.
    ''' </summary>
    Public Sub SetIsAttended(ByVal Value As Boolean)
        m_IsAttended = Value
    End Sub

    ''' <summary>
    ''' Adds this member's prescriptions to its issuance and appends any inactive-subcategory,
    ''' expired-documentation or zero-max-quantity notices to the ExpiredMedicalDocumentation header
    ''' and message.
    ''' </summary>
    Private Sub AddFoodPrescriptions(ByVal FoodIssuanceMember As FoodInstrumentIssuance, ByVal FoodPrescriptions As List(Of Tuple(Of Date, FoodPrescription)))
        ' Counts this member's prescriptions in list order, not instrument months, for comparison
        ' with EndIssuanceMonthIndex.
        Dim index As Integer = 0
        ' List.FindAll returns an empty list when nothing matches, so a member without
        ' prescriptions adds nothing.
        Dim Prescriptions As List(Of Tuple(Of Date, FoodPrescription)) = FoodPrescriptions.FindAll(Function(e) e.Item2.IndividualID = FoodIssuanceMember.Individual.ID)
        If (Not Prescriptions Is Nothing) AndAlso (Not Prescriptions.Count = 0) Then
            For Each _Prescription In Prescriptions
                FoodIssuanceMember.AddFoodPrescription(_Prescription.Item1, _Prescription.Item2)
                For Each _FoodPrescriptionDetail In _Prescription.Item2.GetFoodPrescriptionDetails
                    ' Each prescribed subcategory inactive on the FDTS is reported, but only while
                    ' the certification's effective end date is later than that FDTS.
                    If Not (_FoodPrescriptionDetail.FoodSubcategory.GetIsActive(_Prescription.Item1)) Then
                        If Not (FoodIssuanceMember.Certification Is Nothing) Then
                            If (FoodIssuanceMember.Certification.TheEffectiveEndDate > _Prescription.Item1) Then
                                ' The first notice sets the header and replaces the message; later
                                ' notices append, even under a header set by a different kind of
                                ' check.
                                If ExpiredMedicalDocumentationHeader Is Nothing Then
                                    ExpiredMedicalDocumentationHeader = "Prescribed Foods are Inactive"
                                    ExpiredMedicalDocumentationMessage = FoodIssuanceMember.Individual.FullName & " has a Food Prescription for a Food Subcategory, " & _FoodPrescriptionDetail.FoodSubcategory.Description & ", that is no longer active for the FDTS of " & _Prescription.Item1.ToShortDateString & "."
                                Else
                                    ' A full-name search in the message decides whether this
                                    ' person is new (full sentence) or already listed ("Also ..."
                                    ' line).
                                    If ExpiredMedicalDocumentationMessage.IndexOf(FoodIssuanceMember.Individual.FullName) < 0 Then
                                        ExpiredMedicalDocumentationMessage &= ControlChars.NewLine & FoodIssuanceMember.Individual.FullName & " has a Food Prescription for a Food Subcategory, " & _FoodPrescriptionDetail.FoodSubcategory.Description & ", that is no longer active for the FDTS of " & _Prescription.Item1.ToShortDateString & "."
                                    Else
                                        ExpiredMedicalDocumentationMessage &= ControlChars.NewLine & "Also a Food Prescription for a Food Subcategory, " & _FoodPrescriptionDetail.FoodSubcategory.Description & ", that is no longer active for the FDTS of " & _Prescription.Item1.ToShortDateString & "."
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' With EndIssuanceMonthIndex 2, only prescriptions at positions 0 to 2 are checked
                ' for expired documentation; with a single instrument and no fourth month the
                ' index is -1 and none are.
                If Not (index > Me.EndIssuanceMonthIndex) Then
                    ' Expired documentation is reported only for prescriptions that do have a max
                    ' quantity set.
                    If Not _Prescription.Item2.HasNoMaxQuantitySet AndAlso _Prescription.Item2.IsExpiredMedicalDocumentation Then
                        If (Not FoodIssuanceMember.Certification Is Nothing) Then
                            If (FoodIssuanceMember.Certification.TheEffectiveEndDate > _Prescription.Item1) Then
                                If ExpiredMedicalDocumentationHeader Is Nothing Then ExpiredMedicalDocumentationHeader = "Expired Medical Documentation"
                                ' Each expired-documentation line embeds a newline and ends with
                                ' "#".
                                Dim MedicalDocumentationLine As String = FoodIssuanceMember.Individual.FullName & " has expired Medical Documentation " & ControlChars.NewLine & "for the Food Instrument with the FDTS of " & _Prescription.Item1.ToShortDateString & "." & "#"
                                ' A blank or missing message is replaced; otherwise the line is
                                ' appended after a newline.
                                If String.IsNullOrWhiteSpace(ExpiredMedicalDocumentationMessage) Then
                                    ExpiredMedicalDocumentationMessage = MedicalDocumentationLine
                                Else
                                    ExpiredMedicalDocumentationMessage &= ControlChars.NewLine & MedicalDocumentationLine
                                End If
                            End If
                        End If

                    End If
                End If
                ' The zero-max-quantity check runs only while no header exists from any earlier
                ' notice, so it reports only when nothing else has been reported.
                If ExpiredMedicalDocumentationHeader Is Nothing Then
                    If _Prescription.Item2.HasNoMaxQuantitySet Then
                        If (Not FoodIssuanceMember.Certification Is Nothing) Then
                            If (FoodIssuanceMember.Certification.TheEffectiveEndDate > _Prescription.Item1) Then
                                If ExpiredMedicalDocumentationHeader Is Nothing Then
                                    ExpiredMedicalDocumentationHeader = "Invalid Food Prescription"
                                    ExpiredMedicalDocumentationMessage = FoodIssuanceMember.Individual.FullName & " has a Food Prescription with a Category Max Quantity set to zero with the FDTS of " & _Prescription.Item1.ToShortDateString & "."
                                Else
                                    If ExpiredMedicalDocumentationMessage.IndexOf(FoodIssuanceMember.Individual.FullName) < 0 Then
                                        ExpiredMedicalDocumentationMessage &= ControlChars.NewLine & FoodIssuanceMember.Individual.FullName & " has a Food Instrument with a Category Max Quantity set to zero with the FDTS of " & _Prescription.Item1.ToShortDateString
                                    Else
                                        ExpiredMedicalDocumentationMessage &= ControlChars.NewLine & "and the FDTS of " & _Prescription.Item1.ToShortDateString
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
                ' Advances once per prescription, whether or not any notice was added.
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' True only when at least one member has an active certification and every such member has an
    ''' undeleted participation in the first participation month; uncertified members are ignored,
    ''' and an empty family gives False.
    ''' </summary>
    Private Function AllCertifiedFamilyMembersIssuedToInMonth1(ByVal FamilyMembers As IList(Of FoodInstrumentIssuance), ByVal Participations As IList(Of Participation), ByVal ParticipationMonths As IList(Of ParticipationMonth)) As Boolean

        Dim CertifiedFamilyMembers As Integer = 0
        Dim FamilyMembersFIST As List(Of Participation)
        ' Month 1 is the first entry of ParticipationMonths, so an empty list fails here.
        Dim Month1ID As Integer = ParticipationMonths(0).ID
        For Each FoodIssuanceFamilyMember In FamilyMembers
            If (Not FoodIssuanceFamilyMember.Certification Is Nothing) AndAlso (FoodIssuanceFamilyMember.Certification.IsActive) Then
                FamilyMembersFIST = (From _Item In Participations Where _Item.IndividualID = FoodIssuanceFamilyMember.Individual.ID And Not _Item.IsDeleted And _Item.OperationalParticipationMonthID = Month1ID).ToList
                If (FamilyMembersFIST Is Nothing) OrElse (FamilyMembersFIST.Count = 0) Then
                    ' One certified member without a month-1 participation is enough to return
                    ' False; with two certified members who both have one, the count ends at 2 and
                    ' the result is True.
                    Return False
                End If
                CertifiedFamilyMembers += 1
            End If
        Next

        Return CertifiedFamilyMembers > 0
    End Function


    Private Function HasThisFamilyBeenIssuedToToday(ByVal Participations As IList(Of Participation)) As Boolean
        Dim IssuedToDateTime As Date = TormevoDate.Today.Date

        ' Any undeleted participation created at or after midnight of TormevoDate.Today counts,
        ' whichever member it belongs to.
        Dim TodaysIssuance = (From _Item In Participations Where Not _Item.IsDeleted And _Item.CreatedDate >= IssuedToDateTime)

        Return TodaysIssuance.Any
    End Function


    ''' <summary>
    ''' Returns (individual ID, formula given amount as Integer) pairs: one per distinct linked
    ''' infant that has a summary, or, when there are no linked infants, at most one for the woman.
    ''' </summary>
    Private Function GetLinkedInfantFormulas(ByVal FCC As FoodClassificationCalculation, ByVal WomanID As Integer, ByVal Summaries As List(Of FamilyFormulaAmountSummary), ByVal LinkedInfants As List(Of Child)) As List(Of Tuple(Of Integer, Integer))

        Dim LinkedInfantFormulaGivenAmountEnums As New List(Of Tuple(Of Integer, Integer))

        _YoungestLinkedChildDOB = Date.MaxValue

        ' Nothing inputs become empty lists, so a missing summary list yields an empty result
        ' rather than an exception.
        Dim FamilySummaries As List(Of FamilyFormulaAmountSummary) = If(Summaries, (New List(Of FamilyFormulaAmountSummary)))
        Dim _LinkedInfants As List(Of Child) = LinkedInfants


        If LinkedInfants Is Nothing Then
            _LinkedInfants = New List(Of Child)
        End If

        Dim LinkedInfantIDs As List(Of Integer) = (From c As Child In _LinkedInfants Select c.ID).Distinct.ToList
        ' Any(Of T) is Enumerable.Any called unqualified through the Imports of
        ' System.Linq.Enumerable.
        If Any(Of Integer)(LinkedInfantIDs) Then
            For Each _LinkedInfantID As Integer In LinkedInfantIDs
                Dim InfantFormulaAmountSummary As FamilyFormulaAmountSummary = FamilySummaries.FirstOrDefault(Function(s) s.IndividualID = _LinkedInfantID AndAlso s.IsPrescribed)
                Dim InfantExpectedFormulaAmountSummary As FamilyFormulaAmountSummary = FamilySummaries.FirstOrDefault(Function(s) s.IndividualID = _LinkedInfantID AndAlso Not s.IsPrescribed)
                ' For an infant, a prescribed summary is preferred and the non-prescribed one is
                ' only a fallback.
                Dim FamilyFormulaAmountSummaryItem As FamilyFormulaAmountSummary = If(InfantFormulaAmountSummary, InfantExpectedFormulaAmountSummary)

                ' Infants with neither summary get no pair, which
                ' CreatePrescriptionContradictionMessage later treats as ID 0.
                If (Not FamilyFormulaAmountSummaryItem Is Nothing) AndAlso Not Any(Of Tuple(Of Integer, Integer))(LinkedInfantFormulaGivenAmountEnums, Function(i) i.Item1 = _LinkedInfantID) Then
                    Dim InfantFormulaGivenAmount As FormulaGivenAmountEnum = FCC.DetermineFormulaGivenAmountBasedOn(FamilyFormulaAmountSummaryItem.FormulaAmountInOunces, FamilyFormulaAmountSummaryItem.ctFoodAgeCategoryID, Nothing, -1)
                    LinkedInfantFormulaGivenAmountEnums.Add(New Tuple(Of Integer, Integer)(_LinkedInfantID, CInt(InfantFormulaGivenAmount)))
                End If
            Next
        End If


        If Not Any(Of Integer)(LinkedInfantIDs) Then
            Dim MomsFormulaAmountSummary As FamilyFormulaAmountSummary = FamilySummaries.FirstOrDefault(Function(s) s.IndividualID = WomanID AndAlso s.IsPrescribed)
            Dim MomsExpectedFormulaAmountSummary As FamilyFormulaAmountSummary = FamilySummaries.FirstOrDefault(Function(s) s.IndividualID = WomanID AndAlso Not s.IsPrescribed)
            ' For the woman the order is reversed: her non-prescribed summary is preferred over
            ' the prescribed one.
            Dim MomsFamilyFormulaAmountSummaryItem As FamilyFormulaAmountSummary = If(MomsExpectedFormulaAmountSummary, MomsFormulaAmountSummary)

            If (Not MomsFamilyFormulaAmountSummaryItem Is Nothing) AndAlso Not Any(Of Tuple(Of Integer, Integer))(LinkedInfantFormulaGivenAmountEnums, Function(i) i.Item1 = WomanID) Then
                Dim MomsFormulaGivenAmount As FormulaGivenAmountEnum = FCC.DetermineFormulaGivenAmountBasedOn(MomsFamilyFormulaAmountSummaryItem.FormulaAmountInOunces, MomsFamilyFormulaAmountSummaryItem.ctFoodAgeCategoryID, Nothing, -1)
                LinkedInfantFormulaGivenAmountEnums.Add(New Tuple(Of Integer, Integer)(WomanID, CInt(MomsFormulaGivenAmount)))
            End If
        End If
        Return LinkedInfantFormulaGivenAmountEnums
    End Function

    Private _YoungestLinkedChildDOB As Date = Date.MaxValue

    Private Sub Initialize(ByVal FoodIssuanceMembers As IList(Of FoodInstrumentIssuance), _
                           ByVal Participations As IList(Of Participation), _
                           ByVal DelayedSignatureParticipations As IList(Of DelayedSignatureParticipation), _
                           ByVal ParticipationMonths As IList(Of ParticipationMonth), _
                           ByVal FoodPrescriptions As List(Of Tuple(Of Date, FoodPrescription)))


        ' The first of up to three assignments; each goes through the property setter, so the
        ' month indexes follow every change.
        AllowFourthMonthOfIssuance = AllCertifiedFamilyMembersIssuedToInMonth1(FoodIssuanceMembers, Participations, ParticipationMonths)


        ' A family with any issuance created today loses the fourth month.
        If HasThisFamilyBeenIssuedToToday(Participations) Then
            AllowFourthMonthOfIssuance = False
        End If
        'Issuances must be within a certain number of days prior to the FDTS  (could be 0 days)
        Dim NumberOfDaysPriorToStartOfFDTS As Integer = SystemConfiguration.Current.NumberOfDaysPriorToFDTS
        ' With the first LDTU on day 31 and NumberOfDaysPriorToFDTS 5, the proposed start is day
        ' 26; the fourth month stays allowed only if today is later than day 26, because the test
        ' is strict.
        Dim ProposedStartDate As Date = m_PreparedFoodInstruments(0).LDTU.AddDays(-NumberOfDaysPriorToStartOfFDTS)
        If Not (ProposedStartDate < TormevoDate.Today.Date) Then
            AllowFourthMonthOfIssuance = False
        End If
        ' The display flag starts equal to the final allow decision.
        ShowFourthMonthOfIssuance = m_AllowFourthMonthOfIssuance
        ' ICount is the instrument month index that the women loop walks, starting at 0, or 1 with
        ' a fourth month.
        Dim ICount As Integer = m_StartIssuanceMonthIndex


        Dim FamilyIssuanceFrequency As Integer = 0
        ' FoodIssuanceMembers here is the parameter, not the still-empty property.
        If FoodIssuanceMembers IsNot Nothing AndAlso FoodIssuanceMembers.Count > 0 Then
            Dim IssuanceFrequency As Integer = FoodIssuanceMembers(0).IssuanceFrequency.NumberOfMonths
            If IsAutoBenefits Then
                IssuanceFrequency = m_AutoBenefitsIssuanceFrequency
            End If
            If m_AllowFourthMonthOfIssuance Then
                ' The frequency is an exclusive upper bound for ICount: 3 months with a fourth
                ' month gives 4, so ICount runs 1 to 3; without it, 3, so ICount runs 0 to 2.
                FamilyIssuanceFrequency = (IssuanceFrequency) + 1
            Else
                FamilyIssuanceFrequency = (IssuanceFrequency)
            End If
        Else
            ' An empty family uses 1, and the loop below then has no members to run for.
            FamilyIssuanceFrequency = 1
        End If

        Dim LocalPersons As New List(Of FoodInstrumentIssuanceHelper)
        ' Resets the family restriction flag; Initialize runs only from the constructor, before
        ' m_FoodIssuanceMembers is assigned, so the setter's cascade does nothing here.
        IsNotRestricted = True

        For Each FoodIssuanceMember In FoodIssuanceMembers
            ' Each member's month walk restarts at the start index.
            ICount = m_StartIssuanceMonthIndex
            ' Prescriptions are attached before the helper is built and before
            ' RetrieveFoodPrescription is called for this member.
            AddFoodPrescriptions(FoodIssuanceMember, FoodPrescriptions)
            Dim _Participations As List(Of Participation) = (From _Item In Participations Where _Item.IndividualID = FoodIssuanceMember.Individual.ID).ToList
            Dim _DelayedSignatureParticipations As List(Of DelayedSignatureParticipation) = (From _Item In DelayedSignatureParticipations Where _Item.IndividualID = FoodIssuanceMember.Individual.ID).ToList
            ' Each helper receives only its own participations, the full prepared instrument list
            ' and the final fourth-month flag.
            Dim FoodInstrumentIssuanceHelper As New FoodInstrumentIssuanceHelper(FoodIssuanceMember, _Participations, _DelayedSignatureParticipations, PreparedFoodInstruments, ParticipationMonths, m_AllowFourthMonthOfIssuance)

            'Vulnerable Exception
            If FoodIssuanceMember.Individual.IsChild AndAlso FoodIssuanceMember.Individual.GetWICCategory = WicCategory.I AndAlso FoodPrescription.IsFullyBreastFedInfantWhoReceivesNoPackageButIsStillConsideredAParticipant(DirectCast(FoodIssuanceMember.Individual, Child), PreparedFoodInstruments(0).FDTU, FoodIssuanceMember.RetrieveFoodPrescription(PreparedFoodInstruments(0).FDTU)) Then
                ' For this infant case the dyad parent becomes the driving member: the (mother,
                ' infant) pair makes the infant follow the mother's selection, and the infant
                ' helper tracks the mother's undeleted participations.
                Dim MomsPerson As Woman = FoodPrescription.GetDyadParent(DirectCast(FoodIssuanceMember.Individual, Child))
                If Not (MomsPerson Is Nothing) Then
                    ParticipantRelationships.Add(New KeyValuePair(Of Integer, Integer)(MomsPerson.ID, FoodIssuanceMember.Individual.ID))
                    ' ICount still equals the start index here, so the infant's month is 0, or 1
                    ' with a fourth month, which keeps it enabled by the rule after the loop.
                    If FoodInstrumentIssuanceHelper.ParticipantRelationshipBeginsInMonthX = -1 Then
                        'This person is associated with mom's food instrument issuance
                        FoodInstrumentIssuanceHelper.ParticipantRelationshipBeginsInMonthX = ICount
                    End If
                    ' This flag lets SetIsSelected reach the infant even when the relationship
                    ' rule disables it.
                    FoodInstrumentIssuanceHelper.IsFullyBreastFedInfant = True
                    Dim _MomsDelayedSignatureParticipations As List(Of DelayedSignatureParticipation) = (From e In DelayedSignatureParticipations Where e.IndividualID = MomsPerson.ID).ToList
                    Dim _MomsParticipations As List(Of Participation) = (From e In Participations Where e.IndividualID = MomsPerson.ID AndAlso Not e.IsDeleted).ToList
                    FoodInstrumentIssuanceHelper.DyadDelayedSignatureParticipations = _MomsDelayedSignatureParticipations
                    FoodInstrumentIssuanceHelper.DyadParticipations = _MomsParticipations
                End If

            End If

            'Woomen must extend prescriptions if 6 month old infant get's too much formula for them because
            'They also didn't get a package
            If FoodIssuanceMember.Individual.IsWoman AndAlso Not (FoodIssuanceMember.Individual.WicStatus = WicStatus.T) Then
                ' Only women whose WicStatus is not T are walked month by month, and the loop
                ' stops early at the last prepared instrument.
                Dim Woman As Woman = DirectCast(FoodIssuanceMember.Individual, Woman)
                Do While (ICount < FamilyIssuanceFrequency) And (PreparedFoodInstruments.Count > ICount)
                    ' Each month is checked against the prescription in force on that instrument's
                    ' FDTU.
                    Dim Rxdate As Date = PreparedFoodInstruments(ICount).FDTU
                    Dim LinkedInfantsCount As Integer = 0
                    Dim FullyFormulaFedInfantCount As Integer = 0
                    Dim Month6InfantsCount As Integer = 0
                    Dim MomsPrescription As FoodPrescription = FoodIssuanceMember.RetrieveFoodPrescription(Rxdate)
                    ' Starts at NotApplicable and is combined from the linked infants' formula
                    ' amounts below.
                    Dim MomInfantsFormulaGivenAmount As FormulaGivenAmountEnum = FormulaGivenAmountEnum.NotApplicable


                    'Step 1 - Find all mother dyad relationships.
                    If Woman.WicCategory = WicCategory.P Or Woman.WicCategory = WicCategory.B Then
                        ' Only pregnant or breastfeeding categories (P or B) look up family
                        ' formula summaries, linked infants and their prescriptions for this
                        ' month.
                        Dim FCC As New FoodClassificationCalculation(FoodIssuanceMember.Individual, FoodIssuanceMember.Certification)
                        Dim FamilyFormulaAmountSummaries As List(Of FamilyFormulaAmountSummary) = FamilyFormulaAmountSummary.GetSummaries(Woman.FamilyID, Rxdate)
                        Dim LinkedInfants As List(Of Child) = FamilyFormulaAmountSummary.GetLinkedInfants(Woman.ID, FamilyFormulaAmountSummaries, Rxdate)
                        Dim LinkedFoodPrescriptions As List(Of FoodPrescription) = FamilyFormulaAmountSummary.GetLinkedFoodPrescriptions(Woman.ID, Rxdate, LinkedInfants)
                        Dim LinkedInfantFormulas As List(Of Tuple(Of Integer, Integer)) = GetLinkedInfantFormulas(FCC, Woman.ID, FamilyFormulaAmountSummaries, LinkedInfants)

                        For Each _Infant In LinkedInfants
                            If ((Not _Infant Is Nothing) AndAlso (Not _Infant.IsFosterChild)) And (_Infant.WicCategory = WicCategory.I) Then
                                LinkedInfantsCount += 1
                                Dim Infantpaperwork As FoodPrescription = (From p In LinkedFoodPrescriptions Where p.IndividualID = _Infant.ID).FirstOrDefault
                                If FoodPrescription.IsFullyFormulaFedInfantSuchThatMotherReceivesNoFood(Woman, _Infant, Rxdate, MomsPrescription, Infantpaperwork) Then
                                    ' The (infant, woman) pair makes the woman follow the infant's
                                    ' selection; her relationship month is the first month this
                                    ' holds, so month 0 disables her after the loop and a later
                                    ' month leaves her enabled.
                                    ParticipantRelationships.Add(New KeyValuePair(Of Integer, Integer)(_Infant.ID, Woman.ID))
                                    If FoodInstrumentIssuanceHelper.ParticipantRelationshipBeginsInMonthX = -1 Then
                                        'This person is associated with mom's food instrument issuance
                                        FoodInstrumentIssuanceHelper.ParticipantRelationshipBeginsInMonthX = ICount
                                    End If
                                    FullyFormulaFedInfantCount += 1

                                    Dim _InfantDelayedSignatureParticipations As List(Of DelayedSignatureParticipation) = (From e In DelayedSignatureParticipations Where e.IndividualID = _Infant.ID).ToList
                                    Dim _InfantParticipations As List(Of Participation) = (From e In Participations Where e.IndividualID = _Infant.ID AndAlso Not e.IsDeleted).ToList
                                    ' These dyad lists are overwritten by each qualifying infant,
                                    ' so the last one processed is kept.
                                    FoodInstrumentIssuanceHelper.DyadDelayedSignatureParticipations = _InfantDelayedSignatureParticipations
                                    FoodInstrumentIssuanceHelper.DyadParticipations = _InfantParticipations
                                    If FoodPrescription.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood(Woman, _Infant, Rxdate, MomsPrescription, Infantpaperwork) Then
                                        'True if Month 6 Infants (one per mom) get al they need and mom get's no food
                                        Month6InfantsCount += 1
                                    End If
                                End If
                            End If

                        Next
                        ' Recomputed every month, so the value from the last month walked remains.
                        FoodInstrumentIssuanceHelper.IsNotLinkedToInfant = (LinkedInfantsCount <= 0)

                        If Not Any(Of Child)(LinkedInfants) Then
                            If FoodPrescription.IsMom6MonthsPostPartumPrescribedFFFPackage(FoodIssuanceMember.Individual, Rxdate, MomsPrescription, FoodIssuanceMember.Certification) Then
                                ' With no linked infants, a mother six months postpartum on an FFF
                                ' package is flagged directly.
                                FoodInstrumentIssuanceHelper.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood = True
                            End If

                        Else
                            'True if Month 6 Infants (all) get al they need and mom get's no food
                            If Not FoodInstrumentIssuanceHelper.IsFullyFormulaFeedingWoman Then
                                ' Once True it stays True across months; any foster or non-I
                                ' linked infant keeps it False, because such infants never raise
                                ' FullyFormulaFedInfantCount.
                                FoodInstrumentIssuanceHelper.IsFullyFormulaFeedingWoman = (FullyFormulaFedInfantCount >= LinkedInfants.Count)
                            End If
                            If Not FoodInstrumentIssuanceHelper.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood Then
                                ' Same all-infants rule for the six-month case; for example, two
                                ' linked infants with only one qualifying give 1 >= 2, which is
                                ' False.
                                FoodInstrumentIssuanceHelper.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood = (Month6InfantsCount >= LinkedInfants.Count)
                            End If


                        End If

                        ' The dyad comparison needs both the mother's prescription for this month
                        ' and at least one linked infant.
                        If (Not MomsPrescription Is Nothing) AndAlso (Any(Of Child)(LinkedInfants)) Then


                            ' The combination does not depend on order: value 2 outranks 3, which
                            ' outranks 4, which outranks 5, and any other value leaves the result
                            ' unchanged.
                            For Each InfantFormulaAmount As Tuple(Of Integer, Integer) In LinkedInfantFormulas
                                Select Case InfantFormulaAmount.Item2
                                    Case 2
                                        'infant and agreeing mom
                                        MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.FullyBreastfed
                                    Case 3
                                        If Not MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.FullyBreastfed Then
                                            'infant and agreeing mom
                                            MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedLessThan50
                                        End If
                                    Case 4
                                        If MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.NotApplicable Or MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.FullyFormulaFed Then
                                            'infant and agreeing mom
                                            MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50
                                        End If
                                    Case 5
                                        If MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.NotApplicable Then
                                            'infant and agreeing mom
                                            MomInfantsFormulaGivenAmount = FormulaGivenAmountEnum.FullyFormulaFed
                                        End If
                                End Select

                            Next

                            ' Compares the infants' combined level with the mother's prescription:
                            ' some mismatches only set a warning message, while the others also
                            ' restrict the family and this helper.
                            Select Case MomInfantsFormulaGivenAmount
                                Case FormulaGivenAmountEnum.FullyBreastfed
                                    Select Case MomsPrescription.FoodClassification.ctFormulaGivenAmountID
                                        Case FormulaGivenAmountEnum.FullyFormulaFed, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50, FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50
                                            'Display warning only
                                            WarningOrRestrictionMessage = CreatePrescriptionContradictionMessage(MomsPrescription, Woman.FullName, LinkedInfants, LinkedFoodPrescriptions, LinkedInfantFormulas, True, Rxdate)
                                            WarningOrRestrictionHeader = "Dyad Prescription Warning"
                                    End Select
                                Case FormulaGivenAmountEnum.PartiallyBreastfedLessThan50
                                    Select Case MomsPrescription.FoodClassification.ctFormulaGivenAmountID
                                        Case FormulaGivenAmountEnum.FullyBreastfed
                                            'Restriction
                                            IsNotRestricted = False
                                            FoodInstrumentIssuanceHelper.IsRestricted = True
                                            WarningOrRestrictionMessage = CreatePrescriptionContradictionMessage(MomsPrescription, Woman.FullName, LinkedInfants, LinkedFoodPrescriptions, LinkedInfantFormulas, False, Rxdate)
                                            WarningOrRestrictionHeader = "Dyad Prescription Contradiction Notification"
                                        Case FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50, FormulaGivenAmountEnum.FullyFormulaFed
                                            'Warning only
                                            WarningOrRestrictionMessage = CreatePrescriptionContradictionMessage(MomsPrescription, Woman.FullName, LinkedInfants, LinkedFoodPrescriptions, LinkedInfantFormulas, True, Rxdate)
                                            WarningOrRestrictionHeader = "Dyad Prescription Warning"
                                    End Select
                                Case FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50
                                    Select Case MomsPrescription.FoodClassification.ctFormulaGivenAmountID
                                        Case FormulaGivenAmountEnum.FullyBreastfed, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50
                                            'Restriction
                                            IsNotRestricted = False
                                            FoodInstrumentIssuanceHelper.IsRestricted = True
                                            WarningOrRestrictionMessage = CreatePrescriptionContradictionMessage(MomsPrescription, Woman.FullName, LinkedInfants, LinkedFoodPrescriptions, LinkedInfantFormulas, False, Rxdate)
                                            WarningOrRestrictionHeader = "Dyad Prescription Contradiction Notification"
                                        Case FormulaGivenAmountEnum.FullyFormulaFed
                                            'Warning only
                                            WarningOrRestrictionMessage = CreatePrescriptionContradictionMessage(MomsPrescription, Woman.FullName, LinkedInfants, LinkedFoodPrescriptions, LinkedInfantFormulas, True, Rxdate)
                                            WarningOrRestrictionHeader = "Dyad Prescription Warning"
                                    End Select
                                Case FormulaGivenAmountEnum.FullyFormulaFed
                                    Select Case MomsPrescription.FoodClassification.ctFormulaGivenAmountID
                                        Case FormulaGivenAmountEnum.FullyBreastfed, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50, FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50
                                            'Restriction
                                            IsNotRestricted = False
                                            FoodInstrumentIssuanceHelper.IsRestricted = True
                                            WarningOrRestrictionMessage = CreatePrescriptionContradictionMessage(MomsPrescription, Woman.FullName, LinkedInfants, LinkedFoodPrescriptions, LinkedInfantFormulas, False, Rxdate)
                                            WarningOrRestrictionHeader = "Dyad Prescription Contradiction Notification"
                                    End Select
                            End Select

                        End If
                    End If
                    ' Independent of the dyad check, an active certification whose category
                    ' disagrees with the mother's prescription category restricts the family.
                    If FoodIssuanceMember.Certification IsNot Nothing AndAlso FoodIssuanceMember.Certification.IsActive Then
                        If MomsPrescription IsNot Nothing AndAlso (Not (MomsPrescription.FoodClassification.ctWicCategoryID = Woman.WicCategory)) Then
                            'If it's not a zero WIC category food presciription that is defining something as a Child, pregnant or breastfeeding
                            'Prepare food for zero WIC category food prescriptions and Woman/Woman prescriptions that agree with each other
                            If Not (MomsPrescription.FoodClassification.ctWicCategoryID = 1 And Not (MomsPrescription.FoodClassification.ctFormulaGivenAmountID = 1)) Then
                                'Restriction
                                IsNotRestricted = False

                                FoodInstrumentIssuanceHelper.IsRestricted = True
                                WarningOrRestrictionMessage = CreateCategoryContradictionMessage(Woman.WicCategory, MomsPrescription.FoodClassification.ctWicCategoryID, Woman.FullName)
                                WarningOrRestrictionHeader = "WIC Category Contradiction Notification"
                            End If
                        End If
                    End If

                    ' The flag is family-wide and not reset per member, so after any restriction,
                    ' each later woman walks only her first month before the loop exits.
                    If IsNotRestricted = False Then
                        Exit Do
                    End If
                    ' Advances to the next instrument month for this woman.
                    ICount += 1
                Loop

            End If

            LocalPersons.Add(FoodInstrumentIssuanceHelper)
        Next

        ' Only non-Nothing when the property was read, which happens when a relationship was
        ' added.
        If (Not m_ParticipantRelationships Is Nothing) Then
            ' Loop thought the list and turn off the persons that have been associated with with Mom.
            For Each _helper In LocalPersons
                ' A member that appears as a follower (pair Value) is disabled unless its
                ' relationship month is above 0; Or evaluates both sides.
                _helper.IsEnable = m_ParticipantRelationships.Where(Function(p) p.Value = _helper.FoodInstrumentIssuance.Individual.ID).Count = 0 Or _helper.ParticipantRelationshipBeginsInMonthX > 0
            Next

        End If

        ' One restricted helper makes every helper update its eligibility as restricted.
        Dim Restricted As Boolean = Any(Of FoodInstrumentIssuanceHelper)(From _t In LocalPersons Where _t.IsRestricted)
        For Each _Person In LocalPersons
            _Person.UpdateEligibility(Restricted)
        Next

        ' Assigned before propagation, because OnFoodIssuanceMemberSelectionChanged looks helpers
        ' up through FoodIssuanceMembers.
        Me.FoodIssuanceMembers = LocalPersons
        If Not (m_ParticipantRelationships Is Nothing) AndAlso m_ParticipantRelationships.Count > 0 Then
            ' Loop thought the list and automatically choose the persons that have been associated with with Mom, but only do this the first time the family is selected
            For Each _key In m_ParticipantRelationships
                ' Each driving member's selection is copied to its followers, and selection and
                ' aggregation are recomputed once per pair.
                OnFoodIssuanceMemberSelectionChanged(_key.Key)
            Next
        End If
    End Sub

    Private Function CreateCategoryContradictionMessage(ByVal MomsCertificationCategoryID As WicCategory, ByVal MomsPrescriptionCategoryID As Integer, ByVal MomsName As String) As String
        ' Both category IDs need a match in WICCategories; FirstOrDefault gives Nothing for a
        ' missing ID, and reading Name then throws.
        Dim MomsPrescriptionCategory As String = (From _i In Configuration.Current.WICCategories Where _i.ID = MomsPrescriptionCategoryID).FirstOrDefault.Name
        Dim MomsCertificationCategory As String = (From _i In Configuration.Current.WICCategories Where _i.ID = MomsCertificationCategoryID).FirstOrDefault.Name

        Dim Message As String = "The women's certification WIC Category and prescription WIC Category do not match." & ControlChars.NewLine
        Message &= MomsName & " is certified as a " & MomsCertificationCategory
        Message &= " but has a " & MomsPrescriptionCategory & " prescription." & ControlChars.NewLine
        Return Message
    End Function

    ''' <summary>
    ''' Builds the dyad warning or contradiction text: an opening line with the FI date, the
    ''' mother's formula classification, a line for each linked infant with a prescription, and a
    ''' closing instruction.
    ''' </summary>
    Private Function CreatePrescriptionContradictionMessage(ByVal MomsPrescription As FoodPrescription, ByVal MomsName As String, ByVal LinkedInfants As List(Of Child), ByVal LinkedFoodPrescriptions As List(Of FoodPrescription), ByVal LinkedFormulaAmounts As List(Of Tuple(Of Integer, Integer)), ByVal ItsJustAWarning As Boolean, ByVal RxDate As Date) As String
        ' The mother's formula given amount ID needs a match in FormulaGivenAmount, or reading
        ' Name fails.
        Dim MomsFormulaClassification As String = (From _i In Configuration.Current.FormulaGivenAmount Where _i.ID = MomsPrescription.FoodClassification.ctFormulaGivenAmountID).FirstOrDefault.Name
        Dim Message As String
        If ItsJustAWarning Then
            Message = "The infant and mother prescriptions do not exactly match for the FI beginning on " & RxDate.ToShortDateString & "." & ControlChars.NewLine
        Else
            Message = "The infant and mother prescriptions contradict for the FI beginning on " & RxDate.ToShortDateString & "." & ControlChars.NewLine
        End If
        Message &= MomsName & " has a " & MomsFormulaClassification & " prescription." & ControlChars.NewLine
        If LinkedInfants IsNot Nothing Then
            For Each infant In LinkedInfants
                Dim InfantFormulaGivenAmountID As Integer
                ' An infant without a formula pair gets the Integer default 0 from FirstOrDefault.
                InfantFormulaGivenAmountID = (From kvp In LinkedFormulaAmounts Where kvp.Item1 = infant.ID).Select(Function(kvp) kvp.Item2).FirstOrDefault
                'Get the infant's formular classification from the FormulaAmountSummary table
                If InfantFormulaGivenAmountID < 1 OrElse InfantFormulaGivenAmountID > 5 Then
                    InfantFormulaGivenAmountID = 1
                End If
                Dim InfantFormulaClassification As String = (From _i In Configuration.Current.FormulaGivenAmount Where _i.ID = InfantFormulaGivenAmountID).FirstOrDefault.Name
                ' Infants without a prescription in LinkedFoodPrescriptions get no line.
                If Any(Of FoodPrescription)(LinkedFoodPrescriptions, Function(p) p.IndividualID = infant.ID) Then
                    Message &= infant.FullName & " has a " & InfantFormulaClassification & " prescription." & ControlChars.NewLine
                Else

                End If
            Next
        End If
        ' The closing line matches the opening one: a warning suggests a change, a contradiction
        ' requires one.
        If ItsJustAWarning Then
            Message &= "Changing the mother's prescription would provide additional benefits."
        Else
            Message &= "Modify one of their prescriptions to complete the issuance."
        End If

        Return Message
    End Function

    ''' <summary>
    ''' Copies the selection of member IndividualID onto every member paired after it in
    ''' m_ParticipantRelationships, then recomputes the family selection and aggregation even when
    ''' nothing was copied.
    ''' </summary>
    Private Sub OnFoodIssuanceMemberSelectionChanged(ByVal IndividualID As Integer)
        If Not (m_ParticipantRelationships Is Nothing) Then

            Dim MemberHelpers As New List(Of FoodInstrumentIssuanceHelper)
            For Each _key In m_ParticipantRelationships
                If _key.Key = IndividualID Then
                    ' Followers with no matching helper are skipped.
                    Dim FoodIssuanceMember As FoodInstrumentIssuanceHelper = (From _M In FoodIssuanceMembers Where _M.FoodInstrumentIssuance.Individual.ID = _key.Value).FirstOrDefault
                    If FoodIssuanceMember IsNot Nothing Then
                        MemberHelpers.Add(FoodIssuanceMember)
                    End If
                End If
            Next

            If MemberHelpers.Count > 0 Then
                ' Single needs exactly one helper with this ID, and throws if there are none or
                ' more.
                Dim Selected As Boolean = (From _Members In FoodIssuanceMembers Where _Members.FoodInstrumentIssuance.Individual.ID = IndividualID Select _Members.IsSelected).Single
                For Each MemberHelper In MemberHelpers
                    If Not (MemberHelper.IsSelected = Selected) Then
                        ' Goes through the member's SetIsSelected, not the family one, so there is
                        ' no cascade back to other members.
                        MemberHelper.SetIsSelected(Selected)
                    End If
                Next
            End If

        End If
        UpdateSelection()
        UpdateFamilyIssuanceAggregation()


    End Sub

    Private Sub UpdateSelection()
        ' The family counts as selected when every enabled member is selected: 3 enabled with 2
        ' selected gives False, zero enabled gives 0 = 0 and True, and disabled members are
        ' ignored.
        Dim SelectedFilter As Integer = (From _Item In FoodIssuanceMembers Where _Item.IsEnable).Count
        If SelectedFilter = (From _Item In FoodIssuanceMembers Where _Item.IsEnable And _Item.IsSelected).Count Then
            ' Written to the field directly, so no cascade or re-aggregation follows.
            m_IsSelected = True
        Else
            m_IsSelected = False
        End If
    End Sub

    Public Sub UpdateFamilyIssuanceAggregation()
        ' Passes False for KeepWizard.
        UpdateFamilyIssuanceAggregation(False)
    End Sub

    Public Sub UpdateFamilyIssuanceAggregation(ByVal KeepWizard As Boolean)
        ' Every instrument first gets an empty aggregation list, so a month with no qualifying
        ' members ends empty instead of keeping stale data.
        For Each PreparedFoodInstrument In PreparedFoodInstruments
            PreparedFoodInstrument.CreateFoodIssuanceAggregationList(New List(Of FoodIssuanceAggregation))
        Next
        For Index As Integer = 0 To PreparedFoodInstruments.Count - 1
            Dim _FoodIssuanceMember As IList(Of FoodInstrumentIssuance) = GetMonthlyFoodIssuanceMembers(Index)
            If Not _FoodIssuanceMember.Count = 0 Then
                Dim FoodIssuanceAggregationList As IList(Of FoodIssuanceAggregation)
                If Index = 0 Then
                    ' Month 0 uses the first-month aggregation, which also receives the FDTU again
                    ' as its last argument; later months use the next-month variant.
                    FoodIssuanceAggregationList = FoodIssuance.GetFirstMonthFamilyFoodIssuanceAggregation(_FoodIssuanceMember, Index, PreparedFoodInstruments(Index).FDTU, PreparedFoodInstruments(Index).LDTU, PreparedFoodInstruments(Index).IssueDate, PreparedFoodInstruments(Index).FDTU)
                Else
                    FoodIssuanceAggregationList = FoodIssuance.GetNextMonthFamilyFoodIssuanceAggregation(_FoodIssuanceMember, Index, PreparedFoodInstruments(Index).FDTU, PreparedFoodInstruments(Index).LDTU, PreparedFoodInstruments(Index).IssueDate)
                End If
                ' An empty or Nothing result leaves the cleared list in place.
                If (Not FoodIssuanceAggregationList Is Nothing) AndAlso (Not FoodIssuanceAggregationList.Count = 0) Then
                    PreparedFoodInstruments(Index).CreateFoodIssuanceAggregationList(FoodIssuanceAggregationList)
                End If
            End If
        Next

    End Sub

    Private Sub UpdateIssuanceMonthStartandEndIndex()
        ' With no instruments, the previous index values are kept.
        If (Not PreparedFoodInstruments Is Nothing) AndAlso Not PreparedFoodInstruments.Count = 0 Then
            m_StartIssuanceMonthIndex = 0
            ' For 4 instruments this gives indexes 0 to 2, or 1 to 3 with a fourth month; for a
            ' single instrument the end index is -1 unless the fourth month applies.
            m_EndIssuanceMonthIndex = PreparedFoodInstruments.Count - 2
            If AllowFourthMonthOfIssuance Then
                m_StartIssuanceMonthIndex = 1
                m_EndIssuanceMonthIndex = PreparedFoodInstruments.Count - 1
            End If
        End If


    End Sub

End Class
