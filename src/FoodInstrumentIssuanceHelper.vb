' Works out, for one food instrument issuance, which issuance months can receive benefits and what
' status text each month shows. Per-month state lives in parallel lists for eligibility,
' description, medical-document expiry and Medicaid expiry, each created lazily with four entries
' and indexed in step with the participation months and prepared instruments supplied to the
' constructor or Update. UpdateEligibility rebuilds the eligibility and description lists from
' scratch, and most input setters call it, so the month and instrument lists must already be in
' place before those setters run.
Partial Public Class FoodInstrumentIssuanceHelper
    Private m_FoodInstrumentIssuance As FoodInstrumentIssuance
    Private m_IsSelected As Boolean
    ''' <summary>
    ''' Starts True and is cleared by UpdateEligibility; the IsEnable getter also requires the
    ''' underlying issuance's own flag, so both must be True.
    ''' </summary>
    Private m_IsEnable As Boolean = True
    Private m_PreparedFoodInstruments As IList(Of PrepareFoodInstument)
    Private m_IsAttended As Boolean
    Private m_IsAttendedEnabled As Boolean
    Private m_AllowFourthMonthOfIssuance As Boolean

    ''' <summary>
    ''' Used as the inclusive upper bound of 0-based For loops, so each lazily created per-month
    ''' list gets 3 + 1 = 4 entries, indexes 0 to 3.
    ''' </summary>
    Private c_MaxIssuanceMonthCount As Integer = 3
    Private m_IsEligibleForIssuanceMonthBenefits As IList(Of Boolean)
    Private m_IssuanceMonthBenefitDescriptions As IList(Of String)
    Private m_IsIssuanceMonthsMedicalDocExpired As IList(Of Boolean)
    Private m_IsMedicaidExpired As IList(Of Boolean)
    Property ParticipantRelationshipBeginsInMonthX As Integer = -1
    Property IsFullyBreastFedInfant As Boolean = False
    Property IsFullyFormulaFeedingWoman As Boolean = False
    Property IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood As Boolean = False
    Property IsNotLinkedToInfant As Boolean = False
    Property IsRestricted As Boolean = False


    ''' <summary>
    ''' Filled with True on first read; UpdateEligibility resets the entries and then clears them
    ''' one rule at a time. Writes go through the returned list's indexer even though the property
    ''' itself is read-only.
    ''' </summary>
    Public ReadOnly Property IsEligibleForIssuanceMonthBenefits As IList(Of Boolean)
        Get
            If m_IsEligibleForIssuanceMonthBenefits Is Nothing Then
                m_IsEligibleForIssuanceMonthBenefits = New List(Of Boolean)
                For i As Integer = 0 To c_MaxIssuanceMonthCount
                    m_IsEligibleForIssuanceMonthBenefits.Add(True)
                Next
            End If
            Return m_IsEligibleForIssuanceMonthBenefits
        End Get
    End Property

    Public Property AllowFourthMonthOfIssuance As Boolean
        Get
            Return m_AllowFourthMonthOfIssuance
        End Get
        Set(value As Boolean)
            m_AllowFourthMonthOfIssuance = value
        End Set
    End Property

    ''' <summary>
    ''' Holds empty strings until UpdateEligibility writes a status such as Issued, Not Eligible or
    ''' Full for each evaluated month.
    ''' </summary>
    Public ReadOnly Property IssuanceMonthBenefitDescriptions As IList(Of String)
        Get
            If m_IssuanceMonthBenefitDescriptions Is Nothing Then
                m_IssuanceMonthBenefitDescriptions = New List(Of String)
                For i As Integer = 0 To c_MaxIssuanceMonthCount
                    m_IssuanceMonthBenefitDescriptions.Add(String.Empty)
                Next
            End If
            Return m_IssuanceMonthBenefitDescriptions
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False for each month; only UpdateMedicalDocumentationExpiry writes it, so it
    ''' reflects the prepared instruments given to the constructor, not those passed later to
    ''' Update.
    ''' </summary>
    Public ReadOnly Property IsIssuanceMonthsMedicalDocExpired As IList(Of Boolean)
        Get
            If m_IsIssuanceMonthsMedicalDocExpired Is Nothing Then
                m_IsIssuanceMonthsMedicalDocExpired = New List(Of Boolean)
                For i As Integer = 0 To c_MaxIssuanceMonthCount
                    m_IsIssuanceMonthsMedicalDocExpired.Add(False)
                Next
            End If
            Return m_IsIssuanceMonthsMedicalDocExpired
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other per-month lists, this one can be replaced. The setter recomputes
    ''' eligibility immediately, so a replacement list needs at least as many entries as the months
    ''' UpdateEligibility evaluates.
    ''' </summary>
    Public Property IsMedicaidExpired As IList(Of Boolean)
        Get
            If m_IsMedicaidExpired Is Nothing Then
                m_IsMedicaidExpired = New List(Of Boolean)
                For i As Integer = 0 To c_MaxIssuanceMonthCount
                    m_IsMedicaidExpired.Add(False)
                Next
            End If
            Return m_IsMedicaidExpired
        End Get
        Set(value As IList(Of Boolean))
            m_IsMedicaidExpired = value
            UpdateEligibility()
        End Set
    End Property
    Property DyadDelayedSignatureParticipations As List(Of DelayedSignatureParticipation)
    Property DyadParticipations As List(Of Participation)


    Private m_ParticipationMonths As IList(Of ParticipationMonth)
    Public Sub New(ByVal FoodInstrumentIssuance As FoodInstrumentIssuance, ByVal Participations As IList(Of Participation), ByVal DelayedSignatureParticipations As IList(Of DelayedSignatureParticipation),
                   ByVal PreparedFoodInstruments As IList(Of PrepareFoodInstument), ByVal ParticipationMonths As IList(Of ParticipationMonth), ByVal AllowFourthMonthOfIssuance_ As Boolean)
        ' Stores the inputs without calling UpdateEligibility, so the eligibility and description
        ' lists keep their defaults (all True, all empty) until a setter, Update or
        ' UpdateEligibility runs. Selection starts from the issuance's enable flag.
        AllowFourthMonthOfIssuance = AllowFourthMonthOfIssuance_
        m_IsSelected = FoodInstrumentIssuance.IsEnable
        m_FoodInstrumentIssuance = FoodInstrumentIssuance
        m_FoodInstrumentParticipations = Participations
        m_DelayedSignatureParticipations = DelayedSignatureParticipations
        m_PreparedFoodInstruments = PreparedFoodInstruments
        m_ParticipationMonths = ParticipationMonths
        ' Must come after the month and prepared-instrument fields are assigned, because it walks
        ' both lists by index.
        Me.UpdateMedicalDocumentationExpiry()
    End Sub

    Public Property IsSelected As Boolean
        Get
            Return m_IsSelected
        End Get
        Set(ByVal value As Boolean)
            SetIsSelected(value)
        End Set
    End Property

    Public Property IsEnable As Boolean
        Get
            ' Enabled only when this helper and the underlying issuance are both enabled; setting
            ' True here cannot override a disabled issuance.
            Return m_IsEnable AndAlso m_FoodInstrumentIssuance.IsEnable
        End Get
        Set(ByVal value As Boolean)
            m_IsEnable = value
        End Set
    End Property

    Public Property IsAttended As Boolean
        Get
            Return m_IsAttended
        End Get
        Set(ByVal value As Boolean)
            m_IsAttended = value
        End Set
    End Property

    Public Property IsAttendedEnabled As Boolean
        Get
            Return m_IsAttendedEnabled
        End Get
        Set(value As Boolean)
            m_IsAttendedEnabled = value
        End Set
    End Property


    Public ReadOnly Property ParticipantName As String
        Get
            Return m_FoodInstrumentIssuance.Individual.FullName
        End Get
    End Property

    Public Property IssuanceFrequency As Lookup.IssuanceFrequency
        Get
            ' Resolves the issuance's frequency to the configuration entry with the same ID and
            ' returns Nothing when none matches. The setter stores the given object on the
            ' issuance as is, then recomputes eligibility.
            Return (From _Item In Configuration.Current.IssuanceFrequency Select _Item Where _Item.ID = m_FoodInstrumentIssuance.IssuanceFrequency.ID).FirstOrDefault
        End Get
        Set(ByVal value As Lookup.IssuanceFrequency)
            m_FoodInstrumentIssuance.IssuanceFrequency = value
            UpdateEligibility()
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the issuance has no certification.
    ''' </summary>
    Public ReadOnly Property CertificationEndDate As Date?
        Get
            If m_FoodInstrumentIssuance.Certification IsNot Nothing Then
                Return m_FoodInstrumentIssuance.Certification.TheEffectiveEndDate
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property WICCategory As String
        Get
            Return m_FoodInstrumentIssuance.Individual.GetWICCategoryName()
        End Get
    End Property

    Private m_FoodInstrumentParticipations As IList(Of Participation)
    Public Property FoodInstrumentParticipations As IList(Of Participation)
        Get
            Return m_FoodInstrumentParticipations
        End Get
        Set(value As IList(Of Participation))
            m_FoodInstrumentParticipations = value
            UpdateEligibility()
        End Set
    End Property

    Private m_DelayedSignatureParticipations As IList(Of DelayedSignatureParticipation)
    Public Property DelayedSignatureParticipations As IList(Of DelayedSignatureParticipation)
        Get
            Return m_DelayedSignatureParticipations
        End Get
        Set(value As IList(Of DelayedSignatureParticipation))
            m_DelayedSignatureParticipations = value
            UpdateEligibility()
        End Set
    End Property

    Public Property FirstBenefitProration As ProrationRule
        Get
            Return m_FoodInstrumentIssuance.FirstBenefitProration
        End Get
        Set(value As ProrationRule)
            m_FoodInstrumentIssuance.FirstBenefitProration = value
            UpdateEligibility()
        End Set
    End Property

    Public ReadOnly Property FoodInstrumentIssuance As FoodInstrumentIssuance
        Get
            Return m_FoodInstrumentIssuance
        End Get
    End Property

    ''' <summary>
    ''' Replaces the month inputs and the proration together and recomputes eligibility once;
    ''' medical-document expiry is not recalculated here.
    ''' </summary>
    Public Sub Update(ByVal PreparedFoodInstruments As IList(Of PrepareFoodInstument), ByVal ParticipationMonths As IList(Of ParticipationMonth), ByVal FirstBenefitProration As ProrationRule)
        m_PreparedFoodInstruments = PreparedFoodInstruments
        m_ParticipationMonths = ParticipationMonths
        m_FoodInstrumentIssuance.FirstBenefitProration = FirstBenefitProration
        UpdateEligibility()
    End Sub

    ''' <summary>
    ''' Writes the field before recomputing so that the Not Selected step sees the new value.
    ''' UpdateEligibility may still force it back to False.
    ''' </summary>
    Public Sub SetIsSelected(ByVal Value As Boolean)
        m_IsSelected = Value
        UpdateEligibility()
    End Sub

    ''' <summary>
    ''' Pairs participation month i with prepared instrument i, so the prepared list must be at
    ''' least as long as the month list. Each flag comes from the prescription in effect on that
    ''' instrument's FDTU date.
    ''' </summary>
    Private Sub UpdateMedicalDocumentationExpiry()
        For i As Integer = 0 To m_ParticipationMonths.Count - 1
            IsIssuanceMonthsMedicalDocExpired((i)) = IsMedicalDocumentationExpired(m_PreparedFoodInstruments(i).FDTU, m_FoodInstrumentIssuance.RetrieveFoodPrescription(m_PreparedFoodInstruments(i).FDTU))
        Next
    End Sub

    ''' <summary>
    ''' A missing prescription counts as not expired; otherwise both the medical-foods flag and the
    ''' expired-documentation flag must be set.
    ''' </summary>
    Private Function IsMedicalDocumentationExpired(ByVal FDTU As Date, ByVal FoodPrescription As FoodPrescription) As Boolean
        If FoodPrescription IsNot Nothing Then
            'check if there is medical foods that has expired, this signifies that there is an expired medical documentation in a previous food prescription
            If FoodPrescription.HasMedicalFoods AndAlso FoodPrescription.IsExpiredMedicalDocumentation Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counts non-deleted delayed-signature entries for the month. A Nothing or empty list leaves
    ''' the count at -1, which reads as no pending signature.
    ''' </summary>
    Private Function IsDelayedSignature(ByVal ParticipationMonthID As Integer) As Boolean
        Dim dsc = -1
        If m_DelayedSignatureParticipations IsNot Nothing AndAlso m_DelayedSignatureParticipations.Count <> 0 Then
            dsc = (From _Item In m_DelayedSignatureParticipations Where _Item.OperationalParticipationMonthID = ParticipationMonthID And _Item.IsDeleted = False).Count
        End If
        Return dsc > 0
    End Function
    ''' <summary>
    ''' Applies the same counting rule to the participant's own participations and is used to mark
    ''' months already Issued.
    ''' </summary>
    Private Function IsParticipated(ByVal ParticipationMonthID As Integer) As Boolean
        Dim dsc = -1
        If m_FoodInstrumentParticipations IsNot Nothing AndAlso m_FoodInstrumentParticipations.Count <> 0 Then
            dsc = (From _Item In m_FoodInstrumentParticipations Where _Item.OperationalParticipationMonthID = ParticipationMonthID And _Item.IsDeleted = False).Count
        End If

        Return dsc > 0
    End Function
    ''' <summary>
    ''' Dyad check: true if either list has an entry for the month ID, searching delayed signatures
    ''' first and skipping the second search once a match is found. Unlike the single-argument
    ''' overload, it matches on month ID alone without filtering on IsDeleted.
    ''' </summary>
    Private Function IsParticipated(ByVal ParticipationMonthID As Integer, ByVal DelayedSignatureParticipations As List(Of DelayedSignatureParticipation), ByVal Participations As List(Of Participation)) As Boolean

        Dim result As Boolean
        If DelayedSignatureParticipations IsNot Nothing AndAlso DelayedSignatureParticipations.Count <> 0 Then
            result = DelayedSignatureParticipations.Exists(Function(e) e.OperationalParticipationMonthID = ParticipationMonthID)
        End If

        If Not result AndAlso Participations IsNot Nothing AndAlso Participations.Count <> 0 Then
            result = Participations.Exists(Function(e) e.OperationalParticipationMonthID = ParticipationMonthID)
        End If

        Return result
    End Function

    ''' <summary>
    ''' True when no prescription is in effect on the month's FDTU date, or when the one found is
    ''' not yet established.
    ''' </summary>
    Private Function HasNoFoodPrescriptionForIssuanceMonthBenefit(ByVal Index As Integer) As Boolean
        Dim FoodPrescription As FoodPrescription = m_FoodInstrumentIssuance.RetrieveFoodPrescription(m_PreparedFoodInstruments(Index).FDTU)
        If FoodPrescription Is Nothing Then
            Return True
        Else
            Return Not FoodPrescription.IsFoodPrescriptionEstablished
        End If
    End Function

    ''' <summary>
    ''' Rebuilds every month's eligibility and description as a cascade. After the Issued and
    ''' Signature Pending steps, each rule acts only on months that are still eligible, so the
    ''' earliest failing rule supplies the description. AnyRestrictions forces the helper to be
    ''' disabled and deselected.
    ''' </summary>
    Public Sub UpdateEligibility(Optional ByVal AnyRestrictions As Boolean = False)
        For i As Integer = 0 To m_ParticipationMonths.Count - 1
            IsEligibleForIssuanceMonthBenefits(i) = True
        Next

        For i As Integer = 0 To m_ParticipationMonths.Count - 1
            IssuanceMonthBenefitDescriptions(i) = String.Empty
        Next

        ' endIndex limits which months are evaluated. With four months and the fourth month not
        ' allowed, only indexes 0 to 2 are checked, and index 3 keeps the reset values of True and
        ' empty.
        Dim beginIndex As Integer = 0
        Dim endIndex As Integer = m_ParticipationMonths.Count
        'to allow 4th Month of Issuance, otherwise only 3 months
        If m_AllowFourthMonthOfIssuance Then
            beginIndex = 1
        Else
            If endIndex = 4 Then
                endIndex = 3
            End If
        End If

        'check every month first if participation exist, if yes, then not eligible, else, continue
        For i As Integer = 0 To endIndex - 1
            If IsParticipated(m_ParticipationMonths(i).ID) Then
                IsEligibleForIssuanceMonthBenefits(i) = False
                IssuanceMonthBenefitDescriptions(i) = "Issued"
            End If
        Next

        ' Not gated on eligibility, so Signature Pending replaces Issued when a month has both.
        For i As Integer = 0 To endIndex - 1
            If IsDelayedSignature(m_ParticipationMonths(i).ID) Then
                IsEligibleForIssuanceMonthBenefits(i) = False
                IssuanceMonthBenefitDescriptions(i) = "Signature Pending"
            End If
        Next

        If m_FoodInstrumentIssuance.Certification IsNot Nothing Then
            For i As Integer = 0 To endIndex - 1
                ' The wait-list flag belongs to the certification rather than to a month, so it
                ' blocks every evaluated month that is still eligible.
                If IsEligibleForIssuanceMonthBenefits(i) AndAlso m_FoodInstrumentIssuance.Certification.IsOnWaitList Then
                    IsEligibleForIssuanceMonthBenefits(i) = False
                    IssuanceMonthBenefitDescriptions(i) = "On Waiting List"
                End If
            Next
        End If

        If m_FoodInstrumentIssuance.Certification IsNot Nothing Then
            For i As Integer = 0 To endIndex - 1
                ' A month whose FDTU date falls after the certification's effective end is Not
                ' Eligible; with no certification, every evaluated month is.
                If IsEligibleForIssuanceMonthBenefits(i) AndAlso m_PreparedFoodInstruments(i).FDTU > m_FoodInstrumentIssuance.Certification.TheEffectiveEndDate Then
                    IsEligibleForIssuanceMonthBenefits(i) = False
                    IssuanceMonthBenefitDescriptions(i) = "Not Eligible"
                End If
            Next
        Else
            For i As Integer = 0 To endIndex - 1
                IsEligibleForIssuanceMonthBenefits(i) = False
                IssuanceMonthBenefitDescriptions(i) = "Not Eligible"
            Next
        End If

        ' Applies only to a fully breastfed infant or a fully formula-feeding woman whose dyad
        ' lists hold any entry. A month with a dyad entry for the same month ID is blocked with
        ' FBF* or FFF*, from the relationship start month on.
        If (IsFullyBreastFedInfant Or IsFullyFormulaFeedingWoman) AndAlso
            ((Not (DyadDelayedSignatureParticipations Is Nothing OrElse DyadDelayedSignatureParticipations.Count = 0)) OrElse
            (DyadParticipations IsNot Nothing AndAlso DyadParticipations.Count <> 0)) Then
            Dim m_All_DelayedSignatureParticipations2 = DyadDelayedSignatureParticipations
            Dim m_All_Participations2 = DyadParticipations
            For i = 0 To endIndex - 1
                If IsEligibleForIssuanceMonthBenefits(i) AndAlso
                    IsParticipated(m_ParticipationMonths(i).ID, m_All_DelayedSignatureParticipations2, m_All_Participations2) AndAlso
                    i >= ParticipantRelationshipBeginsInMonthX Then
                    IsEligibleForIssuanceMonthBenefits(i) = False
                    IssuanceMonthBenefitDescriptions(i) = If(IsFullyBreastFedInfant, "FBF*", "FFF*")
                End If
            Next
        End If

        For i As Integer = 0 To endIndex - 1
            If IsEligibleForIssuanceMonthBenefits(i) = True Then
                ' A woman not linked to an infant loses a month when the shared FoodPrescription
                ' check reports too much food prescribed for that month's FDTU date.
                If (IsNotLinkedToInfant = True AndAlso FoodPrescription.IsMomOf6MonthOldAndIsPrescribedTooMuchFood(m_FoodInstrumentIssuance.Individual, m_PreparedFoodInstruments(i).FDTU, m_FoodInstrumentIssuance.RetrieveFoodPrescription(m_PreparedFoodInstruments(i).FDTU), m_FoodInstrumentIssuance.Certification)) Then
                    IssuanceMonthBenefitDescriptions(i) = "Invalid Food Rx"
                    IsEligibleForIssuanceMonthBenefits(i) = False
                End If
            End If
        Next

        ' FoodPrescriptionAvailable stays True only when none of the evaluated months has an
        ' established prescription; the first month that has one sets it to False.
        Dim FoodPrescriptionAvailable As Boolean = True
        'If No FoodPrescription
        For i As Integer = 0 To endIndex - 1
            If Not HasNoFoodPrescriptionForIssuanceMonthBenefit(i) Then
                FoodPrescriptionAvailable = False
                Exit For
            End If
        Next
        ' VB And binds tighter than Or, so this reads (no month has a prescription And not
        ' FBF/FFF) Or AnyRestrictions. For example, with no prescriptions, IsFullyBreastFedInfant
        ' True and AnyRestrictions False, the result is (True And False) Or False = False. The
        ' field is cleared directly because SetIsSelected would call back into this method.
        If FoodPrescriptionAvailable = True And Not (IsFullyBreastFedInfant Or IsFullyFormulaFeedingWoman) Or AnyRestrictions Then
            Me.IsEnable = False
            m_IsSelected = False
        End If

        ' Runs after the status rules above, so a deselected helper labels only the months still
        ' eligible as Not Selected.
        If Not Me.IsSelected Then
            For i As Integer = 0 To endIndex - 1
                If IsEligibleForIssuanceMonthBenefits(i) Then
                    IssuanceMonthBenefitDescriptions(i) = "Not Selected"
                    IsEligibleForIssuanceMonthBenefits(i) = False
                End If
            Next
        End If

        For i As Integer = 0 To endIndex - 1
            ' Non-short-circuit And runs the prescription lookup for every evaluated month.
            ' FBF/FFF participants are exempt from No Food Rx from
            ' ParticipantRelationshipBeginsInMonthX on; their earlier months still need a
            ' prescription.
            If IsEligibleForIssuanceMonthBenefits(i) And HasNoFoodPrescriptionForIssuanceMonthBenefit(i) Then
                If i < ParticipantRelationshipBeginsInMonthX Or Not (IsFullyBreastFedInfant Or IsFullyFormulaFeedingWoman) Then
                    IssuanceMonthBenefitDescriptions(i) = "No Food Rx"
                    IsEligibleForIssuanceMonthBenefits(i) = False
                End If
            End If
        Next

        For i As Integer = 0 To endIndex - 1
            If IsEligibleForIssuanceMonthBenefits(i) AndAlso IsMedicaidExpired(i) = True Then
                IssuanceMonthBenefitDescriptions(i) = "Medicaid Expired"
                IsEligibleForIssuanceMonthBenefits(i) = False
            End If
        Next

        'First Benefit Proration
        For i As Integer = 0 To endIndex - 1
            ' The months that remain get a display label only: month 0 shows the proration
            ' description when one is set and the others show Full. From the relationship start
            ' month on, the fully breastfed label replaces either one, and the formula-fed label
            ' applies only when the breastfed flag is off.
            If IsEligibleForIssuanceMonthBenefits(i) Then
                If i = 0 AndAlso m_FoodInstrumentIssuance.FirstBenefitProration IsNot Nothing Then
                    IssuanceMonthBenefitDescriptions(i) = m_FoodInstrumentIssuance.FirstBenefitProration.ProrationDescription
                Else
                    IssuanceMonthBenefitDescriptions(i) = "Full"
                End If
                If IsFullyBreastFedInfant = True And (i >= ParticipantRelationshipBeginsInMonthX) Then
                    IssuanceMonthBenefitDescriptions(i) = "Fully BF"
                ElseIf (IsFullyFormulaFeedingWoman Or IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood = True) And (i >= ParticipantRelationshipBeginsInMonthX) Then
                    IssuanceMonthBenefitDescriptions(i) = "Fully Formula Fed"
                End If
            End If
        Next

        For i As Integer = 0 To endIndex - 1
            ' Runs last and ignores eligibility, so Medical Doc Expired overwrites any earlier
            ' description and disables the helper. When the expired month falls within the
            ' frequency window, every month is also blocked: the test is index <= frequency ID
            ' with the fourth month allowed, otherwise index <= ID - 1. For example, with ID 2 and
            ' no fourth month, expiry at index 1 blocks all months, while expiry at index 2 only
            ' disables the helper.
            If IsIssuanceMonthsMedicalDocExpired(i) Then
                IssuanceMonthBenefitDescriptions(i) = "Medical Doc Expired"
                IsEnable = False

                If m_AllowFourthMonthOfIssuance Then
                    If i <= Me.IssuanceFrequency.ID Then
                        For j As Integer = 0 To endIndex - 1
                            'mark as not eligible for issuance if medical doc is expired
                            IsEligibleForIssuanceMonthBenefits(j) = False
                        Next
                    End If

                Else
                    If i <= Me.IssuanceFrequency.ID - 1 Then
                        For j As Integer = 0 To endIndex - 1
                            'mark as not eligible for issuance if medical doc is expired
                            IsEligibleForIssuanceMonthBenefits(j) = False
                        Next
                    End If

                End If
            End If
        Next


    End Sub

End Class
