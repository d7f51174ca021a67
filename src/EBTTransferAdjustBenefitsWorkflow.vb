Imports Tormevo.Service.Contracts
''' <summary>
''' Voids existing EBT benefits and issues replacement food instruments, either to a receiving
''' family on transfer or to the same family on a package change.
''' </summary>
Public Class EBTTransferAdjustBenefitsWorkflow
    Inherits EBTAdjustBenefitsWorkflow

    Protected Property CurrentPrintedName As String
    Protected Property CurrentFirstName As String
    Protected Property CurrentLastName As String

    Protected Property PrintedName As String
    Protected Property FirstName As String
    Protected Property LastName As String

    Protected Property CurrentReplacementID As Int32?

    Protected Property ForTransfer As Boolean

    ''' <summary>
    ''' All dependencies are handed straight to EBTAdjustBenefitsWorkflow; this class adds no setup
    ''' of its own.
    ''' </summary>
    Public Sub New(ByVal svc As IDataService, AdjustBenefitsCallback As Func(Of EBTAdjustBenefitsRequest, EBTResponseMessage), ByVal DisconnectedServerID As Integer, ByVal GetNextSerialNumberCallback As Func(Of Integer, Integer, Decimal))
        MyBase.New(svc, AdjustBenefitsCallback, DisconnectedServerID, GetNextSerialNumberCallback)

    End Sub

    ''' <summary>
    ''' Sets the names printed on new instruments. Current* names are the source holder's, and the
    ''' unprefixed names are the receiver's.
    ''' </summary>
    Private Sub SetPrintedNames(CurrentFamilyID As Int32, ReceivingFamilyID As Int32, SelectedIndividualParticipations As List(Of Participation), IsFosterChild As Boolean)
        If IsFosterChild Then
            Dim ind As Individual = Nothing
            ' For a foster child the benefits follow the individual, so the first selected
            ' participation's individual supplies both the current and the receiving names.
            ind = Family.GetIndividual(SelectedIndividualParticipations(0).IndividualID)

            CurrentPrintedName = ind.FullName()
            CurrentFirstName = ind.FirstNameMiddleInitial
            CurrentLastName = ind.LastName
            PrintedName = CurrentPrintedName
            FirstName = CurrentFirstName
            LastName = CurrentLastName
        Else
            Dim currentFamily = Family.GetFamily(CurrentFamilyID)
            CurrentPrintedName = currentFamily.ParentGuardian1.FullName
            CurrentFirstName = currentFamily.ParentGuardian1.FirstNameMiddleInitial
            CurrentLastName = currentFamily.ParentGuardian1.LastName

            ' When the families match, the receiving names are those of the current family's
            ' guardian, without a second lookup.
            Dim receivingFamily = currentFamily
            If (CurrentFamilyID <> ReceivingFamilyID) Then
                receivingFamily = Family.GetFamily(ReceivingFamilyID)
            End If

            PrintedName = receivingFamily.ParentGuardian1.FullName
            FirstName = receivingFamily.ParentGuardian1.FirstNameMiddleInitial
            LastName = receivingFamily.ParentGuardian1.LastName
        End If
    End Sub

    ''' <summary>
    ''' TransferBenefits moves the benefits from the already issued food instrument to the new food instruments for 3 different dates.
    ''' 1. The new Fam FirstUse and Fam LastUse -- The benefits cannot be moved to any other family until their Fam FirstUse date.  Therefore, we have to transfer all the benefits now that are good to move to the receiving family and then also at their Fam FirstUse -- each food instrument only has one set of dates so we have to issue a second food instrument for the new family for their new Fam First use & Fam Last use dates.
    ''' 2. The current family FamFirstUse and FamLastUse is also updated to the new value and the current money is all removed from the current family card and moved to the receiving family card.  This is accomplished by transferring all benefits to the new family then creating a Void for the exact Food Instruments and participations to the old family with a new Food instrument for the new values.
    ''' 3. To handle the Gap Check situation, the Gap First Use Date and the Gap Last Use Date initially issued to the current family must be transfered to the new receiving family.  This is accomplished by issuing a Food Instrument for the new family with the Gap First Use and Last Use dates.  When this function completes it will put that Food Instrument into the database.  When they later change the new family First and last use dates, the funds issued under the Gap dates will be zeroed out.  This works fine as they are only transferring it because the old family is no longer going to have access to those funds anyway since they are requesting that the funds be moved to the new family.
    ''' </summary>
    Public Function TransferBenefits(CurrentFamilyID As Int32, ReceivingFamilyID As Int32, SelectedClinicID As Int32, CurrentFamilyFirstUseDate As Date, CurrentFamilyLastUseDate As Date, NewFirstUseDate As Date, NewLastUseDate As Date, GapFirstUseDate As Date, GapLastUseDate As Date, BenefitsTransferring As List(Of FoodIssuanceAggregation), GAPBenefits As List(Of FoodIssuanceAggregation), SelectedIndividualParticipations As List(Of Participation), IsFosterChild As Boolean) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        ' Nothing is recorded or sent when no participation is selected, or when neither benefit
        ' list has entries. The empty result signals "nothing done".
        If SelectedIndividualParticipations Is Nothing OrElse SelectedIndividualParticipations.Count = 0 OrElse ((BenefitsTransferring Is Nothing OrElse BenefitsTransferring.Count = 0) AndAlso (GAPBenefits Is Nothing OrElse GAPBenefits.Count = 0)) Then
            Return New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        End If

        Dim ebtVoids As New List(Of EBTVoid)
        Dim foodInstrumentIds As New List(Of Int32?)

        SetPrintedNames(CurrentFamilyID, ReceivingFamilyID, SelectedIndividualParticipations, IsFosterChild)

        If (BenefitsTransferring IsNot Nothing AndAlso BenefitsTransferring.Count > 0) Then
            If (IsFosterChild) Then
                ' For a foster child the void is keyed on the individual rather than the family.
                ' Its month comes from the first selected participation.
                Dim ebtVoid As EBTVoid = EBTVoid.CreateEBTVoidForFosterChild(SelectedIndividualParticipations(0).IndividualID, SelectedClinicID, CurrentFamilyFirstUseDate, CurrentFamilyLastUseDate, SelectedIndividualParticipations(0).OperationalParticipationMonthID, BenefitsTransferring)
                ebtVoid.AddOrUpdate()
                ebtVoids.Add(ebtVoid)
            Else
                Dim ebtVoid As EBTVoid = EBTVoid.CreateEBTVoid(CurrentFamilyID, SelectedClinicID, CurrentFamilyFirstUseDate, CurrentFamilyLastUseDate, SelectedIndividualParticipations(0).OperationalParticipationMonthID, BenefitsTransferring)
                ebtVoid.AddOrUpdate()
                ebtVoids.Add(ebtVoid)
            End If

            ' The transferred benefits go onto a new instrument for the receiving family, valid
            ' from NewFirstUseDate to NewLastUseDate.
            Dim foodInstrument = Model.FoodInstrument.CreateFoodInstrument(NewFirstUseDate, NewLastUseDate, ReceivingFamilyID, SelectedClinicID, 1,
                                                                                   PrintedName, FirstName, LastName, BenefitsTransferring)
            foodInstrument.Save(0)
            foodInstrumentIds.Add(foodInstrument.ID)
        End If

        If (GAPBenefits IsNot Nothing AndAlso GAPBenefits.Count > 0) Then
            ' GAP benefits need their own instrument because each instrument carries only one pair
            ' of use dates.
            Dim foodInstrument = Model.FoodInstrument.CreateFoodInstrument(GapFirstUseDate, GapLastUseDate, ReceivingFamilyID, SelectedClinicID, 1,
                                                                                   PrintedName, FirstName, LastName, GAPBenefits)
            foodInstrument.Save(0)
            foodInstrumentIds.Add(foodInstrument.ID)

            'Need to add a null value to the ebt void transaction so the indexes of all collections line up
            ebtVoids.Add(Nothing)
        End If

        ' An individual selected through several participations is linked only once to each
        ' instrument and void.
        Dim distinctIndividuals As List(Of Int32) = SelectedIndividualParticipations.Select(Function(iPart) iPart.IndividualID).Distinct().ToList()

        'UpdateParticipation, Set Participation to is qualified
        If (foodInstrumentIds IsNot Nothing) Then

            'Actual food instrument participations
            For Each FoodInstrumentId As Int32? In foodInstrumentIds
                ' A Nothing ID compares as Nothing, which If treats as False, so placeholder
                ' entries get no participation update.
                If (FoodInstrumentId > 0) Then
                    Dim request As New EBTUpdateParticipationRequest(New Int32() {FoodInstrumentId.Value}, distinctIndividuals, True)
                    UpdateFoodInstrumentParticipation(request)
                End If
            Next
        End If

        'Actually PUT BENEFITS in the FoodInstrument
        Me.ForTransfer = True

        'DONE, Now Issue EBTAdjustBenefitsRequests!
        Return ReplaceEBTFoodBenefitsCore(Nothing, ebtVoids, foodInstrumentIds, distinctIndividuals)
    End Function

    ''' <summary>
    ''' This function is called to replace all benefits when the food package is changed, not to transfer benefits to a new family.
    ''' </summary>
    Public Function ReplaceCurrentBenefits(CurrentFamilyID As Int32, SelectedClinicID As Int32, CurrentFamilyFirstUseDate As Date, CurrentFamilyLastUseDate As Date, BenefitsToIssue As List(Of FoodIssuanceAggregation), BenefitsToVoid As List(Of FoodIssuanceAggregation), SelectedIndividualParticipations As List(Of Participation), IsFosterChild As Boolean) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        ' A package replacement needs participations, benefits to issue and benefits to void all
        ' non-empty. Otherwise it returns an empty list and does nothing.
        If SelectedIndividualParticipations Is Nothing OrElse SelectedIndividualParticipations.Count = 0 OrElse
                BenefitsToIssue Is Nothing OrElse BenefitsToIssue.Count = 0 OrElse
                BenefitsToVoid Is Nothing OrElse BenefitsToVoid.Count = 0 Then
            Return New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        End If

        Dim ebtVoids As New List(Of EBTVoid)
        Dim foodInstrumentIds As New List(Of Int32?)

        ' The same family ID is passed twice, so printed and current names are both the current
        ' family's guardian.
        SetPrintedNames(CurrentFamilyID, CurrentFamilyID, SelectedIndividualParticipations, IsFosterChild)

        If (BenefitsToVoid IsNot Nothing AndAlso BenefitsToVoid.Count > 0) Then
            If (IsFosterChild) Then
                Dim ebtVoid As EBTVoid = EBTVoid.CreateEBTVoidForFosterChild(SelectedIndividualParticipations(0).IndividualID, SelectedClinicID, CurrentFamilyFirstUseDate, CurrentFamilyLastUseDate, SelectedIndividualParticipations(0).OperationalParticipationMonthID, BenefitsToVoid)
                ebtVoid.AddOrUpdate()
                ebtVoids.Add(ebtVoid)
            Else
                Dim ebtVoid As EBTVoid = EBTVoid.CreateEBTVoid(CurrentFamilyID, SelectedClinicID, CurrentFamilyFirstUseDate, CurrentFamilyLastUseDate, SelectedIndividualParticipations(0).OperationalParticipationMonthID, BenefitsToVoid)
                ebtVoid.AddOrUpdate()
                ebtVoids.Add(ebtVoid)
            End If
        Else
            ebtVoids.Add(Nothing)
        End If

        If (BenefitsToIssue IsNot Nothing AndAlso BenefitsToIssue.Count > 0) Then
            Dim foodInstrument = Model.FoodInstrument.CreateFoodInstrument(CurrentFamilyFirstUseDate, CurrentFamilyLastUseDate, CurrentFamilyID, SelectedClinicID, 1,
                                                                     PrintedName, FirstName, LastName, BenefitsToIssue)
            foodInstrument.Save(0)
            foodInstrumentIds.Add(foodInstrument.ID)
        Else
            foodInstrumentIds.Add(Nothing)
        End If

        Dim distinctIndividuals As List(Of Int32) = SelectedIndividualParticipations.Select(Function(iPart) iPart.IndividualID).Distinct().ToList()

        'UpdateParticipation, Set Participation to is qualified
        If (foodInstrumentIds IsNot Nothing) Then

            'Actual food instrument participations
            For Each FoodInstrumentId As Int32? In foodInstrumentIds
                If (FoodInstrumentId > 0) Then
                    Dim request As New EBTUpdateParticipationRequest(New Int32() {FoodInstrumentId.Value}, distinctIndividuals, True)
                    UpdateFoodInstrumentParticipation(request)
                End If
            Next
        End If

        'Actually PUT BENEFITS in the FoodInstrument
        Me.ForTransfer = False

        'DONE, Now Issue EBTAdjustBenefitsRequests!
        Return ReplaceEBTFoodBenefitsCore(Nothing, ebtVoids, foodInstrumentIds, distinctIndividuals)

    End Function

    ''' <summary>
    ''' Records the planned voids and issues first, then sends them. The caller gets every
    ''' request/response pair, including any reversals.
    ''' </summary>
    Private Function ReplaceEBTFoodBenefitsCore(ByVal FoodInstrumentIdsToVoid As List(Of Int32?), ByVal ebtVoids As List(Of EBTVoid), ByVal newFoodInstrumentIds As List(Of Int32?), SelectedIndividualIDs As List(Of Int32)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        Dim VoidCount As Int32 = 0
        Dim SavedEBTReplacementId As Int32 = 0

        ' Both callers here pass Nothing, so in practice VoidCount is ebtVoids.Count alone.
        If (FoodInstrumentIdsToVoid IsNot Nothing) Then VoidCount = FoodInstrumentIdsToVoid.Count
        If (ebtVoids IsNot Nothing) Then VoidCount += ebtVoids.Count

        ' Each void is paired by position with an entry of newFoodInstrumentIds when recording, so
        ' more voids than new instruments would index past the list. In that case this returns the
        ' AdjustBenefits error 2006 and records nothing.
        If (VoidCount > newFoodInstrumentIds.Count) Then
            Return EBTRequestResponsePair(Of EBTAdjustBenefitsRequest).CreateList(Nothing, New EBTResponseMessage("AdjustBenefits", "2006"))
        End If

        'Record the info so Benefits can be reverted in case anything goes wrong.
        SavedEBTReplacementId = Me.RecordReplacementDataPriorToInterfacingEBTSoThatPartialTransactionsCanBeReverted(FoodInstrumentIdsToVoid, ebtVoids, newFoodInstrumentIds, SelectedIndividualIDs)
        ' The ID is kept on the instance so later steps can find this replacement's records.
        Me.CurrentReplacementID = SavedEBTReplacementId

        Dim requestResponses As New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        ' Voids are sent before issues, so benefits leave the old instrument before any new
        ' instrument is funded.
        Dim voidResults As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)) = ExecuteAllVoidOperationsForTheReplacementFunction(SavedEBTReplacementId)
        requestResponses.AddRange(voidResults)

        ' do issues
        Dim issueResults As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)) = ExecuteIssuanceOperationsForTheReplacementFunction(SavedEBTReplacementId)
        requestResponses.AddRange(issueResults)

        ' A single unrecoverable pair rolls back the whole replacement: successful issues first,
        ' then successful voids. After that, instruments and participations are voided locally by
        ' serial number.
        If requestResponses.Any(Function(r) r.IsUnrecoverableFailure()) Then
            'Some transactions failed with a permanent error.  The passed in transactions are now in an unknown state and must be reversed.
            'Issues
            requestResponses.AddRange(ReverseIssueTransactionsThatSucceededPriorToFailure(SavedEBTReplacementId, SelectedIndividualIDs))
            'Voids
            requestResponses.AddRange(ReverseVoidTransactionsThatSucceededPriorToFailure(SavedEBTReplacementId, SelectedIndividualIDs))

            'Get Serial Numbers from issues and Voids
            Dim TransactionSerialNumbers As List(Of Decimal) = requestResponses.Where(Function(pair) pair.Request IsNot Nothing AndAlso pair.Request.UniqueBenefitID <> 0).Select(Function(pair) pair.Request.UniqueBenefitID.Value).Distinct().ToList()

            VoidFoodInstrumentsBase(Nothing, TormevoDate.Today, Nothing, TransactionSerialNumbers)
            VoidFoodInstrumentParticipationBase(Nothing, TransactionSerialNumbers)

        Else
            ' A transfer stops before finalizing participation. Only a package replacement marks
            ' participation as finalized here.
            If Not Me.ForTransfer Then
                'Set Participation to IsFinalized
                Dim TransactionSerialNumbers As List(Of Decimal) = requestResponses.Where(Function(pair) pair.Request IsNot Nothing AndAlso pair.Request.UniqueBenefitID <> 0).Select(Function(pair) pair.Request.UniqueBenefitID.Value).Distinct().ToList()
                FinalizeParticipation(TransactionSerialNumbers, SelectedIndividualIDs)
            End If
        End If

        Return requestResponses
    End Function

    ''' <summary>
    ''' Record the info so Benefits can be reverted in case anything goes wrong.
    ''' </summary>
    Private Function RecordReplacementDataPriorToInterfacingEBTSoThatPartialTransactionsCanBeReverted(ByVal FoodInstrumentIdsToVoid As List(Of Int32?), ByVal ebtVoids As List(Of EBTVoid), ByVal newFoodInstrumentIds As List(Of Int32?), SelectedIndividualIDs As List(Of Int32)) As Int32
        Using Context As New Model.FoodContext(Me.DataService)

            Dim ReplacementDetails As New List(Of EBTReplacementDetail)
            Dim INewInstrumentPosition As Int32 = 0


            'Voids for food instruments that have ID's
            If (FoodInstrumentIdsToVoid IsNot Nothing) Then
                For Each FoodInstrumentId As Int32? In FoodInstrumentIdsToVoid
                    Dim VoidTransaction As New EBTVoidTransaction()
                    VoidTransaction.FoodInstrumentId = FoodInstrumentId
                    VoidTransaction.ctEBTErrorCodeID = Model.EBTConfiguration.GetSuccessfulErrorCodeId()
                    VoidTransaction.IsSuccessfullyCommunicated = False
                    VoidTransaction.ErrorDateTime = TormevoDateTime.Now
                    If (VoidTransaction.FoodInstrumentId.HasValue) Then
                        ' A Nothing instrument ID still gets a void transaction row, but no serial
                        ' number is drawn for it.
                        VoidTransaction.SerialNumber = Me.GetNextSerialNumber(1)
                    End If
                    Context.EBTVoidTransactions.InsertOrUpdate(VoidTransaction)
                    ' VoidTransaction.ID is read just below to link individuals and details, so
                    ' the save has to come first.
                    Context.SaveChanges()

                    'Void Transaction To individual
                    If (SelectedIndividualIDs IsNot Nothing) Then
                        For Each individualId As Int32 In SelectedIndividualIDs
                            Dim voidTransactionToIndividual = New EBTVoidTransactionToIndividual
                            voidTransactionToIndividual.EBTVoidTransactionID = VoidTransaction.ID
                            voidTransactionToIndividual.IndividualID = individualId

                            Context.EBTVoidTransactionToIndividuals.InsertOrUpdate(voidTransactionToIndividual)
                            Context.SaveChanges()
                        Next

                    End If
                    'CREATE DETAIL BASED ON NEW FOODINSTRUMENTIDS LIST.
                    ReplacementDetails.Add(New EBTReplacementDetail With {.EBTVoidTransactionID = VoidTransaction.ID, .ReplacementFoodInstrumentID = newFoodInstrumentIds(INewInstrumentPosition)})
                    INewInstrumentPosition += 1
                Next
            End If


            'Voids for ebtVoids without ID's
            If (ebtVoids IsNot Nothing) Then

                For Each EBTVoid In ebtVoids
                    Dim VoidTransaction As New EBTVoidTransaction()
                    VoidTransaction.ctEBTErrorCodeID = Model.EBTConfiguration.GetSuccessfulErrorCodeId()
                    VoidTransaction.IsSuccessfullyCommunicated = False
                    VoidTransaction.ErrorDateTime = TormevoDateTime.Now
                    If EBTVoid IsNot Nothing Then
                        VoidTransaction.EBTVoidID = EBTVoid.ID
                        ' Only a real void gets an EBTVoidID and a serial number. The placeholder
                        ' row for a GAP entry still gets a transaction and a detail so positions
                        ' stay aligned.
                        VoidTransaction.SerialNumber = Me.GetNextSerialNumber(1)
                    End If
                    Context.EBTVoidTransactions.InsertOrUpdate(VoidTransaction)
                    Context.SaveChanges()

                    'Void Transaction To individual
                    If (SelectedIndividualIDs IsNot Nothing) Then
                        For Each individualId As Int32 In SelectedIndividualIDs
                            Dim voidTransactionToIndividual = New EBTVoidTransactionToIndividual
                            voidTransactionToIndividual.EBTVoidTransactionID = VoidTransaction.ID
                            voidTransactionToIndividual.IndividualID = individualId

                            Context.EBTVoidTransactionToIndividuals.InsertOrUpdate(voidTransactionToIndividual)
                            Context.SaveChanges()
                        Next
                    End If

                    'CREATE DETAIL BASED ON NEW FOODINSTRUMENTIDS LIST.
                    ReplacementDetails.Add(New EBTReplacementDetail With {.EBTVoidTransactionID = VoidTransaction.ID, .ReplacementFoodInstrumentID = newFoodInstrumentIds(INewInstrumentPosition)})
                    INewInstrumentPosition += 1

                Next
            End If

            'Create New Replacement Record.
            Dim replacement As New EBTReplacement
            ' The replacement row is saved first so its ID exists before the details are given
            ' EBTReplacementID.
            Context.EBTReplacements.InsertOrUpdate(replacement)
            Context.SaveChanges()

            'Save ReplacementDetails
            For Each ebtRpDetail As EBTReplacementDetail In ReplacementDetails
                ebtRpDetail.EBTReplacementID = replacement.ID
                Context.EBTReplacementDetails.InsertOrUpdate(ebtRpDetail)
                Context.SaveChanges()
            Next

            Return replacement.ID
        End Using

    End Function

    ''' <summary>
    ''' For any previously succeeded ISSUE operations, need to reverse those operations.
    ''' </summary>
    ''' <param name="SavedEBTReplacementId"></param>
    ''' <param name="SelectedIndividualIDs"></param>
    Private Function ReverseIssueTransactionsThatSucceededPriorToFailure(ByVal SavedEBTReplacementId As Int32, SelectedIndividualIDs As List(Of Int32)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        Dim distinctIndividualIDs As New List(Of Decimal)

        ' Despite its name, this holds the unrecoverable codes. The query below reverses issues
        ' that reached EBT, or whose logged code is outside this set.
        Dim recoverableErrorCodeIDs As List(Of Int32) = EBTConfiguration.GetUnrecoverableEBTAdjustBenefitsErrorCodeIDs()

        'Get Transactions for the Replacement
        Dim replacementDetails As New List(Of EBTReplacementDetail)
        Using Context = New FoodContext(Me.DataService)
            ' One instrument can have several failure logs, so Distinct keeps each detail once.
            replacementDetails = (From d In Context.EBTReplacementDetails
                                  Join l In Context.EBTAdjustBenefitsFailureLogs On d.ReplacementFoodInstrumentID Equals l.FoodInstrumentID
                                  Where d.EBTReplacementID = SavedEBTReplacementId AndAlso (l.IsSuccessfullyCommunicated OrElse Not recoverableErrorCodeIDs.Contains(l.ctEBTErrorCodeID))
                                  Select d).Distinct().ToList()
        End Using

        'HAVE to create void transactions for the issueTransactions being reversed.
        If (replacementDetails IsNot Nothing AndAlso replacementDetails.Any()) Then
            Using Context = New FoodContext(Me.DataService)
                For Each replacementDetail As EBTReplacementDetail In replacementDetails

                    Dim reversalTransaction As New EBTVoidTransaction()
                    reversalTransaction.FoodInstrumentId = replacementDetail.ReplacementFoodInstrumentID
                    reversalTransaction.ctEBTErrorCodeID = Model.EBTConfiguration.GetSuccessfulErrorCodeId()
                    reversalTransaction.IsSuccessfullyCommunicated = False
                    reversalTransaction.ErrorDateTime = TormevoDateTime.Now
                    reversalTransaction.SerialNumber = Me.GetNextSerialNumber(1)
                    ' This list collects the serial numbers of the reversal voids, which are what
                    ' ProcessEBTAdjustBenefitsRequests receives, not individual IDs.
                    distinctIndividualIDs.Add(reversalTransaction.SerialNumber)
                    Context.EBTVoidTransactions.InsertOrUpdate(reversalTransaction)
                    Context.SaveChanges()

                    'Void Transaction To individual
                    If (SelectedIndividualIDs IsNot Nothing) Then
                        For Each individualId As Int32 In SelectedIndividualIDs
                            Dim voidTransactionToIndividual = New EBTVoidTransactionToIndividual
                            voidTransactionToIndividual.EBTVoidTransactionID = reversalTransaction.ID
                            voidTransactionToIndividual.IndividualID = individualId

                            Context.EBTVoidTransactionToIndividuals.InsertOrUpdate(voidTransactionToIndividual)
                            Context.SaveChanges()
                        Next
                    End If
                    'Note the Void Transaction of the ISSUE Transaction being reversed here.
                    replacementDetail.ReversalEBTVoidTransactionID = reversalTransaction.ID
                    Context.EBTReplacementDetails.InsertOrUpdate(replacementDetail)
                    Context.SaveChanges()
                Next
            End Using

        End If

        ' The reversal voids recorded above are sent now, so their pairs join the caller's result.
        Return ProcessEBTAdjustBenefitsRequests(distinctIndividualIDs)

    End Function

    ''' <summary>
    ''' Sends the debits recorded for the replacement, in the order they were recorded. Placeholder
    ''' void transactions (GAP entries) carry no serial number and are skipped.
    ''' </summary>
    Private Function ExecuteAllVoidOperationsForTheReplacementFunction(ByVal SavedEBTReplacementId As Int32) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        Dim voidSerialNumbers As List(Of Decimal)
        Using Context = New FoodContext(Me.DataService)
            voidSerialNumbers = (From d In Context.EBTReplacementDetails
                                 Join t In Context.EBTVoidTransactions On d.EBTVoidTransactionID Equals t.ID
                                 Where d.EBTReplacementID = SavedEBTReplacementId AndAlso t.SerialNumber <> 0
                                 Order By d.ID
                                 Select t.SerialNumber).ToList()
        End Using
        Return ProcessEBTAdjustBenefitsRequests(voidSerialNumbers)
    End Function

    ''' <summary>
    ''' Sends the credits for the new food instruments of the replacement.
    ''' </summary>
    Private Function ExecuteIssuanceOperationsForTheReplacementFunction(ByVal SavedEBTReplacementId As Int32) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
        Dim newFoodInstrumentIds As List(Of Int32)
        Using Context = New FoodContext(Me.DataService)
            newFoodInstrumentIds = (From d In Context.EBTReplacementDetails
                                    Where d.EBTReplacementID = SavedEBTReplacementId AndAlso d.ReplacementFoodInstrumentID.HasValue
                                    Select d.ReplacementFoodInstrumentID.Value).Distinct().ToList()
        End Using
        Return ProcessEBTAdjustBenefitsRequests(GetFoodInstrumentSerialNumbersFromFoodInstrumentIds(newFoodInstrumentIds, False))
    End Function

    ''' <summary>
    ''' For any previously succeeded VOID operations, gives the voided benefits back: each void
    ''' that reached EBT, or whose logged code is not unrecoverable, is copied into a new food
    ''' instrument, which is noted on the detail and issued to EBT.
    ''' </summary>
    Private Function ReverseVoidTransactionsThatSucceededPriorToFailure(ByVal SavedEBTReplacementId As Int32, SelectedIndividualIDs As List(Of Int32)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

        Dim reversalSerialNumbers As New List(Of Decimal)
        Dim unrecoverableErrorCodeIDs As List(Of Int32) = EBTConfiguration.GetUnrecoverableEBTAdjustBenefitsErrorCodeIDs()

        Using Context = New FoodContext(Me.DataService)
            Dim voids = (From d In Context.EBTReplacementDetails
                         Join t In Context.EBTVoidTransactions On d.EBTVoidTransactionID Equals t.ID
                         Where d.EBTReplacementID = SavedEBTReplacementId AndAlso t.SerialNumber <> 0 _
                             AndAlso Context.EBTAdjustBenefitsFailureLogs.Any(Function(l) l.EBTVoidTransactionID = d.EBTVoidTransactionID AndAlso (l.IsSuccessfullyCommunicated OrElse Not unrecoverableErrorCodeIDs.Contains(l.ctEBTErrorCodeID)))
                         Select Detail = d, t.SerialNumber).ToList()

            For Each v In voids
                Dim reissue As Tuple(Of Integer?, Decimal) = CreateDuplicateIssuance(v.SerialNumber, SelectedIndividualIDs, True)
                If reissue.Item1.HasValue Then
                    'Note the Food Instrument that reverses the VOID Transaction here.
                    v.Detail.ReversalFoodInstrumentID = reissue.Item1
                    Context.EBTReplacementDetails.InsertOrUpdate(v.Detail)
                    Context.SaveChanges()
                    reversalSerialNumbers.Add(reissue.Item2)
                End If
            Next
        End Using

        Return ProcessEBTAdjustBenefitsRequests(reversalSerialNumbers)

    End Function

End Class
