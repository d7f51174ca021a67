' Answers whether a household has food benefits usable today or from tomorrow on by combining two
' sources: the EBT balance fetched through a supplied callback and cached per household, and food
' instruments in the database that are not yet issued. The public Current and Future methods fix
' the date window, either today to today or tomorrow with no end, and pass it down to shared date
' filters that both sources use. The pending database checks run first, and the EBT balance is
' consulted only when neither the family nor the foster child has pending instruments. The class
' also collects serial numbers of instruments in a window and flags the current month's
' participation records of chosen individuals as deleted.
Imports Tormevo.Framework

Partial Public Class EBTBenefitBalanceWorkflow
    ''' <summary>
    ''' Handed to every FoodContext this class opens, both for the reads and for the participation
    ''' updates.
    ''' </summary>
    Public Property DataService As IDataService
    ''' <summary>
    ''' Supplies EBT balances when called with household id, card number, search start and search
    ''' end; its result is passed back unchanged, so it may be Nothing.
    ''' </summary>
    Public Property GetBenefitBalanceCallback As Func(Of String, String, DateTime?, DateTime?, List(Of FoodInstrument))
    ''' <summary>
    ''' Per-household cache filled on first request by GetAllEBTBenefitBalances and reused for the
    ''' life of this instance; nothing in this class clears it, so balance changes after the first
    ''' fetch are not seen.
    ''' </summary>
    Public Property Balances As Dictionary(Of String, List(Of FoodInstrument))

    Public Sub New(svc As IDataService, GetBenefitBalanceCallback As Func(Of String, String, DateTime?, DateTime?, List(Of FoodInstrument)))
        Me.DataService = svc
        Me.GetBenefitBalanceCallback = GetBenefitBalanceCallback
        Me.Balances = New Dictionary(Of String, List(Of FoodInstrument))
    End Sub

    Public Function GetBenefitBalance(HouseholdID As String, EBTCardNumber As String, SearchStartDate As DateTime?, SearchEndDate As DateTime?) As List(Of FoodInstrument)
        ' Without a callback, or with a blank household id, an empty list is returned instead of
        ' calling out.
        If GetBenefitBalanceCallback IsNot Nothing _
            AndAlso Not String.IsNullOrWhiteSpace(HouseholdID) Then

            Return GetBenefitBalanceCallback(HouseholdID, EBTCardNumber, SearchStartDate, SearchEndDate)

        Else
            Return New List(Of FoodInstrument)
        End If
    End Function

    Public Function GetAllEBTBenefitBalances(HouseholdID As String) As List(Of FoodInstrument)
        ' Each household is fetched once, with no card number and no date bounds, and the whole
        ' result is cached. An empty or Nothing result is cached as well, so the household is not
        ' fetched again.
        If Not Me.Balances.ContainsKey(HouseholdID) Then
            Me.Balances.Add(HouseholdID, GetBenefitBalance(HouseholdID, Nothing, Nothing, Nothing))
        End If
        Return Me.Balances(HouseholdID)
    End Function

    Private Function GetRedeemableEBTBenefits(HouseholdID As String, StartDate As DateTime?, EndDate As DateTime?) As List(Of FoodInstrument)
        Dim Items As List(Of FoodInstrument)
        Dim BeginActiveDate As Date
        Dim CutOffDate As DateTime? = EndDate

        Items = GetAllEBTBenefitBalances(HouseholdID)
        ' A missing start date means today.
        BeginActiveDate = If(StartDate, TormevoDate.Today)

        ' Keeps instruments with at least one detail of positive quantity whose use period reaches
        ' the window; a Nothing balance list or details list is read as empty. With start and end
        ' both today (day 15), an instrument valid from day 1 to day 30 passes. With no cutoff,
        ' only instruments first usable on or after the start count: with start tomorrow (day 16),
        ' that same instrument fails although still active, while one valid from day 31 passes.
        Return (From fi As FoodInstrument In If(Items, New List(Of FoodInstrument))
                Where (From fid As FoodInstrumentDetail In If(fi.FoodInstrumentDetails, New List(Of FoodInstrumentDetail))
                       Where fid.Quantity > 0).Any _
                    AndAlso fi.LastUseDate.HasValue _
                    AndAlso fi.LastUseDate >= BeginActiveDate _
                    AndAlso fi.FirstUseDate.HasValue _
                    AndAlso ((CutOffDate Is Nothing AndAlso fi.FirstUseDate >= BeginActiveDate) _
                        OrElse fi.FirstUseDate <= CutOffDate)
                Select fi).ToList

    End Function

    Private Function HasRedeemableEBTBenefits(HouseholdID As String, StartDate As DateTime?, EndDate As DateTime?) As Boolean

        Return (GetRedeemableEBTBenefits(HouseholdID, StartDate, EndDate).Any)

    End Function

    Public Function HasCurrentEBTBenefits(HouseholdID As String) As Boolean
        Dim BenefitDate As DateTime

        BenefitDate = TormevoDate.Today

        ' The window of today alone matches instruments whose use period covers today.
        Return HasRedeemableEBTBenefits(HouseholdID, BenefitDate, BenefitDate)

    End Function

    Public Function HasFutureEBTBenefits(HouseholdID As String) As Boolean
        Dim BenefitDate As DateTime

        ' Tomorrow with no end date matches only instruments that start from tomorrow on, not
        ' those already running.
        BenefitDate = TormevoDate.Today.AddDays(1)

        Return HasRedeemableEBTBenefits(HouseholdID, BenefitDate, Nothing)

    End Function

    Private Function HasBenefitsInDateRange(HouseholdID As String,
                                  FamilyID As Integer?, IndividualID As Integer?, StartDate As Date?, EndDate As Date?) As Boolean
        Dim HasFamilyBenefits As Boolean
        Dim HasFosterChildBenefits As Boolean

        ' An id that is Nothing or not above zero skips its database query, because AndAlso
        ' short-circuits.
        HasFamilyBenefits = ((FamilyID.GetValueOrDefault > 0) AndAlso (FamilyHasPendingBenefits(FamilyID, StartDate, EndDate)))
        HasFosterChildBenefits = ((IndividualID.GetValueOrDefault > 0) AndAlso (FosterChildHasPendingBenefits(IndividualID, StartDate, EndDate)))

        ' Pending family or foster instruments answer True at once; the cached EBT balance is read
        ' only when neither has any.
        Return (HasFamilyBenefits OrElse HasFosterChildBenefits OrElse (Not HasFamilyBenefits AndAlso Not HasFosterChildBenefits AndAlso HasRedeemableEBTBenefits(HouseholdID, StartDate, EndDate)))

    End Function

    Public Function HasPendingOrCurrentBenefits(HouseholdID As String, FamilyID As Integer?, IndividualID As Integer?) As Boolean
        Dim BenefitDate As Date

        BenefitDate = TormevoDate.Today

        ' The window is today only, as in HasCurrentEBTBenefits.
        Return HasBenefitsInDateRange(HouseholdID, FamilyID, IndividualID, BenefitDate, BenefitDate)

    End Function

    Public Function HasFuturePendingOrCurrentBenefits(HouseholdID As String, FamilyID As Integer?, IndividualID As Integer?) As Boolean
        Dim BenefitDate As Date

        BenefitDate = TormevoDate.Today.AddDays(1)

        ' Open window from tomorrow, as in HasFutureEBTBenefits.
        Return HasBenefitsInDateRange(HouseholdID, FamilyID, IndividualID, BenefitDate, Nothing)

    End Function

    Public Function GetBenefitSerialNumbers(FamilyID As Integer?, IndividualID As Integer?, StartDate As Date?, EndDate As Date?) As List(Of Decimal)
        Dim result As List(Of Decimal)
        Dim BeginDate As Date
        Dim CutOffDate As Date?

        result = New List(Of Decimal)
        ' With no end date, the window is open and keeps only instruments starting on or after the
        ' begin date.
        BeginDate = If(StartDate, TormevoDate.Today)
        CutOffDate = EndDate
        ' Foster serial numbers come first, then the family's; each list is empty when its id is
        ' Nothing or not above zero.
        result.AddRange(GetFosterBenefitSerialNumbers(IndividualID, BeginDate, CutOffDate))
        result.AddRange(GetFamilyBenefitSerialNumbers(FamilyID, BeginDate, CutOffDate))

        ' Distinct drops a number found by both queries, so [1001, 1002] and [1002] give [1001,
        ' 1002].
        Return result.Distinct.ToList

    End Function

    Public Function GetCurrentBenefitSerialNumbers(FamilyID As Integer?, IndividualID As Integer?) As List(Of Decimal)
        Dim BenefitDate As Date = TormevoDate.Today

        Return GetBenefitSerialNumbers(FamilyID, IndividualID, BenefitDate, BenefitDate)

    End Function

    Public Function GetFutureBenefitSerialNumbers(FamilyID As Integer?, IndividualID As Integer?) As List(Of Decimal)
        Dim BenefitDate As Date = TormevoDate.Today.AddDays(1)

        Return GetBenefitSerialNumbers(FamilyID, IndividualID, BenefitDate, Nothing)

    End Function


    Public Function GetCurrentRedeemableEBTBenefits(HouseholdID As String) As List(Of FoodInstrument)
        Dim BenefitDate As Date = TormevoDate.Today

        ' Same window as HasCurrentEBTBenefits, returning the instruments rather than whether any
        ' exist.
        Return GetRedeemableEBTBenefits(HouseholdID, BenefitDate, BenefitDate)

    End Function

    Public Function GetFutureRedeemableEBTBenefits(HouseholdID As String) As List(Of FoodInstrument)
        Dim BenefitDate As Date = TormevoDate.Today.AddDays(1)

        ' Same window as HasFutureEBTBenefits, returning the instruments.
        Return GetRedeemableEBTBenefits(HouseholdID, BenefitDate, Nothing)

    End Function

    Public Sub RemoveCurrentMonthParticipations(FamilyID As Integer, SelectedIndividualParticipations As List(Of Participation))
        Dim SelectedIndividualIDs As List(Of Integer)

        ' A Nothing list gives no ids; each individual appears once even with several
        ' participations.
        SelectedIndividualIDs = If(SelectedIndividualParticipations, New List(Of Participation)).Select(Function(p) p.IndividualID).Distinct.ToList

        RemoveCurrentMonthParticipations(FamilyID, SelectedIndividualIDs)
    End Sub

    Public Sub RemoveCurrentMonthParticipations(FamilyID As Integer, IndividualIDs As List(Of Integer))
        Dim IndividualParticipations As List(Of Participation)
        Dim SelectedParticipations As List(Of DelayedSignatureParticipation)

        ' A Nothing or empty id list does nothing, without any query.
        If (IndividualIDs IsNot Nothing AndAlso IndividualIDs.Count > 0) Then
            ' Both record sets are read, each through its own context, before any record is
            ' changed.
            IndividualParticipations = GetCurrentMonthParticipationRecords(FamilyID, IndividualIDs)
            SelectedParticipations = GetCurrentMonthDelayedSignatureParticipationRecords(FamilyID, IndividualIDs)

            Using Ctx As New FoodContext(DataService)
                For Each p As Participation In IndividualParticipations
                    ' Records are flagged deleted, not removed, and each one is saved separately,
                    ' so a failure part way leaves the earlier records already saved.
                    p.IsDeleted = True
                    Ctx.Participations.InsertOrUpdate(p)
                    Ctx.SaveChanges()
                Next
                For Each p As DelayedSignatureParticipation In SelectedParticipations
                    p.IsDeleted = True
                    Ctx.DelayedSignatureParticipations.InsertOrUpdate(p)
                    Ctx.SaveChanges()
                Next
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Food instruments, not voided, usable in the range by the date rules of
    ''' GetRedeemableEBTBenefits: the foster child's (linked through a foster participation) when
    ''' IndividualID is given, else the family's.
    ''' </summary>
    Private Function GetFoodInstrumentsInDateRange(Ctx As FoodContext, FamilyID As Integer?, IndividualID As Integer?, StartDate As Date?, EndDate As Date?) As IQueryable(Of FoodInstrument)
        Dim BeginDate As Date = If(StartDate, TormevoDate.Today)
        Dim Voided As Integer = Lookup.FICreationStatusEnum.Voided
        Dim VoidedNotInHand As Integer = Lookup.FICreationStatusEnum.VoidedNotInHand
        ' Applies the same date rules as GetRedeemableEBTBenefits, but in the database query, and
        ' excludes both void statuses instead of checking detail quantities.
        Dim Items = Ctx.FoodInstruments.Where(Function(fi) fi.ctFICreationStatusID <> Voided AndAlso fi.ctFICreationStatusID <> VoidedNotInHand _
                                                  AndAlso fi.LastUseDate.HasValue AndAlso fi.LastUseDate >= BeginDate AndAlso fi.FirstUseDate.HasValue _
                                                  AndAlso ((EndDate Is Nothing AndAlso fi.FirstUseDate >= BeginDate) OrElse fi.FirstUseDate <= EndDate))
        ' With an individual id, the family id is ignored; an instrument matches when a regular or
        ' delayed-signature participation links it as a foster participation of that individual.
        If IndividualID.HasValue Then
            Dim ID As Integer = IndividualID.Value
            Return Items.Where(Function(fi) fi.FoodInstrumentParticipations.Any(Function(p) p.Participation.IndividualID = ID AndAlso p.Participation.IsFoster) _
                                   OrElse fi.DelayedSignatureFoodInstrumentParticipations.Any(Function(p) p.DelayedSignatureParticipation.IndividualID = ID AndAlso p.DelayedSignatureParticipation.IsFoster))
        End If
        Return Items.Where(Function(fi) fi.FamilyID = FamilyID)
    End Function

    ''' <summary>
    ''' True when the family has instruments in the range that are still printing or pending, so
    ''' not yet issued to EBT and not in the EBT balance.
    ''' </summary>
    Private Function FamilyHasPendingBenefits(FamilyID As Integer?, StartDate As Date?, EndDate As Date?) As Boolean
        Dim Issued As Integer = Lookup.FICreationStatusEnum.Issued
        Using Ctx As New FoodContext(DataService)
            ' Any status numerically below Issued counts as pending, so this depends on the order
            ' of the status values; Any runs before the context is disposed.
            Return GetFoodInstrumentsInDateRange(Ctx, FamilyID, Nothing, StartDate, EndDate).Any(Function(fi) fi.ctFICreationStatusID < Issued)
        End Using
    End Function

    ''' <summary>
    ''' Same as FamilyHasPendingBenefits for the instruments of a foster child.
    ''' </summary>
    Private Function FosterChildHasPendingBenefits(IndividualID As Integer?, StartDate As Date?, EndDate As Date?) As Boolean
        Dim Issued As Integer = Lookup.FICreationStatusEnum.Issued
        Using Ctx As New FoodContext(DataService)
            Return GetFoodInstrumentsInDateRange(Ctx, Nothing, IndividualID, StartDate, EndDate).Any(Function(fi) fi.ctFICreationStatusID < Issued)
        End Using
    End Function

    ''' <summary>
    ''' Serial numbers of the foster child's instruments in the range; none without an individual.
    ''' </summary>
    Private Function GetFosterBenefitSerialNumbers(IndividualID As Integer?, StartDate As Date, EndDate As Date?) As List(Of Decimal)
        ' No context is opened when there is no positive individual id.
        If IndividualID.GetValueOrDefault <= 0 Then Return New List(Of Decimal)
        Using Ctx As New FoodContext(DataService)
            ' ToList runs the query before End Using disposes the context.
            Return GetFoodInstrumentsInDateRange(Ctx, Nothing, IndividualID, StartDate, EndDate).Select(Function(fi) fi.SerialNumber).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Serial numbers of the family's instruments in the range; none without a family.
    ''' </summary>
    Private Function GetFamilyBenefitSerialNumbers(FamilyID As Integer?, StartDate As Date, EndDate As Date?) As List(Of Decimal)
        If FamilyID.GetValueOrDefault <= 0 Then Return New List(Of Decimal)
        Using Ctx As New FoodContext(DataService)
            Return GetFoodInstrumentsInDateRange(Ctx, FamilyID, Nothing, StartDate, EndDate).Select(Function(fi) fi.SerialNumber).ToList()
        End Using
    End Function

    ''' <summary>
    ''' The participation records, not deleted, of the family's given individuals for the current
    ''' participation month.
    ''' </summary>
    Private Function GetCurrentMonthParticipationRecords(FamilyID As Integer, IndividualIDs As List(Of Integer)) As List(Of Participation)
        ' The current participation month is looked up once, before the context opens.
        Dim MonthID As Integer = ParticipationMonth.GetCurrentParticipationMonth().ID
        Using Ctx As New FoodContext(DataService)
            ' The join to Individuals limits the records to individuals of the given family, so
            ' ids of other families' individuals have no effect.
            Return (From p In Ctx.Participations
                    Join i In Ctx.Individuals On i.ID Equals p.IndividualID
                    Where i.FamilyID = FamilyID AndAlso IndividualIDs.Contains(p.IndividualID) AndAlso p.ParticipationMonthID = MonthID AndAlso Not p.IsDeleted
                    Select p).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Same as GetCurrentMonthParticipationRecords for the delayed signature participation records.
    ''' </summary>
    Private Function GetCurrentMonthDelayedSignatureParticipationRecords(FamilyID As Integer, IndividualIDs As List(Of Integer)) As List(Of DelayedSignatureParticipation)
        Dim MonthID As Integer = ParticipationMonth.GetCurrentParticipationMonth().ID
        Using Ctx As New FoodContext(DataService)
            Return (From p In Ctx.DelayedSignatureParticipations
                    Join i In Ctx.Individuals On i.ID Equals p.IndividualID
                    Where i.FamilyID = FamilyID AndAlso IndividualIDs.Contains(p.IndividualID) AndAlso p.ParticipationMonthID = MonthID AndAlso Not p.IsDeleted
                    Select p).ToList()
        End Using
    End Function

End Class
