' Models one income assessment for a family or for a single foster individual, and derives the
' family's eligibility from its income lines and its adjunct-program records. TotalIncome,
' ctTotalIncomeFrequencyID, IncomeEligibleAmount, IsIncomeEligible and IsAdjunctEligible are
' worked out again on every read from IncomeDetails, AdjunctDetails, FamilyCount and
' ExpectedInfantCount, so their backing fields only hold the last value read. The chain runs
' CheckIncomeEligibility → TotalIncome/CalculateTotalIncome and
' IncomeEligibleAmount/GetIncomeEligibilityAmount, all keyed by the same derived total frequency.
' Persistence goes through the certification data service, and SaveIncomeContact writes the IDs it
' gets back into the local collections by position. The ReCalculate methods clone the contact with
' CopyValuesTo, move adjunct records between contacts and save the results as new records.
Imports System.Runtime.Serialization

<DataContract()>
Public Class IncomeContact

    Inherits Contact

#Region " Properties "

    <DataMember>
    Public Property FosterIndividualID As Integer?

    <DataMember()>
    Public Property FamilyID() As Integer
        Get
            Return m_FamilyID
        End Get
        Set(value As Integer)
            m_FamilyID = value
        End Set
    End Property
    Private m_FamilyID As Integer

    Public Property Family() As Family
        Get
            ' When FamilyID is positive, every read fetches the family again from Cache and
            ' replaces whatever object was assigned. With ID 0, the getter returns the assigned
            ' object unchanged, which is how an unsaved Family can still be used.
            If (m_FamilyID > 0) Then
                m_Family = Cache.Retrieve(Of Family)(FamilyID)
            End If
            Return m_Family
        End Get
        Set(value As Family)
            m_Family = value

            ' Keeps FamilyID in step with the object: assigning Nothing resets the ID to 0, so the
            ' getter will not reload it.
            If m_Family IsNot Nothing Then
                m_FamilyID = m_Family.ID
            Else
                m_FamilyID = 0
            End If
        End Set
    End Property
    Private m_Family As Family

    ' Although FamilyCount should be the same as Me.Family.FamilyCount, when adding up income for a Family that you have not 
    ' yet saved to the database and you don’t want to save yet, you need explicitly to set the FamilyCount, because the Family object wouldn’t
    ' have a value for FamilyCount.
    <DataMember()>
    Public Property FamilyCount() As Integer
        Get
            Return m_FamilyCount
        End Get
        Set(value As Integer)
            m_FamilyCount = value
        End Set
    End Property
    Private m_FamilyCount As Integer

    <DataMember()>
    Public Property TotalIncome() As Decimal?
        Get
            ' Because the IncomeDetails can change, always recalculate
            m_TotalIncome = CalculateTotalIncome()
            ' Banker's rounding to two places: 1234.565 becomes 1234.56 and 1234.575 becomes
            ' 1234.58. The Value call cannot fail here because CalculateTotalIncome always returns
            ' a Decimal.
            Return Math.Round(m_TotalIncome.Value, 2, MidpointRounding.ToEven)
        End Get
        Private Set(value As Decimal?)
            ' Values assigned here, for example during deserialization, are replaced at the next
            ' read because the getter always recalculates.
            m_TotalIncome = value
        End Set
    End Property
    Private m_TotalIncome As Decimal?

    ''' <summary>
    ''' This property gives back the total income frequency of the Income contact.
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property ctTotalIncomeFrequencyID() As Integer?
        Get
            ' With no income lines, the result is 1, which GetIncomeEligibilityAmount compares
            ' against AnnualAmount.
            If (IncomeDetails.Count = 0) Then
                m_ctTotalIncomeFrequencyID = 1
            Else
                Dim lCombinationTotalFrequencyIsTotal As Boolean = False
                ' Lines whose frequency is 0 or less are ignored, and duplicates collapse. Lines
                ' with IDs {2, 2, 5} give {2, 5}.
                Dim lTotalIncomeFrequencyIds As List(Of Integer) = IncomeDetails.Where(Function(_I) _I.ctIncomeFrequencyID > 0).Select(Function(_I) _I.ctIncomeFrequencyID).Distinct.ToList()

                ' Any mix other than exactly {1, 2} falls back to 1. This covers an empty filtered
                ' set (every line has frequency 0) and a set such as {2, 5}.
                If lTotalIncomeFrequencyIds.Count <> 1 AndAlso Not (lTotalIncomeFrequencyIds.Count = 2 AndAlso lTotalIncomeFrequencyIds.Contains(1) AndAlso lTotalIncomeFrequencyIds.Contains(2)) Then
                    lCombinationTotalFrequencyIsTotal = True
                End If

                If lCombinationTotalFrequencyIsTotal Then
                    m_ctTotalIncomeFrequencyID = 1
                ElseIf lTotalIncomeFrequencyIds.Count = 1 Then
                    ' Maps the single detail frequency to a total frequency. For example, all
                    ' lines at 3 give 4, which GetIncomeEligibilityAmount compares against
                    ' BiWeeklyAmount. An ID not listed leaves the previously stored value
                    ' unchanged, which is Nothing on a fresh instance.
                    Select Case lTotalIncomeFrequencyIds.First
                        Case 1, 2
                            m_ctTotalIncomeFrequencyID = 3
                        Case 3
                            m_ctTotalIncomeFrequencyID = 4
                        Case 5
                            m_ctTotalIncomeFrequencyID = 2
                        Case 4
                            m_ctTotalIncomeFrequencyID = 5
                        Case 6
                            m_ctTotalIncomeFrequencyID = 1
                    End Select
                ElseIf (lTotalIncomeFrequencyIds.Count = 2 AndAlso lTotalIncomeFrequencyIds.Contains(1) AndAlso lTotalIncomeFrequencyIds.Contains(2)) Then
                    ' Details that mix only frequencies 1 and 2 are treated the same as details
                    ' using only one of them, and both give 3.
                    m_ctTotalIncomeFrequencyID = 3
                Else
                    m_ctTotalIncomeFrequencyID = 1
                End If
            End If
            Return m_ctTotalIncomeFrequencyID
        End Get
        Private Set(value As Integer?)
            m_ctTotalIncomeFrequencyID = value
        End Set
    End Property
    Private m_ctTotalIncomeFrequencyID As Integer?

    Public ReadOnly Property TotalIncomeFrequency() As Lookup.TotalIncomeFrequency
        Get
            ' Looks up the configured row whose ID equals the derived total frequency. It returns
            ' Nothing when no row matches and throws if more than one matches.
            Return Configuration.Current.TotalIncomeFrequencies.Where(Function(_TotalIncFreq) _TotalIncFreq.ID = ctTotalIncomeFrequencyID.Value).SingleOrDefault
        End Get
    End Property

    <DataMember()>
    Public Property IsIncomeEligible() As Boolean?
        Get
            ' Recomputed on every read, so a value assigned through the setter only lasts until
            ' the next read.
            m_IsIncomeEligible = CheckIncomeEligibility()

            Return m_IsIncomeEligible
        End Get
        Set(value As Boolean?)
            m_IsIncomeEligible = value
        End Set
    End Property
    Private m_IsIncomeEligible As Boolean?

    <DataMember()>
    Public Property IsAdjunctEligible() As Boolean?
        Get
            ' Always assigned a Boolean here, so the Value call in IsFamilyEligible cannot meet an
            ' empty nullable.
            m_IsAdjunctEligible = IsFamilyAdjunctEligible()

            Return m_IsAdjunctEligible
        End Get
        Set(value As Boolean?)
            m_IsAdjunctEligible = value
        End Set
    End Property
    Private m_IsAdjunctEligible As Boolean?

    ''' <summary>
    ''' Adjunct eligibility is checked first, so a verified qualifying adjunct program makes the
    ''' family eligible whatever its income. Income eligibility is only consulted otherwise.
    ''' </summary>
    Public ReadOnly Property IsFamilyEligible() As Boolean
        Get

            'Return true if eligibility is driven by Adjunct
            If (IsAdjunctEligible.Value) Then
                m_IsEligible = True
            ElseIf IsIncomeEligible.GetValueOrDefault = True Then
                m_IsEligible = True
            Else
                m_IsEligible = False
            End If
            Return m_IsEligible
        End Get
    End Property
    Private m_IsEligible As Boolean

    <DataMember()>
    Public Property lkZeroIncomeReasonID() As Integer?
        Get
            Return m_lkZeroIncomeReasonID
        End Get
        Set(value As Integer?)
            m_lkZeroIncomeReasonID = value
        End Set
    End Property
    Private m_lkZeroIncomeReasonID As Integer?

    Public Property ZeroIncomeReason() As Lookup.ZeroIncomeReason
        Get
            ' Loads the lookup object lazily, only for a non-zero ID, and keeps it afterwards.
            ' Assigning lkZeroIncomeReasonID alone does not replace an object that is already
            ' loaded. Single throws when the configuration has no row with that ID.
            If m_lkZeroIncomeReasonID.HasValue Then
                If (m_ZeroIncomeReason Is Nothing AndAlso lkZeroIncomeReasonID.Value <> 0) Then
                    m_ZeroIncomeReason = Configuration.Current.ZeroIncomeReasons.Where(Function(x) x.ID = lkZeroIncomeReasonID).Single
                End If
            End If
            Return m_ZeroIncomeReason
        End Get
        Set(ByVal value As Lookup.ZeroIncomeReason)
            m_ZeroIncomeReason = value
            ' Keeps the ID matching the object: assigning Nothing clears the ID to Nothing.
            m_lkZeroIncomeReasonID = If(m_ZeroIncomeReason Is Nothing, CType(Nothing, Integer?) _
                                      , m_ZeroIncomeReason.ID)
        End Set
    End Property
    Private m_ZeroIncomeReason As Lookup.ZeroIncomeReason

    <DataMember()>
    Public Property ExpectedInfantCount() As Integer?
        Get
            Return m_ExpectedInfantCount
        End Get
        Set(value As Integer?)
            m_ExpectedInfantCount = value
        End Set
    End Property
    Private m_ExpectedInfantCount As Integer?

    <DataMember()>
    Public Property ProofOfMultipleGestationID() As Integer?
        Get
            Return m_ProofOfMultipleGestationID
        End Get
        Set(value As Integer?)
            m_ProofOfMultipleGestationID = value
        End Set
    End Property
    Private m_ProofOfMultipleGestationID As Integer?

    Public Property ProofOfMultipleGestation() As Lookup.ProofOfPregnancy
        Get
            ' Comparing Nothing with 0 yields Nothing, which If treats as False, so an empty ID
            ' never triggers the lookup.
            If m_ProofOfMultipleGestation Is Nothing AndAlso ProofOfMultipleGestationID > 0 Then
                m_ProofOfMultipleGestation = Configuration.Current.ProofOfPregnancy _
                                             .Where(Function(_Proof) _Proof.ID = ProofOfMultipleGestationID.Value).Single()
            End If
            Return m_ProofOfMultipleGestation
        End Get
        Set(value As Lookup.ProofOfPregnancy)
            m_ProofOfMultipleGestation = value
            ' Assigning Nothing clears only the object; the stored ID keeps its previous value.
            If value IsNot Nothing Then
                m_ProofOfMultipleGestationID = value.ID
            End If
        End Set
    End Property
    Private m_ProofOfMultipleGestation As Lookup.ProofOfPregnancy

    ''' <summary>
    ''' Indicates if the income contact is self declared
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSelfDeclared As Boolean
        Get
            ' Either a self-declared amount or a positive range ID counts. The field is only ever
            ' set to True here, so once true it stays true for this instance.
            If (SelfDeclaredIncome.HasValue OrElse SelfDeclaredIncomeRangeID > 0) Then
                m_IsSelfDeclared = True
            End If
            Return m_IsSelfDeclared
        End Get

    End Property
    Private m_IsSelfDeclared As Boolean

    ''' <summary>
    ''' The Self Declared Income Range that was chosen for this contact
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SelfDeclaredIncomeRange() As SelfDeclaredIncomeRange
        Get
            If m_SelfDeclaredIncomeRangeID.HasValue Then
                If (m_SelfDeclaredIncomeRange Is Nothing AndAlso SelfDeclaredIncomeRangeID.Value <> 0) Then
                    ' Resolves the range from the shared SelfDeclaredIncomeRanges list the first
                    ' time it is needed. Single throws if the ID is absent from that list.
                    m_SelfDeclaredIncomeRange = SelfDeclaredIncomeRanges.Where(Function(x) x.ID = Me.SelfDeclaredIncomeRangeID).Single
                End If
            End If
            Return m_SelfDeclaredIncomeRange
        End Get
        Set(ByVal value As SelfDeclaredIncomeRange)
            m_SelfDeclaredIncomeRange = value
            ' Writes through the SelfDeclaredIncomeRangeID property, so assigning Nothing also
            ' clears the ID.
            SelfDeclaredIncomeRangeID = If(m_SelfDeclaredIncomeRange Is Nothing, CType(Nothing, Integer?) _
                                      , m_SelfDeclaredIncomeRange.ID)
        End Set
    End Property
    Private m_SelfDeclaredIncomeRange As SelfDeclaredIncomeRange

    <DataMember()>
    Public Property SelfDeclaredIncomeRangeID() As Integer?
        Get
            Return m_SelfDeclaredIncomeRangeID
        End Get
        Set(value As Integer?)
            m_SelfDeclaredIncomeRangeID = value
        End Set
    End Property
    Private m_SelfDeclaredIncomeRangeID As Integer?

    <DataMember()>
    Public Property SelfDeclaredIncome() As Decimal?
        Get
            Return m_SelfDeclaredIncome
        End Get
        Set(value As Decimal?)
            m_SelfDeclaredIncome = value
        End Set
    End Property
    Private m_SelfDeclaredIncome As Decimal?

    <DataMember()>
    Public Property IncomeDetails() As IList(Of IncomeDetail)

        Get
            ' Creates the list on first read, so callers can add to or count it without a null
            ' check.
            m_IncomeDetails = If(m_IncomeDetails, New List(Of IncomeDetail))
            Return m_IncomeDetails
        End Get
        Set(value As IList(Of IncomeDetail))
            ' ToList copies the incoming items into a new list, so later changes to the caller's
            ' collection do not reach this contact.
            m_IncomeDetails = value.ToList()
        End Set

    End Property
    Private m_IncomeDetails As List(Of IncomeDetail)
    ''' <summary>
    ''' Collects the IDs of income lines taken out by RemoveIncomeDetail, without duplicates.
    ''' </summary>
    Private m_RemovedIncomeDetails As IList(Of Integer)

    <DataMember()>
    Public Property AdjunctDetails() As IList(Of AdjunctDetail)

        Get
            m_AdjunctDetails = If(m_AdjunctDetails, New List(Of AdjunctDetail))
            Return m_AdjunctDetails
        End Get
        Set(value As IList(Of AdjunctDetail))
            m_AdjunctDetails = value.ToList()
        End Set

    End Property
    Private m_AdjunctDetails As List(Of AdjunctDetail)


    <DataMember()>
    Public Property IncomeEligibleAmount() As Decimal
        Get
            'Check if FamilyCount is greater than 0, only then we can calculate EligibleAmount.
            'If not return 0 as EligibleAmount
            Dim lIncomeEligibleAmount As Decimal = 0D

            ' With a FamilyCount of 0 or less, no table lookup is made and the result is 0.
            ' CheckIncomeEligibility then treats any positive income as over the limit.
            If (m_FamilyCount > 0) Then
                m_IncomeEligibleAmount = GetIncomeEligibilityAmount()
                ' A -1 sentinel from GetIncomeEligibilityAmount survives rounding unchanged, so
                ' CheckIncomeEligibility can still test for it.
                lIncomeEligibleAmount = Math.Round(m_IncomeEligibleAmount, 2, MidpointRounding.ToEven)
            End If
            Return lIncomeEligibleAmount
        End Get
        Private Set(value As Decimal)
            m_IncomeEligibleAmount = value
        End Set
    End Property
    Private m_IncomeEligibleAmount As Decimal

    Public ReadOnly Property FamilyIncomeProofVerified() As Boolean
        Get
            ' An empty list fails. Otherwise every line needs a proof ID, and none may point to a
            ' proof whose IsNoProof flag is True.
            If (Me.IncomeDetails.Count > 0) Then
                If (Me.IncomeDetails.Any(Function(_IncomeDetail) Not _IncomeDetail.lkIncomeProofID.HasValue)) Then
                    ' Value is NULL (means that no proof was selected)
                    Return False
                ElseIf (Me.IncomeDetails.Any(Function(_IncomeDetail) _IncomeDetail.IncomeProof IsNot Nothing AndAlso _IncomeDetail.IncomeProof.IsNoProof.HasValue AndAlso _IncomeDetail.IncomeProof.IsNoProof.Value)) Then
                    ' Easy fail, check if the one missing proof is marked as "None"
                    Return False
                Else
                    ' Passed all checks
                    Return True
                End If
            Else
                ' Lack of income adds little confidence
                Return False
            End If
        End Get
    End Property

    <DataMember()>
    Public Property CommentThreadID As Integer?
#End Region

#Region " Static Properties "

    Public Shared ReadOnly Property IncomeEligibilityAmounts() As List(Of IncomeEligibilityAmount)
        Get
            ' The eligibility table is read through Cache with argument 0.
            ' GetIncomeEligibilityAmount searches it by family size.
            Return Cache.RetrieveList(Of IncomeEligibilityAmount)(0)
        End Get
    End Property

    Public Shared ReadOnly Property SelfDeclaredIncomeRanges() As List(Of SelfDeclaredIncomeRange)
        Get
            ' Read through Cache with argument 0. The SelfDeclaredIncomeRange getter resolves its
            ' ID against this list.
            Return Cache.RetrieveList(Of SelfDeclaredIncomeRange)(0)
        End Get
    End Property


    ''' <summary>
    ''' Get all available Adjunct Programs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property AdjunctPrograms() As List(Of AdjunctProgram)
        Get
            Return Cache.RetrieveList(Of AdjunctProgram)(0)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The collections are created up front so that AddIncomeDetail, AddAdjunctDetail and
    ''' CopyValuesTo can append without null checks.
    ''' </summary>
    Public Sub New()
        m_IncomeDetails = New List(Of IncomeDetail)
        m_AdjunctDetails = New List(Of AdjunctDetail)
        m_RemovedIncomeDetails = New List(Of Integer)
    End Sub

#Region " Methods "


    ''' <summary>
    ''' Adds an IncomeDetail into this object
    ''' </summary>
    ''' <param name="IncomeDetail">The IncomeDetail instance that will be added to this IncomeContact.</param>
    ''' <remarks>Sets the current ID to the IncomeDetail's IncomeContactID.</remarks>
    Public Sub AddIncomeDetail(ByVal IncomeDetail As IncomeDetail)


        ' Unsaved contacts leave the line's IncomeContactID as it is, and SaveIncomeContact stamps
        ' it after the save returns an ID. Unlike AddAdjunctDetail, no duplicate check is made.
        If (Me.ID <> 0) Then
            'Add only when contact is already saved

            IncomeDetail.IncomeContactID = Me.ID

        End If

        m_IncomeDetails.Add(IncomeDetail)
    End Sub
    ''' <summary>
    ''' Adds an AdjunctDetail into this object
    ''' </summary>
    ''' <param name="AdjunctDetail">The AdjunctDetail instance that will be added to this IncomeContact.</param>        
    Public Sub AddAdjunctDetail(ByVal AdjunctDetail As AdjunctDetail)

        ' Records are matched by the pair IndividualID and AdjunctProgramID, not by reference. A
        ' second record for the same person and program is silently ignored and left unmodified.
        If Not m_AdjunctDetails.Any(Function(_AD) _AD.IndividualID = AdjunctDetail.IndividualID AndAlso _AD.AdjunctProgramID = AdjunctDetail.AdjunctProgramID) Then
            ' The current ID is stamped even when it is 0, that is, on a contact that has not been
            ' saved.
            AdjunctDetail.IncomeContactID = Me.ID
            m_AdjunctDetails.Add(AdjunctDetail)

        End If

    End Sub

    ''' <summary>
    ''' Removes an AdjunctDetail from this object
    ''' </summary>
    ''' <param name="AdjunctDetail">The AdjunctDetail instance that will be removed from this IncomeContact.</param>        
    Public Sub RemoveAdjunctDetail(ByVal AdjunctDetail As AdjunctDetail)

        If AdjunctDetail IsNot Nothing Then
            ' Matching on the same pair as AddAdjunctDetail lets a detached copy remove the stored
            ' original, which the ReCalculate methods rely on. SingleOrDefault throws if the pair
            ' occurs more than once, which can only happen when the list is assigned through the
            ' AdjunctDetails setter.
            Dim lAdjunctDetail As AdjunctDetail = m_AdjunctDetails.Where(Function(_AD) _AD.IndividualID = AdjunctDetail.IndividualID AndAlso _AD.AdjunctProgramID = AdjunctDetail.AdjunctProgramID).SingleOrDefault()

            If lAdjunctDetail IsNot Nothing Then
                m_AdjunctDetails.Remove(lAdjunctDetail)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False when there are no adjunct records, because the function then ends without an
    ''' explicit Return. A positive FosterIndividualID needs only one verified record. Family
    ''' contacts pass through three tests in order: a verified family-eligibility program, a
    ''' verified Medicaid-flagged match on an infant or pregnant member, or every living member
    ''' holding some verified record.
    ''' </summary>
    Private Function IsFamilyAdjunctEligible() As Boolean


        If AdjunctDetails IsNot Nothing AndAlso AdjunctDetails.Count > 0 Then
            If FosterIndividualID.HasValue AndAlso FosterIndividualID.Value > 0 Then
                Return AdjunctDetails.Any(Function(_AD) _AD.IsVerified)
            Else

                'check if there is a verified adjunct program in which the program is a family eligibility driver (IsFamilyEligible = true)
                If AdjunctDetails.Any(Function(_AD) _AD.AdjunctProgram.IsFamilyEligible AndAlso _AD.IsVerified) Then
                    Return True
                End If

                'else check if there is a verified adjunct program in which the program is a Medicaid Match (program name = Medicaid)
                Dim lMedicaidMatches As List(Of AdjunctDetail) = AdjunctDetails.Where(Function(_AD) Me.Family IsNot Nothing AndAlso _AD.AdjunctProgram.IsMedicaid AndAlso _AD.IsVerified).ToList()

                For Each _AD As AdjunctDetail In lMedicaidMatches

                    'check if that Member matched in Medicaid is Infant OR Pregnant Woman 
                    Dim lMember As Individual = Me.Family.LivingIndividuals.Where(Function(_I) _I.ID = _AD.IndividualID).SingleOrDefault

                    If lMember IsNot Nothing Then
                        Dim lMemberWICCategory As WicCategory = lMember.GetWICCategory()
                        'Return True if the matched member is child (CategoryI) OR pregnant woman (ChildOrWomanBirthDueDate)
                        If (lMember.IsChild AndAlso lMemberWICCategory = WicCategory.I) OrElse
                            (lMember.IsWoman AndAlso lMemberWICCategory = WicCategory.P) Then
                            Return True
                        End If

                    End If
                Next

                'else check if all members in family are verified with Any of adjunct programs
                Return Me.Family IsNot Nothing AndAlso Me.Family.LivingIndividuals.All(Function(_I) AdjunctDetails.Any(Function(_AD) _AD.IndividualID = _I.ID AndAlso _AD.IsVerified))
            End If

        End If

    End Function

    ''' <summary>
    ''' Removes a IncomeDetail from this object
    ''' </summary>
    ''' <param name="IncomeDetail">The IncomeDetail instance that will be removed from this IncomeContact.</param>
    ''' <remarks>Instance will be removed only if it is contained in this IncomeContact.</remarks>
    Public Sub RemoveIncomeDetail(ByVal IncomeDetail As IncomeDetail)

        ' Contains uses the list's equality test, so the argument must be the stored instance or
        ' compare equal to it. Otherwise nothing happens.
        If IncomeDetail IsNot Nothing _
            AndAlso Me.IncomeDetails.Contains(IncomeDetail) Then

            m_IncomeDetails.Remove(IncomeDetail)

            If m_RemovedIncomeDetails Is Nothing Then
                m_RemovedIncomeDetails = New List(Of Integer)
            End If

            ' The ID is recorded even when it is 0, so an unsaved line that was removed adds 0
            ' once.
            If Not m_RemovedIncomeDetails.Contains(IncomeDetail.ID) Then
                m_RemovedIncomeDetails.Add(IncomeDetail.ID)
            End If

        End If

    End Sub

    Public Sub SaveIncomeContact()

        ' Persist the Income Contact

        Dim lIncomeDetailIDs As List(Of Integer) = New List(Of Integer)
        Dim lAdjunctDetailIDs As List(Of Integer) = New List(Of Integer)
        Dim lScannedDocumentIDs As List(Of Integer) = New List(Of Integer)


        ' The data service returns the contact's ID and fills the three lists passed in with the
        ' IDs of the saved child rows.
        Me.ID = DataServicesFactory.GetCertificationDataService() _
            .AddOrUpdateIncomeContact(Me, Me.FamilyID, lIncomeDetailIDs, lAdjunctDetailIDs, lScannedDocumentIDs)

        If lIncomeDetailIDs.Count > 0 Then
            ' IDs are written back by position. The service is expected to return them in the same
            ' order as m_IncomeDetails and at least as many. With two lines and {41, 42}, the
            ' first line gets 41 and the second 42.
            For lIndex As Integer = 0 To m_IncomeDetails.Count - 1
                m_IncomeDetails.Item(lIndex).IncomeContactID = Me.ID
                m_IncomeDetails.Item(lIndex).ID = lIncomeDetailIDs.Item(lIndex)

            Next
        End If


        'Set AdjunctDetails.IncomeContactID and AdjunctDetails.ID
        'with recently added AdjunctDetails and their Ids
        If lAdjunctDetailIDs.Count > 0 Then
            ' Same positional write-back for adjunct records. Because AddAdjunctDetail drops
            ' duplicate pairs, the local list holds only unique pairs.
            For lIndex As Integer = 0 To m_AdjunctDetails.Count - 1
                m_AdjunctDetails.Item(lIndex).IncomeContactID = Me.ID
                m_AdjunctDetails.Item(lIndex).ID = lAdjunctDetailIDs.Item(lIndex)
            Next
        End If

        If lScannedDocumentIDs.Count > 0 Then
            ' Only the IDs of scanned documents are updated. Their owner link is not touched here.
            For lIndex As Integer = 0 To ScannedDocuments.Count - 1
                ScannedDocuments.Item(lIndex).ID = lScannedDocumentIDs.Item(lIndex)
            Next
        End If


    End Sub

    Public Shared Function GetAdjunctPrograms() As IList(Of AdjunctProgram)

        Return DataServicesFactory.GetCertificationDataService().GetAdjunctPrograms()

    End Function

    Public Function GetIncomeContact() As IncomeContact

        ' Returns a separate instance loaded from storage by this contact's ID. This object is not
        ' changed.
        Return DataServicesFactory.GetCertificationDataService() _
                                  .GetIncomeContactByID(Me.ID)

    End Function

    Public Function GetIncomeDetails() As IList(Of IncomeDetail)

        ' Reads the stored income lines for this ID. The result is not merged into IncomeDetails.
        Return DataServicesFactory.GetCertificationDataService() _
                                  .GetIncomeDetails(Me.ID)

    End Function

    Public Function GetAdjunctDetails() As IList(Of AdjunctDetail)

        Return DataServicesFactory.GetCertificationDataService() _
                                  .GetAdjunctDetails(Me.ID)

    End Function

    Public Function GetIncomeHistoryForFamily() As IList(Of IncomeHistoryItem)
        ' History is keyed by FamilyID, so a contact with FamilyID 0 asks for family 0.
        Return DataServicesFactory.GetCertificationDataService() _
                                  .GetIncomeContactHistoryByFamily(Me.FamilyID)
    End Function

    Public Function GetIncomeHistoryForFosterIndividual() As IList(Of IncomeHistoryItem)
        ' Without a foster individual, an empty list is returned instead of calling the service.
        If Me.FosterIndividualID.HasValue Then
            Return DataServicesFactory.GetCertificationDataService() _
                              .GetFosterIncomeContactHistory(Me.FosterIndividualID.Value)
        Else
            Return New List(Of IncomeHistoryItem)()
        End If

    End Function

    Public Shared Function SendIncomeHL7MessageToPhalcon(ByVal FosterIndividualID As Integer?, ByVal username As String, ByVal familyID As Integer, ByVal ClinicID As Integer, ByVal IndividualPhalconIDAssociation As Dictionary(Of String, String), ByVal IndividualChrNumberAssociation As Dictionary(Of String, String)) As Boolean

        ' The service takes familyID before username, the reverse of this method's parameter
        ' order, so callers should check which value goes where.
        Return DataServicesFactory.GetCertificationDataService() _
                            .SendIncomeHL7MessageToPhalcon(FosterIndividualID, familyID, username, ClinicID, IndividualPhalconIDAssociation, IndividualChrNumberAssociation)

    End Function

#End Region

    Private Shared Function GetCurrentIncomeEligibilities() As List(Of IncomeEligibilityAmount)

        Return DataServicesFactory.GetCertificationDataService() _
                                  .GetCurrentIncomeEligibilities() _
                                  .ToList()

    End Function

    Private Shared Function GetSelfDeclaredIncomeRanges() As List(Of SelfDeclaredIncomeRange)

        Return DataServicesFactory.GetCertificationDataService() _
                                  .GetSelfDeclaredIncomeRanges() _
                                  .ToList()

    End Function


    ''' <summary>
    ''' Calculates the total income of the Income contact.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CalculateTotalIncome() As Decimal

        Dim lTotalIncome As Decimal = 0

        ' With total frequency 1, amounts are summed without division. Otherwise each line is
        ' divided by its own frequency's CalculationFactor.
        If (Me.ctTotalIncomeFrequencyID.Value = 1) Then
            For Each _IncomeDetail As IncomeDetail In Me.IncomeDetails
                If (_IncomeDetail.ctIncomeFrequencyID > 0) Then
                    ' Hourly lines multiply in HoursPerWeek. Amount 10, 40 hours and Duration 52
                    ' add 20800; without hours, Amount 500 and Duration 12 add 6000. Lines with
                    ' frequency 0 or less add nothing.
                    lTotalIncome += If(_IncomeDetail.HoursPerWeek IsNot Nothing AndAlso _IncomeDetail.HoursPerWeek > 0, (_IncomeDetail.Amount * _IncomeDetail.HoursPerWeek.Value * _IncomeDetail.Duration), (_IncomeDetail.Amount * _IncomeDetail.Duration))
                End If
            Next
        Else
            For Each _IncomeDetail As IncomeDetail In Me.IncomeDetails
                If (_IncomeDetail.ctIncomeFrequencyID > 0) Then
                    ' Same products divided by the line's CalculationFactor. Amount 10, 40 hours,
                    ' Duration 4 and a factor of 2 add 800.
                    lTotalIncome += If(_IncomeDetail.HoursPerWeek IsNot Nothing AndAlso _IncomeDetail.HoursPerWeek > 0, (_IncomeDetail.Amount * _IncomeDetail.HoursPerWeek.Value * _IncomeDetail.Duration / _IncomeDetail.IncomeFrequency.CalculationFactor), (_IncomeDetail.Amount * _IncomeDetail.Duration / _IncomeDetail.IncomeFrequency.CalculationFactor))
                End If

            Next
        End If
        Return lTotalIncome
    End Function

    ''' <summary>
    ''' Gets the income eligibility for the family size.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetIncomeEligibilityAmount() As Decimal

        ' Expected infants count toward family size. FamilyCount 3 with ExpectedInfantCount 2
        ' looks up the row for size 5, and an empty infant count adds 0.
        m_TotalFamilyCount = Me.m_FamilyCount + (If(Not m_ExpectedInfantCount.HasValue, 0, m_ExpectedInfantCount.Value))
        ' m_TotalFamilyCount is passed through a field because List.Find accepts only a
        ' one-argument predicate, FindByFamilySize. It must be set before this call.
        Dim lIncomeEligibilityAmount As IncomeEligibilityAmount = IncomeEligibilityAmounts.Find(AddressOf FindByFamilySize)

        If lIncomeEligibilityAmount IsNot Nothing Then
            ' The column is chosen by the derived total frequency. A row with no matching size, or
            ' a frequency outside 1–5, falls through to -1.
            Select Case Me.ctTotalIncomeFrequencyID
                Case 1
                    Return lIncomeEligibilityAmount.AnnualAmount
                Case 2
                    Return lIncomeEligibilityAmount.MonthlyAmount
                Case 3
                    Return lIncomeEligibilityAmount.WeeklyAmount
                Case 4
                    Return lIncomeEligibilityAmount.BiWeeklyAmount
                Case 5
                    Return lIncomeEligibilityAmount.TwiceMonthlyAmount
                Case Else
                    Exit Select
            End Select
        End If

        Return -1D

    End Function

    ''' <summary>
    ''' Shared between GetIncomeEligibilityAmount and FindByFamilySize. It is only valid during a
    ''' lookup.
    ''' </summary>
    Private m_TotalFamilyCount As Integer

    Private Function FindByFamilySize(ByVal IncomeAmount As IncomeEligibilityAmount) As Boolean

        Return Object.Equals(IncomeAmount.FamilySize, m_TotalFamilyCount)

    End Function

    Private Function CheckIncomeEligibility() As Boolean


        Dim lIsEligibleIncome As Boolean = False
        ' Reading these properties runs both calculations afresh, using FamilyCount,
        ' ExpectedInfantCount and the current detail lines.
        Dim lIncomeEligibleAmount As Decimal = IncomeEligibleAmount
        Dim lTotalIncome As Decimal? = TotalIncome

        ' TotalIncome never returns Nothing in practice, so this branch is taken when the rounded
        ' total is exactly 0.
        If (lTotalIncome Is Nothing OrElse lTotalIncome = 0D) Then
            'Income is zero
            If (If(lkZeroIncomeReasonID.HasValue, (lkZeroIncomeReasonID.Value > 0), False)) Then
                lIsEligibleIncome = True
            End If
        Else
            'Income is not zero
            If (lIncomeEligibleAmount <> -1D AndAlso (If(lIncomeEligibleAmount >= lTotalIncome, True, False))) Then
                lIsEligibleIncome = True
            End If
        End If


        Return lIsEligibleIncome
    End Function

    Public Function CheckIsIncomeWithinValidPeriod() As Boolean
        ' Defaults to 0 months; only a family with a MigrantStatus gets 12. Family must resolve to
        ' an object, or reading MigrantStatus throws.
        Dim lMigrantMonthsValidFor As Integer

        If Me.Family.MigrantStatus IsNot Nothing Then
            lMigrantMonthsValidFor = 12
        End If

        ' DateDiff counts day boundaries from the contact date to the cutoff, so a result of 0 or
        ' less means the contact is on or after the cutoff. Non-migrant families use an offset of
        ' 0, so the cutoff is TormevoDate itself. Migrant families reach back 12 months: a
        ' contact 10 months old passes and one 13 months old fails.
        Return DateDiff(DateInterval.Day, Me.ContactDate, TormevoDate.AddMonths(-lMigrantMonthsValidFor)) <= 0
    End Function


    ''' <summary>
    ''' Recalculating the income on foster individual change
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function ReCalculateIncomeOnFosterChange(ByVal IndividualID As Integer) As Boolean


        Try
            ' The clone gets this contact's values through CopyValuesTo and is then reset to ID 0,
            ' unlocked and dated today, so saving it creates a new record. This instance itself is
            ' never changed.
            Dim lOldContact As New IncomeContact()
            CopyValuesTo(lOldContact)
            lOldContact.ID = Nothing
            lOldContact.IsLockedAfterCertification = False

            lOldContact.ContactDate = TormevoDate.Today
            lOldContact.ContactStaffAppUserID = 1   'System_Admin
            lOldContact.LastModifiedByAppUserID = 1

            ' Detached copies of the individual's adjunct records are made before any removal.
            ' They keep the data that will move to the new foster contact after the originals are
            ' dropped from the clone.
            Dim lOldAdjuncts As List(Of AdjunctDetail) = lOldContact.AdjunctDetails.Where(Function(_AD) _AD.IndividualID = IndividualID).Select(Function(_AD) New AdjunctDetail() With {.ID = _AD.ID, .IncomeContactID = _AD.IncomeContactID, .IndividualID = _AD.IndividualID, .lkAdjunctProofID = _AD.lkAdjunctProofID, .AdjunctProgramID = _AD.AdjunctProgramID, .AdjunctProgram = _AD.AdjunctProgram, .AdjunctProof = _AD.AdjunctProof, .ctWICCategoryID = _AD.ctWICCategoryID, .IsVerified = _AD.IsVerified, .VerifiedByAppUserID = _AD.VerifiedByAppUserID, .VerificationDate = _AD.VerificationDate, .ExternalProgramIdentifier = _AD.ExternalProgramIdentifier, .WICCategory = _AD.WICCategory}).ToList()

            ' RemoveAdjunctDetail matches on individual and program, so these copies remove the
            ' clone's own records.
            For Each _AD As AdjunctDetail In lOldAdjuncts
                lOldContact.RemoveAdjunctDetail(_AD)
            Next

            ' CopyValuesTo stamped the copied lines with the source contact's ID. They are reset
            ' to 0 so the save attaches them to the new record.
            For Each lIncomeDetail As IncomeDetail In lOldContact.IncomeDetails
                lIncomeDetail.IncomeContactID = 0
            Next

            For Each lAdjunctDetail As AdjunctDetail In lOldContact.AdjunctDetails
                lAdjunctDetail.IncomeContactID = 0
            Next

            lOldContact.SaveIncomeContact()

            ' The new contact covers only the foster individual: same family, FamilyCount 1, and
            ' no income lines.
            Dim lNewContact As New IncomeContact() With {.ContactDate = TormevoDate.Today, .ContactStaffAppUserID = 1, .LastModifiedByAppUserID = 1, .FamilyID = Me.FamilyID, .Family = Me.Family, .FosterIndividualID = IndividualID, .FamilyCount = 1}

            For Each _AD As AdjunctDetail In lOldAdjuncts

                Dim _ADNew As New AdjunctDetail()
                ' Clearing ID and IncomeContactID before copying makes the save insert a new
                ' adjunct row instead of reusing the original's ID.
                _AD.ID = 0
                _AD.IncomeContactID = 0
                _AD.CopyValuesTo(_ADNew)
                lNewContact.AddAdjunctDetail(_ADNew)
            Next
            lNewContact.SaveIncomeContact()


            Return True
        Catch ex As Exception

            ' Any failure stops the sequence where it occurs. A clone that was already saved stays
            ' saved.
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Saving the income contact on foster individual change.
    ''' </summary>
    ''' <remarks></remarks>

    Public Function ReCalculateIncomeOnFosterChange(ByVal IndividualID As Integer, ByVal NewWicCategory As Integer) As Boolean

        Try

            Dim lOldContact As New IncomeContact()
            CopyValuesTo(lOldContact)
            lOldContact.ID = Nothing
            lOldContact.IsLockedAfterCertification = False

            lOldContact.ContactDate = TormevoDate.Today
            lOldContact.ContactStaffAppUserID = 1   'System_Admin
            lOldContact.LastModifiedByAppUserID = 1

            ' Same extraction of the individual's adjunct records as the single-argument overload.
            ' The only difference comes later, when the moved records get a new WIC category.
            Dim lOldAdjuncts As List(Of AdjunctDetail) = lOldContact.AdjunctDetails.Where(Function(_AD) _AD.IndividualID = IndividualID).Select(Function(_AD) New AdjunctDetail() With {.ID = _AD.ID, .IncomeContactID = _AD.IncomeContactID, .IndividualID = _AD.IndividualID, .lkAdjunctProofID = _AD.lkAdjunctProofID, .AdjunctProgramID = _AD.AdjunctProgramID, .AdjunctProgram = _AD.AdjunctProgram, .AdjunctProof = _AD.AdjunctProof, .ctWICCategoryID = _AD.ctWICCategoryID, .IsVerified = _AD.IsVerified, .VerifiedByAppUserID = _AD.VerifiedByAppUserID, .VerificationDate = _AD.VerificationDate, .ExternalProgramIdentifier = _AD.ExternalProgramIdentifier, .WICCategory = _AD.WICCategory}).ToList()

            For Each _AD As AdjunctDetail In lOldAdjuncts
                lOldContact.RemoveAdjunctDetail(_AD)
            Next

            For Each lIncomeDetail As IncomeDetail In lOldContact.IncomeDetails
                lIncomeDetail.IncomeContactID = 0
            Next

            For Each lAdjuct As AdjunctDetail In lOldContact.AdjunctDetails
                lAdjuct.IncomeContactID = 0
            Next

            lOldContact.SaveIncomeContact()

            Dim lNewContact As New IncomeContact()
            lNewContact.ContactDate = TormevoDate.Today
            lNewContact.ContactStaffAppUserID = 1   'System_Admin
            lNewContact.LastModifiedByAppUserID = 1

            lNewContact.FamilyID = Me.FamilyID
            lNewContact.Family = Me.Family
            lNewContact.FosterIndividualID = IndividualID
            lNewContact.FamilyCount = 1

            For Each lAdjunct As AdjunctDetail In lOldAdjuncts
                Dim lNewAdjunct As AdjunctDetail = New AdjunctDetail()

                lAdjunct.ID = 0
                lAdjunct.IncomeContactID = 0
                ' The category must exist in Configuration.Current.WICCategories; Single throws
                ' otherwise, before the new contact is saved but after the clone already was.
                lAdjunct.WICCategory = Configuration.Current.WICCategories.Where(Function(x) x.ID = NewWicCategory).Single

                lAdjunct.CopyValuesTo(lNewAdjunct)
                lNewContact.AddAdjunctDetail(lNewAdjunct)
            Next

            lNewContact.SaveIncomeContact()


            Return True
        Catch ex As Exception

            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Recalculating the income on family transfer from one clinic to another.
    ''' </summary>
    ''' <param name="IndividualIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function ReCalculateIncomeOnFamilyTransfer(ByVal IndividualIDs As List(Of Integer)) As Boolean
        Try

            Dim lOldContact As New IncomeContact()
            CopyValuesTo(lOldContact)
            lOldContact.ID = Nothing
            lOldContact.IsLockedAfterCertification = False

            lOldContact.ContactDate = TormevoDate.Today
            lOldContact.ContactStaffAppUserID = 1   'System_Admin
            lOldContact.LastModifiedByAppUserID = 1

            ' Every adjunct record belonging to any listed individual is taken out. Unlike the
            ' foster methods, no second contact is created, so these records are not carried
            ' anywhere.
            Dim lOldAdjuncts As List(Of AdjunctDetail) = lOldContact.AdjunctDetails.Where(Function(_AD) IndividualIDs.Contains(_AD.IndividualID)).Select(Function(_AD) New AdjunctDetail() With {.ID = _AD.ID, .IncomeContactID = _AD.IncomeContactID, .IndividualID = _AD.IndividualID, .lkAdjunctProofID = _AD.lkAdjunctProofID, .AdjunctProgramID = _AD.AdjunctProgramID, .AdjunctProgram = _AD.AdjunctProgram, .AdjunctProof = _AD.AdjunctProof, .ctWICCategoryID = _AD.ctWICCategoryID, .IsVerified = _AD.IsVerified, .VerifiedByAppUserID = _AD.VerifiedByAppUserID, .VerificationDate = _AD.VerificationDate, .ExternalProgramIdentifier = _AD.ExternalProgramIdentifier, .WICCategory = _AD.WICCategory}).ToList()

            For Each _AD As AdjunctDetail In lOldAdjuncts
                lOldContact.RemoveAdjunctDetail(_AD)
            Next

            For Each lIncomeDetail As IncomeDetail In lOldContact.IncomeDetails
                lIncomeDetail.IncomeContactID = 0
            Next

            For Each lAdjunctDetail As AdjunctDetail In lOldContact.AdjunctDetails
                lAdjunctDetail.IncomeContactID = 0
            Next

            ' Only the clone without the transferred individuals' adjuncts is saved.
            lOldContact.SaveIncomeContact()

            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Saving the income contact on change of wic category
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <param name="NewWicCategory"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function ReCalculateIncomeOnWICCategoryChange(ByVal IndividualID As Integer, ByVal NewWicCategory As Integer) As Boolean
        Dim lIsFamilyNewlyEligible As Boolean

        Try

            Dim lOldContact As New IncomeContact()
            CopyValuesTo(lOldContact)
            lOldContact.ID = Nothing
            lOldContact.IsLockedAfterCertification = False

            lOldContact.ContactDate = TormevoDate.Today
            lOldContact.ContactStaffAppUserID = 1   'System_Admin
            lOldContact.LastModifiedByAppUserID = 1

            ' The individual's adjunct records are taken out and then put back on the same clone
            ' as fresh copies carrying the new WIC category.
            Dim lOldAdjuncts As List(Of AdjunctDetail) = lOldContact.AdjunctDetails.Where(Function(_AD) _AD.IndividualID = IndividualID).Select(Function(_AD) New AdjunctDetail() With {.ID = _AD.ID, .IncomeContactID = _AD.IncomeContactID, .IndividualID = _AD.IndividualID, .lkAdjunctProofID = _AD.lkAdjunctProofID, .AdjunctProgramID = _AD.AdjunctProgramID, .AdjunctProgram = _AD.AdjunctProgram, .AdjunctProof = _AD.AdjunctProof, .ctWICCategoryID = _AD.ctWICCategoryID, .IsVerified = _AD.IsVerified, .VerifiedByAppUserID = _AD.VerifiedByAppUserID, .VerificationDate = _AD.VerificationDate, .ExternalProgramIdentifier = _AD.ExternalProgramIdentifier, .WICCategory = _AD.WICCategory}).ToList()

            For Each _AD As AdjunctDetail In lOldAdjuncts
                lOldContact.RemoveAdjunctDetail(_AD)
            Next

            For Each lIncomeDetail As IncomeDetail In lOldContact.IncomeDetails
                lIncomeDetail.IncomeContactID = 0
            Next

            For Each lAdjuct As AdjunctDetail In lOldContact.AdjunctDetails
                lAdjuct.IncomeContactID = 0
            Next

            For Each lAdjunct As AdjunctDetail In lOldAdjuncts
                Dim lNewAdjunct As AdjunctDetail = New AdjunctDetail()

                lAdjunct.ID = 0
                lAdjunct.IncomeContactID = 0
                lAdjunct.WICCategory = Configuration.Current.WICCategories.Where(Function(x) x.ID = NewWicCategory).Single

                lAdjunct.CopyValuesTo(lNewAdjunct)
                ' Each pair was removed above, so AddAdjunctDetail accepts the replacements
                ' without hitting its duplicate check.
                lOldContact.AddAdjunctDetail(lNewAdjunct)
            Next

            ' Eligibility is read from the rebuilt clone, so it reflects the new category before
            ' the save.
            lIsFamilyNewlyEligible = lOldContact.IsFamilyEligible
            lOldContact.SaveIncomeContact()

            Return True
        Catch ex As Exception

            Throw ex
        End Try

    End Function

    Public Sub CopyValuesTo(ByRef Target As IncomeContact)

        ' Copies field by field. ID is set first, so the AddIncomeDetail and AddAdjunctDetail
        ' calls below stamp the copied children with this contact's ID when it is non-zero.
        With Target
            .ID = Me.ID
            .ContactDate = Me.ContactDate
            ' The staff user becomes the currently logged-in user, not the source contact's user.
            .ContactStaffAppUser = AppUser.LoggedInUser
            .CreatedDate = Me.CreatedDate
            .LastModifiedDate = Me.LastModifiedDate
            .FamilyID = Me.FamilyID
            .FosterIndividualID = Me.FosterIndividualID
            .FamilyCount = Me.FamilyCount
            ' ZeroIncomeReason is assigned before lkZeroIncomeReasonID, so the explicit ID
            ' assignment wins if the two differ.
            .ZeroIncomeReason = Me.ZeroIncomeReason
            .ExpectedInfantCount = Me.ExpectedInfantCount
            .SelfDeclaredIncomeRangeID = Me.SelfDeclaredIncomeRangeID
            .SelfDeclaredIncome = Me.SelfDeclaredIncome
            .lkZeroIncomeReasonID = Me.lkZeroIncomeReasonID
            .ProofOfMultipleGestationID = Me.ProofOfMultipleGestationID
            .IsLockedAfterCertification = Me.IsLockedAfterCertification
            ' Comment threads are carried over only from unlocked contacts. A locked source leaves
            ' the target's CommentThreadID unchanged.
            If (Me.IsLockedAfterCertification = False) Then
                .CommentThreadID = Me.CommentThreadID
            End If


            'set all the details
            If Me.m_IncomeDetails IsNot Nothing Then
                ' Income and adjunct lines are copied deeply through their own CopyValuesTo and
                ' added through the Add methods, so the duplicate-pair rule for adjunct records
                ' applies to the copy.
                .IncomeDetails = New List(Of IncomeDetail)
                For Each incomedetail As IncomeDetail In Me.m_IncomeDetails
                    Dim lNewIncomeDetail As New IncomeDetail()
                    incomedetail.CopyValuesTo(lNewIncomeDetail)
                    .AddIncomeDetail(lNewIncomeDetail)
                Next
            End If

            If Me.m_AdjunctDetails IsNot Nothing Then
                .AdjunctDetails = New List(Of AdjunctDetail)
                For Each lAdjunctDetail As AdjunctDetail In m_AdjunctDetails
                    Dim lNewAdjunctDetail As New AdjunctDetail()
                    lAdjunctDetail.CopyValuesTo(lNewAdjunctDetail)
                    .AddAdjunctDetail(lNewAdjunctDetail)
                Next
            End If

            If Me.ScannedDocuments IsNot Nothing Then
                For Each lScannedDocument As ContactScannedDocument In Me.ScannedDocuments
                    ' Scanned documents are appended as the same instances, not copies, and are
                    ' added to whatever the target already holds.
                    .ScannedDocuments.Add(lScannedDocument)
                Next
            End If

        End With

    End Sub

End Class
