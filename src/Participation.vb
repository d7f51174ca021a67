Option Strict On
Option Explicit On
Imports Tormevo.Framework
Imports System.ComponentModel
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class Participation
    Inherits ModelBase
    ''' <summary>
    ''' The collection is created here so a new instance never has Nothing for
    ''' ParticipationToFoodInstruments. DataContractSerializer does not run constructors, so a
    ''' deserialized instance holds whatever collection was sent, which may be Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_ParticipationToFoodInstruments = New System.Collections.ObjectModel.ObservableCollection(Of FoodInstrumentParticipation)
    End Sub

    Private m_ParticipationMonthID As Integer
    ''' <summary>
    ''' Each DataMember here takes its property name as its contract name, so renaming a
    ''' property changes the serialized contract that clients and services exchange.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ParticipationMonthID As Integer
        Get
            Return m_ParticipationMonthID
        End Get
        Set(ByVal value As Integer)
            m_ParticipationMonthID = value
        End Set
    End Property
    Private m_IndividualID As Integer
    <DataMember()>
    Public Overridable Property IndividualID As Integer
        Get
            Return m_IndividualID
        End Get
        Set(ByVal value As Integer)
            m_IndividualID = value
        End Set
    End Property
    Private m_ClinicID As Integer
    <DataMember()>
    Public Overridable Property ClinicID As Integer
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer)
            m_ClinicID = value
        End Set
    End Property
    Private m_FoodClassificationID As Integer
    <DataMember()>
    Public Overridable Property FoodClassificationID As Integer
        Get
            Return m_FoodClassificationID
        End Get
        Set(ByVal value As Integer)
            m_FoodClassificationID = value
        End Set
    End Property
    Private m_FamilyCountyID As Integer
    <DataMember()>
    Public Overridable Property FamilyCountyID As Integer
        Get
            Return m_FamilyCountyID
        End Get
        Set(ByVal value As Integer)
            m_FamilyCountyID = value
        End Set
    End Property

    Private m_PriorityLevelID As Integer
    'LINE::Newly added lines added in 16.12.01 start
    <DataMember()>
    Public Overridable Property ctPriorityLevelID As Integer
        Get
            ' The contract name is ctPriorityLevelID while the backing field is
            ' m_PriorityLevelID; the DataMember name follows the property, not the field.
            Return m_PriorityLevelID
        End Get
        Set(ByVal value As Integer)
            m_PriorityLevelID = value
        End Set
    End Property

    'LINE::End'

    Private m_IsMigrant As Boolean
    <DataMember()>
    Public Overridable Property IsMigrant As Boolean
        Get
            Return m_IsMigrant
        End Get
        Set(ByVal value As Boolean)
            m_IsMigrant = value
        End Set
    End Property

    Private m_IsMedicaid As Boolean
    <DataMember()>
    Public Overridable Property IsMedicaid As Boolean
        Get
            Return m_IsMedicaid
        End Get
        Set(ByVal value As Boolean)
            m_IsMedicaid = value
        End Set
    End Property

    Private m_IsMilitary As Boolean
    <DataMember()>
    Public Overridable Property IsMilitary As Boolean
        Get
            Return m_IsMilitary
        End Get
        Set(ByVal value As Boolean)
            m_IsMilitary = value
        End Set
    End Property

    Private m_IsFoster As Boolean
    <DataMember()>
    Public Overridable Property IsFoster As Boolean
        Get
            Return m_IsFoster
        End Get
        Set(ByVal value As Boolean)
            m_IsFoster = value
        End Set
    End Property

    Private m_IsDeleted As Boolean
    <DataMember()>
    Public Overridable Property IsDeleted As Boolean
        Get
            Return m_IsDeleted
        End Get
        Set(ByVal value As Boolean)
            m_IsDeleted = value
        End Set
    End Property
    Private m_OperationalParticipationMonthID As Integer
    ''' <summary>
    ''' When a participation record is added or updated after a participation month has been closed, this field will hold
    ''' the next open participation month ID
    ''' </summary>
    ''' <returns></returns>
    <DataMember()>
    Public Overridable Property OperationalParticipationMonthID As Integer
        Get
            ' 0 means no operational month. OperationalParticipationMonth only looks the month
            ' up for values above 0.
            Return m_OperationalParticipationMonthID
        End Get
        Set(ByVal value As Integer)
            m_OperationalParticipationMonthID = value
        End Set
    End Property
    Private m_IsDisregarded As Boolean
    ''' <summary>
    ''' Used to prevent duplicate participations when using the Participation On-Site/Off-Site parameter on the main report.
    ''' </summary>
    ''' <returns></returns>
    <DataMember()>
    Public Overridable Property IsDisregarded As Boolean
        Get
            ' DisregardSecondParticipationInMonth sets a flag of this name on
            ' DelayedSignatureParticipation items, not on Participation instances.
            Return m_IsDisregarded
        End Get
        Set(ByVal value As Boolean)
            m_IsDisregarded = value
        End Set
    End Property

    Private m_OperationalParticipationMonth As ParticipationMonth
    ''' <summary>
    ''' When a participation record is added or updated after a participation month has been closed, this 
    ''' property is provided to access its associated <see cref="ParticipationMonth"/></summary>
    Public Overridable Property OperationalParticipationMonth As ParticipationMonth
        Get
            ' The month is looked up lazily in Configuration.Current.ParticipationMonths and
            ' then cached. With an ID of 0 or less no lookup runs and Nothing is returned. An
            ' ID with no matching month also returns Nothing and is looked up again on the
            ' next get. This property is not a DataMember, so after deserialization only the
            ' ID travels and the month is reloaded from it.
            If m_OperationalParticipationMonth Is Nothing And m_OperationalParticipationMonthID > 0 Then
                m_OperationalParticipationMonth = (From o In Configuration.Current.ParticipationMonths Where o.ID = m_OperationalParticipationMonthID).FirstOrDefault
            End If
            Return m_OperationalParticipationMonth
        End Get
        Set(ByVal value As ParticipationMonth)
            m_OperationalParticipationMonth = value
            ' Assigning Nothing clears the cached month but keeps the ID, so a later get with
            ' an ID above 0 loads that month again.
            If value IsNot Nothing Then
                m_OperationalParticipationMonthID = value.ID
            End If
        End Set
    End Property

    Private m_ParticipationToFoodInstruments As System.Collections.ObjectModel.ObservableCollection(Of FoodInstrumentParticipation)
    <DataMember()>
    Public Property ParticipationToFoodInstruments() As System.Collections.ObjectModel.ObservableCollection(Of FoodInstrumentParticipation)
        Get
            Return m_ParticipationToFoodInstruments
        End Get
        Set(ByVal value As System.Collections.ObjectModel.ObservableCollection(Of FoodInstrumentParticipation))
            m_ParticipationToFoodInstruments = value
        End Set
    End Property

#Region "Static Methods"

    ''' <summary>
    ''' Flags new delayed-signature participations that would give one individual a second
    ''' non-deleted participation in the same participation month. Records in
    ''' CurrentParticipation are only counted and never changed; only items in
    ''' NewParticipationList can receive IsDisregarded = True. With two empty lists nothing is
    ''' flagged.
    ''' </summary>
    Public Shared Sub DisregardSecondParticipationInMonth(ByRef NewParticipationList As List(Of DelayedSignatureParticipation),
                                                          ByVal CurrentParticipation As IList(Of Participation))
        ' Working list for grouping; adding to it leaves CurrentParticipation itself
        ' unchanged.
        Dim PsuedoParticipations As New List(Of Participation)
        For Each ExistingP In CurrentParticipation
            PsuedoParticipations.Add(ExistingP)
        Next
        For Each NewP In NewParticipationList
            Dim PseudoNewP As New Participation
            ' Each new item is copied into a plain Participation so both kinds can be grouped
            ' in one query. The copies are used only for grouping; the flag is later set on
            ' the original objects in NewParticipationList.
            NewP.CopyTo(PseudoNewP)
            PsuedoParticipations.Add(PseudoNewP)
        Next

        ' Deleted records from either source are dropped before grouping, so a deleted
        ' participation never makes a month count as duplicated. MaxOpMonthID is the highest
        ' OperationalParticipationMonthID among the individual's live records for that month,
        ' and IndCount is how many there are.
        Dim DuplicateParticipationGroups = (From _P In PsuedoParticipations Where Not _P.IsDeleted
                                            Group By _P.IndividualID, _P.ParticipationMonthID Into IndGroup = Group
                                            Select IndividualID,
                                                ParticipationMonthID,
                                                MaxOpMonthID = IndGroup.Max(Function(o) o.OperationalParticipationMonthID),
                                                IndCount = IndGroup.Count
                                            )
        For Each DuplicateParticipation In DuplicateParticipationGroups
            If DuplicateParticipation.IndCount > 1 Then
                Dim DupIndividualID = DuplicateParticipation.IndividualID
                Dim DupParticipationMonthID = DuplicateParticipation.ParticipationMonthID
                Dim DupMaxOpMonthID = DuplicateParticipation.MaxOpMonthID
                ' Only the new participation whose OperationalParticipationMonthID equals the
                ' group maximum is flagged, and at most one per group because of
                ' FirstOrDefault. Example: an existing record for individual 5, month 40,
                ' operational month 40, plus a new one for the same month with operational
                ' month 41, gives IndCount 2 and maximum 41, so the new one is flagged. If the
                ' existing record carries 41 and the new one 40 instead, no new item matches
                ' and nothing is flagged.
                Dim RelevantNewParticipation = (From _P In NewParticipationList Where _P.IndividualID = DupIndividualID And _P.ParticipationMonthID = DupParticipationMonthID And _P.OperationalParticipationMonthID = DupMaxOpMonthID).FirstOrDefault
                ' No match means the latest operational month in the group belongs only to
                ' existing records, so no new item is changed.
                If RelevantNewParticipation IsNot Nothing Then
                    RelevantNewParticipation.IsDisregarded = True
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Single-item form. It wraps the participation in a one-element list so both forms apply
    ''' the same rule, and the flag lands on the object passed in.
    ''' </summary>
    Public Shared Sub DisregardSecondParticipationInMonth(ByRef NewParticipation As DelayedSignatureParticipation,
                                                          ByVal CurrentParticipation As IList(Of Participation))
        Dim NewParticipationList As New List(Of DelayedSignatureParticipation)
        NewParticipationList.Add(NewParticipation)
        DisregardSecondParticipationInMonth(NewParticipationList, CurrentParticipation)
    End Sub
    ''' <summary>
    ''' Returns True only when one detail belongs to this individual, has a Medicaid program and
    ''' is verified; an unverified Medicaid detail does not count. An empty list gives False.
    ''' The list must not be Nothing, since For Each over Nothing raises a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Function DoesContainMedicaid(ByVal ForIndividualID As Integer, ByVal AdjunctDetails As IList(Of AdjunctDetail)) As Boolean
        For Each Ad In AdjunctDetails
            If Ad.IndividualID = ForIndividualID AndAlso Ad.AdjunctProgram.IsMedicaid AndAlso Ad.IsVerified Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Determines if participation should be disallowed because it PRECEEDS certification.
    ''' Participation Month, or Issuance Day start dates before certification start is not automatically
    ''' verboten. Expiration month or foodinstrument expiration date before Certification Start, however,
    ''' is disallowed.
    ''' </summary>
    ''' <param name="Individual">The individual in question.</param>
    ''' <param name="Certification">The Certification.</param>
    ''' <param name="LastDateToUse">The last possible date on which this Individual could have exhibited participation.</param>
    ''' <returns>Whether Participation exists on an Issuance Day, or Participation Month before Certification StartDate.</returns>
    Public Shared Function DetermineIfParticipationPreceedsCertification(ByVal Individual As Individual, ByVal Certification As Certification, ByVal LastDateToUse As Date) As Boolean
        Dim PreceedsCertification As Boolean = False
        ' The certification check runs only when the certification starts later than 35 days
        ' (7 * 5) before LastDateToUse; otherwise the result is False without looking at the
        ' individual. Example: a LastDateToUse of 31 March gives a threshold of 24 February,
        ' so a certification starting 20 February returns False at once, while one starting 1
        ' March goes on to the date-window check.
        If Certification.StartDate > LastDateToUse.AddDays(-(7 * 5)) Then
            'Participation Day 1 and Min Part Month Last Day
            Dim FirstDayOfEarliestIssuanceDay = FamilyIssuanceDay.DetermineLogicalStartDate(LastDateToUse)
            Dim LastDayOfParticipationMonth = ParticipationMonth.GetParticipationMonth(LastDateToUse).EndDate
            ' Participation precedes certification when the individual is certified on no day
            ' of the window. The window runs from the logical start of the issuance day for
            ' LastDateToUse to the end of the participation month that contains LastDateToUse.
            PreceedsCertification = Not Individual.IsCertifiedAnyDayBetweenTheseDates(FirstDayOfEarliestIssuanceDay, LastDayOfParticipationMonth)
        End If
        Return PreceedsCertification
    End Function

    ''' <summary>
    ''' Determines whether an Individual has Medicaid Adjunct eligibility.
    ''' </summary>
    ''' <param name="Individual">The Individual.</param>
    ''' <param name="Certification">The Family Certification.</param>
    ''' <param name="Family">The Family.</param>
    ''' <returns>Whether participant has Medicare Adjunct eligibility.</returns>
    Public Shared Function DetermineMedicaid(ByVal Individual As Individual, ByVal Certification As Certification, ByVal Family As Family) As Boolean
        Dim hasMedicaid As Boolean = False
        If Certification.IncomeContact IsNot Nothing Then
            ' Only IncomeContact is tested for Nothing here, so its AdjunctDetails must be
            ' set. The mother check below tests both.
            hasMedicaid = DoesContainMedicaid(Individual.ID, Certification.IncomeContact.AdjunctDetails)
        End If
        If Not hasMedicaid Then
            ' A foster child is checked only against the foster income contact in this step;
            ' the family's income contact is not tried for that child here.
            If Individual.IsFosterChild Then
                If Individual.FosterIncomeContact IsNot Nothing Then hasMedicaid = DoesContainMedicaid(Individual.ID, Individual.FosterIncomeContact.AdjunctDetails)
            Else
                If Family.IncomeContact IsNot Nothing Then hasMedicaid = DoesContainMedicaid(Individual.ID, Family.IncomeContact.AdjunctDetails)
            End If
        End If
        'If Child had NO Medicaid during certification as a Category I (EVEN IF THIS IS CERTIFIED BEFORE MEDICAID SELECTION), and has a postpartum mother with
        'Medicaid in the Family at the time of Participation (which currently would have to be a B or N category on the Certification.IncomeContact),
        'then mark Child IsMedicaid = True if the Child is a Category I Child. Family.IncomeContact MUST pertain to the WicCategory of the MoM (B or N)
        'at the time of Participation.
        If Not hasMedicaid AndAlso Individual.IsChild Then
            If CType(Individual, Child).WicCategory = WicCategory.I Then
                ' Only the first woman in LivingIndividuals is examined, because Exit For runs
                ' after any woman whatever her category. If that woman is not category B or N,
                ' the result stays False even when a later woman would qualify.
                For Each Mom In Family.LivingIndividuals
                    If Mom.IsWoman Then
                        Select Case CType(Mom, Woman).WicCategory
                            Case WicCategory.B, WicCategory.N
                                ' A missing income contact or adjunct list leaves the child
                                ' without Medicaid rather than raising an error.
                                If Family.IncomeContact Is Nothing OrElse Family.IncomeContact.AdjunctDetails Is Nothing Then
                                    hasMedicaid = False
                                Else
                                    ' The mother's adjunct details are read from
                                    ' Family.IncomeContact, so her Medicaid must be recorded
                                    ' there and not on the certification or a foster contact.
                                    hasMedicaid = DoesContainMedicaid(Mom.ID, Family.IncomeContact.AdjunctDetails)
                                End If
                        End Select
                        Exit For
                    End If
                Next
            End If
        End If
        Return hasMedicaid
    End Function

    ''' <summary>
    ''' A ClinicID of 0 means Clinic.Current is used; any other value loads that clinic. The
    ''' clinic's address is used only when the family has neither a physical nor a mailing
    ''' address.
    ''' </summary>
    Public Shared Function DetermineCountyID(ByVal Family As Family, Optional ClinicID As Integer = 0) As Integer
        ' if the family's address hasn't been established
        If Family.PhysicalAddress Is Nothing AndAlso Family.MailingAddress Is Nothing Then
            ' pick up the County based upon the current clinic
            If ClinicID = 0 Then
                ' The physical address wins over the mailing address. The clinic must have at
                ' least one of the two, since the mailing fallback is read without a Nothing
                ' check.
                Return If(Clinic.Current.CurrentPhysicalAddress Is Nothing, Clinic.Current.CurrentMailingAddress.CountyID, Clinic.Current.CurrentPhysicalAddress.CountyID)
            Else
                ' The ID must name an existing clinic, as the result is used without a Nothing
                ' check.
                Dim selectedClinic As Clinic = Clinic.GetClinic(ClinicID)
                Return If(selectedClinic.CurrentPhysicalAddress Is Nothing, selectedClinic.CurrentMailingAddress.CountyID, selectedClinic.CurrentPhysicalAddress.CountyID)
            End If
        Else
            ' otherwise use the Family's prefer an address providing PhysicalAddress before MailingAddress
            Return If(Family.PhysicalAddress Is Nothing, Family.MailingAddress.CountyID, Family.PhysicalAddress.CountyID)
        End If
    End Function

    ''' <summary>
    ''' IDs are matched by position: the ID at index i goes to Participations(i), so the service
    ''' must return them in input order. An empty result leaves every ID unchanged. A result
    ''' longer than the input raises an ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Sub InsertParticipations(ByVal Participations As List(Of Participation))
        Dim FDService = DataServicesFactory.GetFoodDataService()
        Dim ReturnedIds As New List(Of Integer)

        ReturnedIds = FDService.InsertParticipations(Participations)

        If ReturnedIds.Count > 0 Then
            'Set IDs for the original participation records
            For Index As Integer = 0 To ReturnedIds.Count - 1
                Participations(Index).ID = ReturnedIds(Index)
            Next
        End If
    End Sub

    Public Shared Function GetDistinctByIndividualAndParticipationMonth(ByVal Participations As IList(Of Participation)) As List(Of Participation)
        ' Records are grouped by IndividualID and OperationalParticipationMonthID, and the
        ' first record of each group in input order is kept. Deleted records are not filtered
        ' out. Example: three records for individual 7 with operational months 12, 12 and 13
        ' reduce to two.
        Dim w = (From _P In Participations
                 Group By _P.IndividualID, _P.OperationalParticipationMonthID Into ParticipationGroup = Group
                 From _P In ParticipationGroup.Take(1)
                 Select _P).ToList
        Return w
    End Function

    ''' <summary>
    ''' Used in the MonthEndClose process to compute and set the Fully Breastfed Infants for a closing month
    ''' Finds all the participants certified during the month. Checks if infant participant is Fully Breastfed and sets the 
    ''' </summary>
    ''' <param name="stateAgencyID"></param>
    ''' <param name="month"></param>
    ''' <param name="year"></param>
    ''' <returns> Total Number of Participants who are fully breastfed</returns>
    ''' <remarks></remarks>
    Public Shared Function CalculateFullyBreastfedInfantsDuringMonthEndClose(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().CalculateFullyBreastfedInfantsDuringMonthEndClose(stateAgencyID, month, year)
    End Function

    ''' <summary>
    ''' Used in the MonthEndClose process to compute and set the Breastfeeding Women for a closing month
    ''' </summary>
    ''' <param name="stateAgencyID"></param>
    ''' <param name="month"></param>
    ''' <param name="year"></param>
    ''' <returns> Total Number of Participant who are 6th Month Post Partum Women Breast feeding </returns>
    ''' <remarks></remarks>
    Public Shared Function CalculateSixthMonthPostPartumBreastfeedingWomanDuringMonthEndClose(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().CalculateSixthMonthPostPartumBreastfeedingWomanDuringMonthEndClose(stateAgencyID, month, year)
    End Function

    ''' <summary>
    ''' Calculates the participation count for the selected state in the selected month.
    ''' </summary>
    ''' <param name="stateAgencyID">The state agency identifier.</param>
    ''' <param name="month">The month.</param>
    ''' <param name="year">The year.</param>
    ''' <returns>The total number of distinct participants for the month</returns>
    ''' <remarks></remarks>
    Public Shared Function GetParticipationCountByStateAgencyAndMonth(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Dim result As Integer
        ' Month and year are passed as separate calendar numbers, whereas
        ' CalculateParticipationCount and the food classification counts take a participation
        ' month ID.
        result = DataServicesFactory.GetFoodDataService().GetParticipationCountByStateAgencyAndMonth(stateAgencyID, month, year)
        Return result
    End Function

    ''' <summary>
    ''' Used in the MonthEndClose process to compute and set the Enrollee Count for a closing month
    ''' </summary>
    ''' <param name="stateAgencyID"></param>
    ''' <param name="month"></param>
    ''' <param name="year"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetEnrolleeCountByStateAgencyAndMonth(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Dim result As Integer
        ' Enrollee counts come from the family data service, while participation counts in
        ' this class come from the food data service.
        result = DataServicesFactory.GetFamilyDataservice().GetEnrolleeCountByStateAgencyAndMonth(stateAgencyID, month, year)
        Return result
    End Function

    ''' <summary>
    ''' Gets the enrollee count by LocalAgencyID and month.
    ''' </summary>
    ''' <param name="LocalAgencyID">The local agency identifier.</param>
    ''' <param name="month">The month.</param>
    ''' <param name="year">The year.</param>
    ''' <returns> Enrollee Count </returns>
    ''' <remarks></remarks>
    Public Shared Function GetEnrolleeCountByLocalAgencyAndMonth(ByVal LocalAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFamilyDataservice().GetEnrolleeCountByLocalAgencyAndMonth(LocalAgencyID, month, year)
        Return result
    End Function

    ''' <summary>
    ''' Gets the enrollee count by ClinicID and month.
    ''' </summary>
    ''' <param name="ClinicID">The clinic identifier.</param>
    ''' <param name="month">The month.</param>
    ''' <param name="year">The year.</param>
    ''' <returns> Enrollee Count </returns>
    Public Shared Function GetEnrolleeCountByClinicAndMonth(ByVal ClinicID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFamilyDataservice().GetEnrolleeCountByClinicAndMonth(ClinicID, month, year)
        Return result
    End Function

    ''' <summary>
    ''' Calculates the participation count for the selected state in the selected month.
    ''' </summary>
    ''' <param name="stateAgencyID">The state agency identifier.</param>
    ''' <param name="participationMonthID">The participation months id.</param>
    ''' <param name="foodClassificationID">The Food Classification ID.</param>
    ''' <returns>The total number of distinct participants for the month</returns>
    ''' <remarks></remarks>
    Public Shared Function GetParticipationCountByStateMonthFoodClassification(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationID As Integer) As Integer

        Dim result As Integer
        ' The single ID is wrapped in a one-element list so one-classification and
        ' many-classification counts go through the same service call.
        result = GetParticipationCountByStateMonthFoodClassifications(stateAgencyID, participationMonthID, {foodClassificationID}.ToList)
        Return result
    End Function

    ''' <summary>
    ''' Gets the participation count by state, month and food classifications.
    ''' </summary>
    ''' <param name="stateAgencyID"></param>
    ''' <param name="participationMonthID"></param>
    ''' <param name="foodClassificationIDs"></param>
    ''' <returns></returns>
    Public Shared Function GetParticipationCountByStateMonthFoodClassifications(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationIDs As List(Of Integer)) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetParticipationCountByStateMonthFoodClassifications(stateAgencyID, participationMonthID, foodClassificationIDs)
        Return result
    End Function

    ''' <summary>
    ''' Calculates the participation count for the selected Local Agency in the selected month.
    ''' </summary>
    ''' <param name="localAgencyID">The Local agency identifier.</param>
    ''' <param name="month">The month.</param>
    ''' <param name="year">The year.</param>
    ''' <returns>The total number of distinct participants for the month</returns>
    Public Shared Function GetParticipationCountByLocalAgencyAndMonth(ByVal localAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetParticipationCountByLocalAgencyAndMonth(localAgencyID, month, year)
        Return result
    End Function

    ''' <summary>
    ''' Calculates the participation count for the selected Clinic in the selected month.
    ''' </summary>
    ''' <param name="clinicID">The Clinic identifier.</param>
    ''' <param name="month">The month.</param>
    ''' <param name="year">The year.</param>
    ''' <returns>The total number of distinct participants for the month</returns>
    Public Shared Function GetParticipationCountByClinicAndMonth(ByVal clinicID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetParticipationCountByClinicAndMonth(clinicID, month, year)
        Return result
    End Function

    ''' <summary>
    ''' Gets the average participation count by local agencyID during the given date range
    ''' </summary>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>The average participation count by local agencyID</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLocalAgenciesAverageParticipationCount(ByVal FromDate As Date, ByVal ToDate As Date) As Dictionary(Of Integer, Integer)
        Dim Result As Dictionary(Of Integer, Integer)
        Result = DataServicesFactory.GetFoodDataService().GetLocalAgenciesAverageParticipationCount(FromDate, ToDate)
        Return Result
    End Function


    ''' <summary>
    ''' Gets the average participation count for the local agency between a date range and including open and closed months
    ''' </summary>
    ''' <param name="LocalAgencyID">The local agency identifier.</param>
    ''' <param name="FromDate">From date.</param>
    ''' <param name="ToDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLocalAgencyAverageParticipationCount(ByVal LocalAgencyID As Integer, ByVal FromDate As Date, ByVal ToDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetLocalAgencyAverageParticipationCount(LocalAgencyID, FromDate, ToDate)
        Return result
    End Function


    ''' <summary>
    ''' Gets the average participation count for the local agency between a date range and including only closed months
    ''' </summary>
    ''' <param name="LocalAgencyID">The local agency identifier.</param>
    ''' <param name="FromDate">From date.</param>
    ''' <param name="ToDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks> 16.04.01 - Added a new stored Procedure for the new rolling average Ad Hoc report and the functional call for same
    ''' </remarks>
    Public Shared Function GetLocalAgencyAverageParticipationCountClosedMonths(ByVal LocalAgencyID As Integer, ByVal FromDate As Date, ByVal ToDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID, FromDate, ToDate)
        Return result
    End Function
    ''' <summary>
    ''' Gets the average participation count for the local agency by wicCategory monthly average. , only closed months and using particular individuals wic category
    ''' </summary>
    ''' <param name="localAgencyID">The local agency identifier.</param>
    ''' <param name="wicCategory"> The wic category to be used for the average count </param>
    ''' <param name="fromDate">The start of Date range you specify</param>
    ''' <param name="toDate">The end of Date range you specify</param>
    ''' <returns> The monthly average for a specific wic category group </returns>
    ''' <remarks></remarks>
    Public Shared Function GetLocalAgencyAverageParticipationCountClosedMonthsByCategory(ByVal localAgencyID As Integer, ByVal wicCategory As WicCategory, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetLocalAgencyAverageParticipationCountClosedMonthsByCategory(localAgencyID, wicCategory, fromDate, toDate)
        Return result
    End Function
    ''' <summary>
    ''' Gets the maximum participation count for the local agency between a date range and including open and closed months
    ''' </summary>
    ''' <param name="localAgencyID">The local agency identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLocalAgencyMaxParticipationCount(ByVal localAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetLocalAgencyMaxParticipation(localAgencyID, fromDate, toDate)
        Return result
    End Function


    ''' <summary>
    ''' Gets the maximum participation count for the local agency between a date range and including only closed months
    ''' </summary>
    ''' <param name="localAgencyID">The local agency identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetLocalAgencyMaxParticipationCountClosedMonths(ByVal localAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetLocalAgencyMaxParticipationClosedMonths(localAgencyID, fromDate, toDate)
        Return result
    End Function

    ''' <summary>
    ''' Gets the  maximum participation count for the State agency with average of a Local Agency between a date range and including only closed months
    ''' </summary>
    ''' <param name="localAgencyID">The local agency identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(ByVal localAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(localAgencyID, fromDate, toDate)
        Return result
    End Function

    ''' <summary>
    ''' Gets the average participation count for a clinic between a date range including open and closed months
    ''' </summary>
    ''' <param name="clinicID">The clinic identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetClinicAverageParticipationCount(ByVal clinicID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer

        result = DataServicesFactory.GetFoodDataService().GetClinicAverageParticipationCount(clinicID, fromDate, toDate)
        Return result
    End Function

    ''' <summary>
    ''' Gets the average participation count for a clinic between a date range only closed months
    ''' </summary>
    ''' <param name="clinicID">The clinic identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetClinicAverageParticipationCountClosedMonths(ByVal clinicID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Return DataServicesFactory.GetFoodDataService().GetClinicAverageParticipationCountClosedMonths(clinicID, fromDate, toDate)
    End Function

    ''' <summary>
    ''' Gets the maximum participation count for a clinic between a date range including open and closed months
    ''' </summary>
    ''' <param name="clinicID">The clinic identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetClinicMaxParticipationCount(ByVal clinicID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer

        result = DataServicesFactory.GetFoodDataService().GetClinicMaxParticipationCount(clinicID, fromDate, toDate)
        Return result
    End Function

    ''' <summary>
    ''' Gets the maximum participation count for a clinic between a date range only closed months
    ''' </summary>
    ''' <param name="clinicID">The clinic identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>Count as integer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetClinicMaxParticipationCountClosedMonths(ByVal clinicID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Return DataServicesFactory.GetFoodDataService().GetClinicMaxParticipationCountClosedMonths(clinicID, fromDate, toDate)
    End Function

    ''' <summary>
    ''' Calculates the participation count for a given State in the given month.
    ''' </summary>
    ''' <param name="stateAgencyID">The state agency identifier.</param>
    ''' <param name="participationMonthID">The participation month id.</param>
    ''' <returns>The standard participation count for the given month</returns>
    ''' <remarks></remarks>
    Public Shared Function CalculateParticipationCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer
        Dim result As Integer

        result = DataServicesFactory.GetFoodDataService().CalculateParticipationCount(stateAgencyID, participationMonthID)
        Return result

    End Function

    ''' <summary>
    ''' Gets the participation count by state agency between a date range.
    ''' </summary>
    ''' <param name="stateAgencyID">The state agency identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>The total participation count</returns>
    ''' <remarks></remarks>
    Public Shared Function GetParticipationCountByStateAgency(ByVal stateAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetParticipationCountByStateAgency(stateAgencyID, fromDate, toDate)
        Return result
    End Function

    ''' <summary>
    ''' Gets the monthly participation count by state agency between a date range.
    ''' </summary>
    ''' <param name="stateAgencyID">The state agency identifier.</param>
    ''' <param name="fromDate">From date.</param>
    ''' <param name="toDate">To date.</param>
    ''' <returns>The total participation count</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMonthlyParticipationCountByStateAgency(ByVal stateAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Dictionary(Of Date, Integer)
        Dim result As Dictionary(Of Date, Integer)
        result = DataServicesFactory.GetFoodDataService().GetMonthlyParticipationCountByStateAgency(stateAgencyID, fromDate, toDate)
        Return result
    End Function

    ''' <summary>
    ''' DeleteParticipations
    ''' </summary>
    ''' <param name="ParticipationIDs"></param>
    ''' <returns></returns>
    Public Shared Function DeleteParticipations(ParticipationIDs As IList(Of Integer)) As Boolean
        Return DataServicesFactory.GetFoodDataService().DeleteParticipations(ParticipationIDs)
    End Function

    ''' <summary>
    ''' Gets the Participations by FoodInsrtumentId
    ''' </summary>
    ''' <param name="foodInstrumentId"></param>
    ''' <returns></returns>
    Public Shared Function GetParticipationsbyFoodInstrumentId(ByVal foodInstrumentId As Integer) As List(Of Participation)
        Return DataServicesFactory.GetFoodDataService().GetParticipationsbyFoodInstrumentId(foodInstrumentId)
    End Function

    ''' <summary>
    ''' Gets the totals of Participation records grouped by month for a given Local Agency
    ''' </summary>
    ''' <param name="LocalAgencyID">The Local Agency MAIN DB ID</param>
    ''' <param name="StartDate">The start date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <param name="EndDate">The end date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <returns>A Dictionary collection of lists of Participations keyed to each corresponding month (OperationalParticipationMonthID) by month name string</returns>
    Public Shared Function GetMonthlyParticipationCountByLocalAgency(ByVal LocalAgencyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)
        ' The result maps each Date key to an Integer count.
        Return DataServicesFactory.GetFoodDataService().GetMonthlyParticipationCountByLocalAgency(LocalAgencyID, StartDate, EndDate)
    End Function

    ''' <summary>
    ''' Gets the totals of Participation records grouped by month for a given Clinic
    ''' </summary>
    ''' <param name="ClinicID">The Clinic MAIN DB ID</param>
    ''' <param name="StartDate">The start date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <param name="EndDate">The end date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <returns>A Dictionary collection of lists of Participations keyed to each corresponding month (OperationalParticipationMonthID) by month name string</returns>
    Public Shared Function GetMonthlyParticipationCountByClinic(ByVal ClinicID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)
        Return DataServicesFactory.GetFoodDataService().GetMonthlyParticipationCountByClinic(ClinicID, StartDate, EndDate)
    End Function

    ''' <summary>
    ''' Gets the totals of Participation records grouped by month for a given County
    ''' </summary>
    ''' <param name="CountyID">The County MAIN DB ID</param>
    ''' <param name="StartDate">The start date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <param name="EndDate">The end date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <returns>A Dictionary collection of lists of Participations keyed to each corresponding month (OperationalParticipationMonthID) by month name string</returns>
    Public Shared Function GetMonthlyParticipationCountByCounty(ByVal CountyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)
        Return DataServicesFactory.GetFoodDataService().GetMonthlyParticipationCountByCounty(CountyID, StartDate, EndDate)
    End Function

    ''' <summary>
    ''' Gets the totals of Participation records grouped by month for a given ZipCode
    ''' </summary>
    ''' <param name="ZipCodeID">The ZipCode MAIN DB ID</param>
    ''' <param name="StartDate">The start date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <param name="EndDate">The end date of the broad range inside which the desired participation records' OperationalParticipationMonths lie</param>
    ''' <returns>A Dictionary collection of lists of Participations keyed to each corresponding month (OperationalParticipationMonthID) by month name string</returns>
    Public Shared Function GetMonthlyParticipationCountByZipCode(ByVal ZipCodeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

        Return DataServicesFactory.GetFoodDataService().GetMonthlyParticipationCountByZipCode(ZipCodeID, StartDate, EndDate)

    End Function

    ''' <summary>
    ''' Gets the count of participants who are on the waitlist criteria
    ''' </summary>
    ''' <param name="StateAgencyID"></param>
    ''' <param name="LocalAgencyID"></param>
    ''' <param name="ClinicID"></param>
    ''' <param name="TreeNodeValues"></param>
    ''' <returns>total count of participants on waitlist</returns>
    Public Shared Function GetParticipationCountByWaitListCriterias(ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?, ByVal TreeNodeValues As List(Of Tuple(Of Integer, Object, Integer))) As Integer
        ' This count comes from the certification data service. Nothing for any of the three
        ' agency or clinic IDs is passed through unchanged.
        Return DataServicesFactory.GetCertificationDataService().GetParticipationCountByWaitListCriterias(StateAgencyID, LocalAgencyID, ClinicID, TreeNodeValues)
    End Function

    ''' <summary>
    ''' Gets the current Foodinstument Participations.
    ''' </summary>
    ''' <param name="FamilyID">The FamilyID.</param>
    ''' <returns>List of participations</returns>
    Public Shared Function GetCurrentFoodInstrumentParticipations(FamilyID As Integer) As IList(Of Participation)
        Return DataServicesFactory.GetFoodDataService().GetCurrentFoodInstrumentParticipations(FamilyID)
    End Function

    ''' <summary>
    ''' Gets the Average participation count for a previous 1 year month for a given State.
    ''' </summary>
    ''' <param name="stateAgencyID">The state agency identifier.</param>
    ''' <param name="currentParticipationMonthID">The current participation month ID.</param>
    ''' <returns>The average migrant participations count for the previous 1 year</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAverageMigrantParticipationJulyToJune(ByVal stateAgencyID As Integer, ByVal currentParticipationMonthID As Integer) As Integer
        Dim result As Integer
        result = DataServicesFactory.GetFoodDataService().GetAverageMigrantParticipationJulyToJune(stateAgencyID, currentParticipationMonthID)
        Return result
    End Function

    ''' <summary>
    ''' Get Participation Records By FoodInstrumentIDList
    ''' </summary>
    ''' <param name="FoodInstrumentIDList"></param>
    ''' <returns></returns>
    Public Shared Function GetParticipationsbyFoodInstrumentIdList(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Participation)
        Return DataServicesFactory.GetFoodDataService().GetParticipationsByFoodInstrumentIDList(FoodInstrumentIDList)
    End Function

    ''' <summary>
    ''' Gets the Participations by IndividualID
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <returns></returns>
    Public Shared Function GetParticipationsbyIndividualID(ByVal IndividualID As Integer) As List(Of Participation)
        Return DataServicesFactory.GetFoodDataService().GetParticipationsByIndividualID(IndividualID)
    End Function

    ''' <summary>
    ''' Gets the Participation ID by DelayedSignatureParticipationId
    ''' </summary>
    ''' <param name="delayedSignatureParticipationId"></param>
    ''' <returns></returns>
    Public Shared Function GetParticipationIdbyDelayedSignatureParticipationId(ByVal delayedSignatureParticipationId As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().GetParticipationIdbyDelayedSignatureParticipationId(delayedSignatureParticipationId)
    End Function

    ''' <summary>
    ''' Gets the participated individual by food instrument.
    ''' </summary>
    ''' <param name="FoodInstrumentID">using food instrument ID to gather Partiicpated individual</param>
    ''' <returns>the participated individual corresponding to the food instrument</returns>
    Public Shared Function GetParticipatedIndividualByFoodInstrumentID(FoodInstrumentID As Integer) As Individual
        Return DataServicesFactory.GetFoodDataService().GetParticipatedIndividualByFoodInstrumentID(FoodInstrumentID)
    End Function

    ''' <summary>
    ''' Gets the Food Instrument's distinct Participation set
    ''' </summary>
    ''' <param name="FoodInstrumentParticipations"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDistinctParticipations(FoodInstrumentParticipations As List(Of FoodInstrumentParticipation)) As List(Of Participation)
        Dim emc As New EntityEqualityComparer
        ' Several food instrument participations can point to the same Participation.
        ' EntityEqualityComparer decides which ones are the same, and each is returned once.
        Return (From _FIP In FoodInstrumentParticipations Select _FIP.Participation).Distinct(emc).ToList
    End Function

#End Region

End Class
