' Builds and moves around records of participations that wait on a signature, each carrying its
' own list of food-instrument links. New records are built either from a previous Participation or
' from family, certification and prescription data; for the latter, CreateParticipation first
' picks a food classification and returns Nothing when none applies. Records can be copied into a
' regular Participation or into another record, and are saved and deleted through the food data
' service; SaveParticipations writes the returned IDs back by position. Links loaded from storage
' are regrouped under their distinct parent records, and the result is handed back as detached
' copies.
Imports System.Runtime.Serialization

<DataContractAttribute()> _
Partial Public Class DelayedSignatureParticipation
    Inherits ModelBase

#Region " DelayedSignatureParticipation class and instance implementation "

    <DataMemberAttribute()> _
    Public Overridable Property ParticipationMonthID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property IndividualID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property ClinicID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property FoodClassificationID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property FamilyCountyID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property ctPriorityLevelID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property IsMigrant As Boolean

    <DataMemberAttribute()> _
    Public Overridable Property IsMedicaid As Boolean

    <DataMemberAttribute()> _
    Public Overridable Property IsMilitary As Boolean

    <DataMemberAttribute()> _
    Public Overridable Property IsFoster As Boolean

    <DataMemberAttribute()> _
    Public Overridable Property IsDeleted As Boolean

    <DataMemberAttribute()> _
    Public Overridable Property OperationalParticipationMonthID As Integer

    <DataMemberAttribute()> _
    Public Overridable Property IsDisregarded As Boolean

    ''' <summary>
    ''' Backing field for ParticipationMonth; the setter keeps ParticipationMonthID in step with it.
    ''' </summary>
    Private m_ParticipationMonth As ParticipationMonth
    <DataMemberAttribute()> _
    Public Overridable Property ParticipationMonth As ParticipationMonth
        Get
            Return m_ParticipationMonth
        End Get
        Set(value As ParticipationMonth)
            m_ParticipationMonth = value
            ' Assigning Nothing clears the object but leaves ParticipationMonthID at its old
            ' value, so the ID can outlive the object.
            If (value IsNot Nothing) Then
                Me.ParticipationMonthID = value.ID
            End If
        End Set
    End Property

    Private m_ParticipationToFoodInstruments As List(Of DelayedSignatureFoodInstrumentParticipation)
    <DataMemberAttribute()> _
    Public Property ParticipationToFoodInstruments As List(Of DelayedSignatureFoodInstrumentParticipation)
        Get
            ' Lazy creation means the getter never returns Nothing, so the Create helpers can Add
            ' links straight away; even after the setter stores Nothing, the next Get puts an
            ' empty list in its place.
            If m_ParticipationToFoodInstruments Is Nothing Then
                m_ParticipationToFoodInstruments = New List(Of DelayedSignatureFoodInstrumentParticipation)
            End If
            Return m_ParticipationToFoodInstruments
        End Get
        Set(ByVal value As List(Of DelayedSignatureFoodInstrumentParticipation))
            m_ParticipationToFoodInstruments = value
        End Set
    End Property

    ''' <summary>
    ''' Turns this record into a regular Participation: each link is copied into a new
    ''' FoodInstrumentParticipation, and the new collection replaces the target's list. ID and the
    ''' ParticipationMonth object are not copied, so the target keeps its own identity. ByRef is
    ''' never used to reassign the argument; only its members are set.
    ''' </summary>
    Public Shadows Sub CopyTo(ByRef participation As Participation)
        Dim ParticipationToFoodInstruments As New System.Collections.ObjectModel.ObservableCollection(Of FoodInstrumentParticipation)
        For Each DSFI2P As DelayedSignatureFoodInstrumentParticipation In Me.ParticipationToFoodInstruments
            Dim FI2P As New FoodInstrumentParticipation
            DSFI2P.CopyTo(FI2P)
            ParticipationToFoodInstruments.Add(FI2P)
        Next

        With participation
            .ParticipationMonthID = Me.ParticipationMonthID
            .IndividualID = Me.IndividualID
            .ClinicID = Me.ClinicID
            .FoodClassificationID = Me.FoodClassificationID
            .FamilyCountyID = Me.FamilyCountyID
            .ctPriorityLevelID = Me.ctPriorityLevelID
            .IsMigrant = Me.IsMigrant
            .IsMedicaid = Me.IsMedicaid
            .IsMilitary = Me.IsMilitary
            .IsFoster = Me.IsFoster
            .IsDeleted = Me.IsDeleted
            .OperationalParticipationMonthID = Me.OperationalParticipationMonthID
            .IsDisregarded = Me.IsDisregarded

            .ParticipationToFoodInstruments = ParticipationToFoodInstruments
        End With

    End Sub
    ''' <summary>
    ''' Unlike the Participation overload, this one also copies ID and the ParticipationMonth
    ''' object. The links are always cloned, but they are attached only when CopyP2FIs is True;
    ''' otherwise the target keeps whatever list it already had.
    ''' </summary>
    Public Shadows Sub CopyTo(ByRef delayedparticipation As DelayedSignatureParticipation, Optional CopyP2FIs As Boolean = False)
        Dim ParticipationToFoodInstruments As New List(Of DelayedSignatureFoodInstrumentParticipation)
        For Each DSFI2P As DelayedSignatureFoodInstrumentParticipation In Me.ParticipationToFoodInstruments
            Dim DSFI2PNew As New DelayedSignatureFoodInstrumentParticipation
            DSFI2P.CopyTo(DSFI2PNew)
            ParticipationToFoodInstruments.Add(DSFI2PNew)
        Next

        With delayedparticipation
            .ID = Me.ID
            .ParticipationMonthID = Me.ParticipationMonthID
            .IndividualID = Me.IndividualID
            .ClinicID = Me.ClinicID
            .FoodClassificationID = Me.FoodClassificationID
            .FamilyCountyID = Me.FamilyCountyID
            .ctPriorityLevelID = Me.ctPriorityLevelID
            .IsMigrant = Me.IsMigrant
            .IsMedicaid = Me.IsMedicaid
            .IsMilitary = Me.IsMilitary
            .IsFoster = Me.IsFoster
            .IsDeleted = Me.IsDeleted
            .OperationalParticipationMonthID = Me.OperationalParticipationMonthID
            .IsDisregarded = Me.IsDisregarded
            ' This assignment comes after ParticipationMonthID, so when the source has a month
            ' object its setter overwrites the ID copied above with that object's ID.
            .ParticipationMonth = Me.ParticipationMonth
            If CopyP2FIs Then .ParticipationToFoodInstruments = ParticipationToFoodInstruments
        End With

    End Sub

#End Region

#Region "ARC-170 Features : Shared "

    ''' <summary>
    ''' Inserts the records through the data service, which fills the two ID lists, and then writes
    ''' the new IDs back onto the objects by position. Participations are matched to the first list
    ''' only when the counts agree.
    ''' </summary>
    Public Shared Sub SaveParticipations(ByVal Participations As List(Of DelayedSignatureParticipation))
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Dim delayedSignatureParticipationIds As New List(Of Integer)
        Dim delayedSignatureFoodInstrumentParticipationIds As New List(Of Integer)
        FoodDataService.InsertDelayedSignatureParticipations(Participations, delayedSignatureParticipationIds, delayedSignatureFoodInstrumentParticipationIds)

        ' Links are flattened in participation order and then in list order, so the second ID list
        ' must come back in that same order. Example: two records with 3 and 1 links need 4 link
        ' IDs; the first three go to the first record's links.
        Dim FIPs As New List(Of DelayedSignatureFoodInstrumentParticipation)
        If delayedSignatureParticipationIds IsNot Nothing AndAlso delayedSignatureParticipationIds.Count = Participations.Count Then
            For i As Integer = 0 To delayedSignatureParticipationIds.Count - 1
                Participations(i).ID = delayedSignatureParticipationIds(i)
                FIPs.AddRange(Participations(i).ParticipationToFoodInstruments)
            Next
        End If
        ' If the participation IDs were not applied, FIPs stays empty, so this test passes only
        ' for an empty link-ID list and the loop does nothing; link IDs are therefore set only
        ' after the participation IDs were.
        If delayedSignatureFoodInstrumentParticipationIds IsNot Nothing AndAlso delayedSignatureFoodInstrumentParticipationIds.Count = FIPs.Count Then
            For j As Integer = 0 To delayedSignatureFoodInstrumentParticipationIds.Count - 1
                FIPs(j).ID = delayedSignatureFoodInstrumentParticipationIds(j)
            Next
        End If

    End Sub
    Public Shared Function DeleteDelayedSignatureParticipations(ByVal delayedSignatureParticipationIds As List(Of Integer)) As Boolean
        ' Returns the data service's Boolean result unchanged.
        Return (DataServicesFactory.GetFoodDataService.DeleteDelayedSignatureParticipations(delayedSignatureParticipationIds))
    End Function

    ''' <summary>
    ''' Process Normal DFNSFis for a Family( ARC- 170 Normal DFNS Food Instruments flow)
    ''' </summary>
    ''' <param name="FamilyID">ID of the family to process</param>
    ''' <param name="CreationStatus">If called for appserver process then set to PendingWebApi otherwise Pending</param>
    ''' <param name="ProvidedDSParticipations">List of P2Is to be updated</param>
    ''' <param name="ProvidedParticipation">List of Participations to be updated</param>
    ''' <param name="dsPartToFI">List of P2FIs to be updated</param>
    Public Shared Sub ProcessNormalFoodInstrumentsDelayedSignatures(ByVal FamilyID As Integer,
                                                                    ByVal CreationStatus As Tormevo.Model.Lookup.FICreationStatusEnum,
                                                                    ByVal ProvidedDSParticipations As List(Of DelayedSignatureParticipation),
                                                                    ByVal ProvidedParticipation As List(Of Participation),
                                                                    ByVal DsPartToFI As List(Of DelayedSignatureFoodInstrumentParticipation))

        ' A pure pass-through: all the processing of the given family, status and lists happens in
        ' the food data service.
        DataServicesFactory.GetFoodDataService.ProcessNormalFoodInstrumentsDelayedSignatures(FamilyID, CreationStatus, ProvidedDSParticipations, ProvidedParticipation, DsPartToFI)

    End Sub

    ''' <summary>
    ''' Loads the links that match the family, creation status and clinic, then regroups them into
    ''' parent records through CreateDelayedSignatureParticipations.
    ''' </summary>
    Public Shared Function GetDelayedSignatureParticipationsbyFamilyIdandCreationStatus(ByVal familyId As Integer, ctFICreationStatus As Lookup.FICreationStatusEnum, ClinicID As Integer) As List(Of DelayedSignatureParticipation)
        Dim DelFBps As IList(Of DelayedSignatureFoodInstrumentParticipation) =
            DelayedSignatureFoodInstrumentParticipation.GetDelayedSignatureFoodInstrumentParticipationsByFICreationStatusID(familyId, ctFICreationStatus, ClinicID)
        Return CreateDelayedSignatureParticipations(DelFBps)
    End Function

#End Region

#Region "ARC-170 Features: Food Instrument Shared functions "
    ''' <summary>
    ''' Builds a record that holds a single link to FoodInstrumentID. Month, individual and clinic
    ''' come from the arguments, and the eligibility flags, priority, classification and operational
    ''' month are taken from PreviousParticipation, which therefore must not be Nothing.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureParticipation(ByVal IndividualID As Integer, ByVal FoodInstrumentID As Integer,
                                                               ByVal Family As Family, ByVal ParticipationMonthID As Integer, ByVal ClinicID As Integer,
                                                               ByVal PreviousParticipation As Participation) As DelayedSignatureParticipation
        Dim DSP As New DelayedSignatureParticipation
        With DSP
            .ParticipationMonthID = ParticipationMonthID
            .IndividualID = IndividualID
            .ClinicID = ClinicID
            ' County order: the family's physical address, then its mailing address, and when both
            ' are missing, the previous participation's county.
            If (Family.PhysicalAddress Is Nothing) AndAlso (Family.MailingAddress Is Nothing) Then
                .FamilyCountyID = PreviousParticipation.FamilyCountyID
            Else
                .FamilyCountyID = If(Family.PhysicalAddress IsNot Nothing, Family.PhysicalAddress.CountyID, Family.MailingAddress.CountyID)
            End If
            .IsFoster = PreviousParticipation.IsFoster
            .IsMigrant = PreviousParticipation.IsMigrant
            .IsMilitary = PreviousParticipation.IsMilitary
            .ctPriorityLevelID = PreviousParticipation.ctPriorityLevelID
            .IsMedicaid = PreviousParticipation.IsMedicaid
            .FoodClassificationID = PreviousParticipation.FoodClassificationID
            .OperationalParticipationMonthID = PreviousParticipation.OperationalParticipationMonthID
            .IsDisregarded = PreviousParticipation.IsDisregarded
        End With
        ' The link gets only its FoodInstrumentID here; its ParticipationID is left unset, unlike
        ' in the overload that takes a Family and a Clinic.
        Dim DSFIP As New DelayedSignatureFoodInstrumentParticipation With {
            .FoodInstrumentID = FoodInstrumentID
        }
        DSP.ParticipationToFoodInstruments.Add(DSFIP)
        Return DSP
    End Function

    ''' <summary>
    ''' Builds a record that takes month and individual from PreviousParticipation and the clinic
    ''' from SelectedClinc, with one link per food instrument ID. A repeated ID in the list produces
    ''' repeated links.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureParticipation(ByVal PreviousParticipation As Participation, ByVal SelectedFamily As Family,
                                                               ByVal SelectedClinc As Clinic, ByVal FoodInstrumentIDList As List(Of Integer)) As DelayedSignatureParticipation
        Dim DSP As New DelayedSignatureParticipation
        With DSP
            .ParticipationMonthID = PreviousParticipation.ParticipationMonthID
            .IndividualID = PreviousParticipation.IndividualID
            .ClinicID = SelectedClinc.ID
            ' County order: the family's physical address, then its mailing address; with neither,
            ' the clinic's current physical address, then its mailing address.
            If (SelectedFamily.PhysicalAddress Is Nothing) AndAlso (SelectedFamily.MailingAddress Is Nothing) Then
                .FamilyCountyID = If(SelectedClinc.CurrentPhysicalAddress IsNot Nothing, SelectedClinc.CurrentPhysicalAddress.CountyID, SelectedClinc.CurrentMailingAddress.CountyID)
            Else
                .FamilyCountyID = If(SelectedFamily.PhysicalAddress IsNot Nothing, SelectedFamily.PhysicalAddress.CountyID, SelectedFamily.MailingAddress.CountyID)
            End If
            .IsFoster = PreviousParticipation.IsFoster
            .IsMigrant = PreviousParticipation.IsMigrant
            .IsMilitary = PreviousParticipation.IsMilitary
            .ctPriorityLevelID = PreviousParticipation.ctPriorityLevelID
            .IsMedicaid = PreviousParticipation.IsMedicaid
            .FoodClassificationID = PreviousParticipation.FoodClassificationID
            .OperationalParticipationMonthID = PreviousParticipation.OperationalParticipationMonthID
            .IsDisregarded = PreviousParticipation.IsDisregarded
        End With
        For Each FoodInstrumentId As Integer In FoodInstrumentIDList
            Dim DSFIP As New DelayedSignatureFoodInstrumentParticipation With {
                .FoodInstrumentID = FoodInstrumentId
            }
            ' Each link records the previous participation's ID as its ParticipationID.
            If (PreviousParticipation IsNot Nothing) Then
                DSFIP.ParticipationID = PreviousParticipation.ID
            End If
            DSP.ParticipationToFoodInstruments.Add(DSFIP)
        Next

        Return DSP
    End Function

    ''' <summary>
    ''' The simplest builder: everything except the clinic, county included, is copied from
    ''' PreviousParticipation, with no address lookup. The links carry only their FoodInstrumentID.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureParticipation(ByVal PreviousParticipation As Participation, ByVal ClinicID As Integer,
                                                        ByVal FoodInstrumentIDList As List(Of Integer)) As DelayedSignatureParticipation
        Dim DSP As New DelayedSignatureParticipation
        With DSP
            .ParticipationMonthID = PreviousParticipation.ParticipationMonthID
            .IndividualID = PreviousParticipation.IndividualID
            .ClinicID = ClinicID
            .FamilyCountyID = PreviousParticipation.FamilyCountyID
            .IsFoster = PreviousParticipation.IsFoster
            .IsMigrant = PreviousParticipation.IsMigrant
            .IsMilitary = PreviousParticipation.IsMilitary
            .ctPriorityLevelID = PreviousParticipation.ctPriorityLevelID
            .IsMedicaid = PreviousParticipation.IsMedicaid
            .FoodClassificationID = PreviousParticipation.FoodClassificationID
            .OperationalParticipationMonthID = PreviousParticipation.OperationalParticipationMonthID
            .IsDisregarded = PreviousParticipation.IsDisregarded
        End With
        For Each FoodInstrumentId As Integer In FoodInstrumentIDList
            Dim DSFIP As New DelayedSignatureFoodInstrumentParticipation With {
                .FoodInstrumentID = FoodInstrumentId
            }
            DSP.ParticipationToFoodInstruments.Add(DSFIP)
        Next

        Return DSP
    End Function

    ''' <summary>
    ''' Loads the links for the given food instrument IDs and regroups them under their parent
    ''' records.
    ''' </summary>
    Public Shared Function GetDelayedSignatureParticipations(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of DelayedSignatureParticipation)
        Dim DelFBps As List(Of DelayedSignatureFoodInstrumentParticipation) = DelayedSignatureFoodInstrumentParticipation.GetDelayedSignatureFoodInstrumentParticipations(FoodInstrumentIDList)
        Return CreateDelayedSignatureParticipations(DelFBps)
    End Function


    ''' <summary>
    ''' Regroups links under their parent records. Parents are collected from the links'
    ''' DelayedSignatureParticipation, with duplicates removed through EntityEqualityComparer. Each
    ''' parent is then group-joined to all input links whose DelayedSignatureParticipationID equals
    ''' its ID. Example: links A and B with parent 5 and link C with parent 7 give two records, 5
    ''' holding A and B, and 7 holding C.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureParticipations(ByVal DelayedFoodInstrumentParticipations As IList(Of DelayedSignatureFoodInstrumentParticipation)) As List(Of DelayedSignatureParticipation)
        Dim eqc As New EntityEqualityComparer

        ' Links with no parent object are skipped as parent sources, but they can still join a
        ' group through their DelayedSignatureParticipationID.
        Dim distDelayedParticipations = (From _Item As DelayedSignatureFoodInstrumentParticipation In DelayedFoodInstrumentParticipations
                                         Where _Item.DelayedSignatureParticipation IsNot Nothing
                                         Select _Item.DelayedSignatureParticipation).Distinct(eqc)

        Dim groupedParticipations = (From _DP In distDelayedParticipations
                                     Group Join _DFIP In DelayedFoodInstrumentParticipations On _DP.ID Equals _DFIP.DelayedSignatureParticipationID
                                     Into DelayedFIPGroup = Group)

        Dim DelayedParticipationstobeSent As New List(Of DelayedSignatureParticipation)
        ' The query is never Nothing, so the first test is always true. Count and For Each each
        ' run the deferred query again, and empty input returns an empty list.
        If groupedParticipations IsNot Nothing AndAlso groupedParticipations.Count > 0 Then
            For Each _part In groupedParticipations

                ' This changes the loaded parent object itself: its link list is replaced by its
                ' group before it is copied.
                _part._DP.ParticipationToFoodInstruments = _part.DelayedFIPGroup.ToList

                Dim DelayedParticipation As New DelayedSignatureParticipation
                ' Passing True makes the copy carry its own cloned links, separate from the loaded
                ' ones.
                _part._DP.CopyTo(DelayedParticipation, True)

                ' Clearing the back-reference on each cloned link means the returned records hold
                ' no reference to the loaded parent objects.
                For Each DFIP In DelayedParticipation.ParticipationToFoodInstruments
                    DFIP.DelayedSignatureParticipation = Nothing
                Next

                DelayedParticipationstobeSent.Add(DelayedParticipation)
            Next
        End If
        Return DelayedParticipationstobeSent
    End Function

    ''' <summary>
    ''' Used when performing recertification(s), selecting all participants in the grid (Individual Expanded Grid)
    ''' </summary>
    ''' <param name="FoodInstrumentIDList">List of Food Instrument IDs</param>
    ''' <returns>List of DelayedSignatureParticipation</returns>
    Public Shared Function CreateDelayedSignatureParticipations(ByVal FoodInstrumentIDList As List(Of Integer), ByVal IndividualIDList As List(Of Integer),
                                                                ByVal PreviousParticipations As List(Of Participation), ByVal SelectedFamily As Family, ByVal SelectedClinc As Clinic) As List(Of DelayedSignatureParticipation)
        ' Builds one record per individual ID, and every record gets links to all the listed food
        ' instruments. Each individual needs a matching entry in PreviousParticipations, because
        ' Find yields Nothing otherwise and the builder reads that participation's fields.
        Dim DSPs As New List(Of DelayedSignatureParticipation)
        For Each IndividualId As Integer In IndividualIDList
            Dim PreviousParticipation As Participation = PreviousParticipations.Find(Function(e) e.IndividualID = IndividualId)
            DSPs.Add(CreateDelayedSignatureParticipation(PreviousParticipation, SelectedFamily, SelectedClinc, FoodInstrumentIDList))
        Next
        Return DSPs
    End Function

    ''' <summary>
    ''' Used when performing recertification(s) 
    ''' </summary>
    ''' <param name="IndividualIDList">List of Individual IDs</param>
    ''' <returns>Subset of IndividualIDList that contains the delayed status</returns>
    Public Shared Function GetIndividualIDListWithDelayedSignatureParticipations(ByVal IndividualIDList As List(Of Integer)) As List(Of Integer)
        ' The data service works out which of the given individuals have delayed signatures; this
        ' only forwards the list.
        Return DataServicesFactory.GetFoodDataService.GetIndividualIDListWithDelayedSignatures(IndividualIDList)
    End Function

    ''' <summary>
    ''' Keeps only the links that have no parent object, with duplicates removed through
    ''' EntityEqualityComparer. ToList runs the query once, so the caller gets a fixed list.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureParticipationToFIs(ByVal DsFI2Ps As List(Of DelayedSignatureFoodInstrumentParticipation)) As List(Of DelayedSignatureFoodInstrumentParticipation)
        Dim eqc As New EntityEqualityComparer

        Dim distDelayedParticipations = (From _DsFI2P In DsFI2Ps
                                         Where _DsFI2P.DelayedSignatureParticipation Is Nothing
                                         Select _DsFI2P).Distinct(eqc)

        Dim DelayedP2FIstobeSent As List(Of DelayedSignatureFoodInstrumentParticipation) = distDelayedParticipations.ToList
        Return DelayedP2FIstobeSent
    End Function

#End Region

#Region "ARC-170 Features: Food Instrument Helper functions "

    Public Overloads Shared Function CreateParticipation(ByVal FoodClassificationID As Integer, ByVal FiIndividual As Individual, ByVal Cert As Certification,
                            ByVal ParticipationMonthID As Integer, ByVal LDTS As Date, ByVal SelectedFamily As Family) As DelayedSignatureParticipation
        ' A classification ID of 0 means none was found (the other overload leaves 0 in that
        ' case), so no record is built.
        If (FoodClassificationID = 0) Then
            Return Nothing
        End If
        Dim DelayedSignatureParticipation As New DelayedSignatureParticipation
        DelayedSignatureParticipation.FoodClassificationID = FoodClassificationID
        ' The operational month always stays the month passed in, even when the participation
        ' month is moved forward below.
        DelayedSignatureParticipation.OperationalParticipationMonthID = ParticipationMonthID
        Dim PreceedsOrEqualsCerts As Boolean = Participation.DetermineIfParticipationPreceedsCertification(FiIndividual, Cert, LDTS)
        If PreceedsOrEqualsCerts Then
            With DelayedSignatureParticipation
                ' The month's start date plus one month is looked up by month and year, so a
                ' December month moves to January of the next year.
                Dim msd As Date = Tormevo.Model.ParticipationMonth.GetParticipationMonth(ParticipationMonthID).StartDate.AddMonths(1)
                .ParticipationMonthID = Tormevo.Model.ParticipationMonth.GetByMonth(msd.Month, msd.Year).ID
            End With
            'rule:Pre-assignment == False AND Participant Preceeds->Cert == True then result>Participant.DDP += 1 Month AND OperationalDDP Must Always = IssuanceMonth
        Else
            DelayedSignatureParticipation.ParticipationMonthID = ParticipationMonthID
        End If

        DelayedSignatureParticipation.IndividualID = FiIndividual.ID

        ' Clinic comes from the family's clinic, and the county is worked out by
        ' Participation.DetermineCountyID with 0 as its second argument.
        DelayedSignatureParticipation.ClinicID = SelectedFamily.Clinic.ID
        DelayedSignatureParticipation.FamilyCountyID = Participation.DetermineCountyID(SelectedFamily, 0)

        DelayedSignatureParticipation.IsFoster = FiIndividual.IsFosterChild
        ' Any migrant status value at all counts as migrant; only a missing value gives False.
        DelayedSignatureParticipation.IsMigrant = If(SelectedFamily.lkMigrantStatusID.HasValue, True, False)
        ' Military is True only when a status is set and differs from NonMilitary; no status gives
        ' False.
        DelayedSignatureParticipation.IsMilitary = If(SelectedFamily.ctMilitaryStatusID.HasValue, (SelectedFamily.ctMilitaryStatusID <> Lookup.MilitaryStatusIdEnum.NonMilitary), False)
        DelayedSignatureParticipation.IsMedicaid = Participation.DetermineMedicaid(FiIndividual, Cert, SelectedFamily)
        DelayedSignatureParticipation.IsDisregarded = False
        ' Comparing with Nothing tests for the type's default value. Without a certification, or
        ' with a default priority, the first configured priority level is used, so at least one
        ' must exist.
        If (Not Cert Is Nothing AndAlso Not Cert.ctPriorityLevelID = Nothing) Then
            DelayedSignatureParticipation.ctPriorityLevelID = Cert.ctPriorityLevelID
        Else
            DelayedSignatureParticipation.ctPriorityLevelID =
                Configuration.Current.PriorityLevels(0).ID
        End If

        Return DelayedSignatureParticipation
    End Function
    ''' <summary>
    ''' Picks a food classification ID and hands it to the overload above, which returns Nothing
    ''' when the ID is still 0. An established prescription takes priority; otherwise a default
    ''' classification applies only to an individual who appears in ParticipantRelationships.
    ''' </summary>
    Public Overloads Shared Function CreateParticipation(ByVal ParticipantRelationships As IList(Of KeyValuePair(Of Integer, Integer)),
                            ByVal FoodInstruments As IList(Of FoodInstrument), ByVal FiIndividual As Individual, ByVal Cert As Certification,
                            ByVal ParticipationMonthID As Integer, ByVal FoodRx As FoodPrescription, ByVal FDTS As Date, ByVal LDTS As Date,
                            ByVal SelectedFamily As Family) As DelayedSignatureParticipation
        Dim _foodClassificationID As Integer = 0
        Dim MemberID As Integer = FiIndividual.ID
        '1)create Participation from Prescription when Established or when Pre-assignment is indicated:
        If (FoodRx IsNot Nothing AndAlso FoodRx.IsFoodPrescriptionEstablished) Then
            _foodClassificationID = FoodRx.FoodClassificationID
            Dim _FoodClassification As FoodClassification = FoodClassification.GetByID(_foodClassificationID)
            ' A fully formula-fed infant classification is swapped for the fully breastfed one of
            ' the same category and age group when the individual's latest breastfeeding contact
            ' shows breastfeeding.
            If _FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed AndAlso _FoodClassification.ctWicCategoryID = WicCategory.I Then
                Dim BFC As BreastFeedingContact = BreastFeedingContact.LoadLatestContactByIndividual(MemberID, 0)
                If BFC IsNot Nothing AndAlso BFC.IsBreastfeeding Then
                    _foodClassificationID = DataServicesFactory.GetFoodDataService.GetFoodClassification(_FoodClassification.ctWicCategoryID, _FoodClassification.ctFoodAgeCategoryID, FormulaGivenAmountEnum.FullyBreastfed, False).ID
                End If
            End If
        Else
            ' Pairs whose Value is this individual's ID qualify; the Key is projected only so the
            ' matches can be counted, so any single match is enough.
            Dim qualifyingFoodInstruments = From _IDs In ParticipantRelationships
                                            Where (_IDs.Value = FiIndividual.ID)
            If qualifyingFoodInstruments.Select(Of Integer)(Function(_IDs) _IDs.Key).Count > 0 Then
                Dim Wic2 = FiIndividual.GetWICCategory
                Dim _FoodClassification As FoodClassification
                '2)create Participation from Default when Not Pre-assignment is indicated:
                If FiIndividual.IsChild AndAlso Wic2 = WicCategory.I Then
                    Dim _DeterofFoodClass As New FoodClassificationCalculation(FiIndividual, Cert, FDTS)
                    Dim FoodAgeCategory As Lookup.FoodAgeCategory = _DeterofFoodClass.DetermineAgeCategory()
                    _FoodClassification = DataServicesFactory.GetFoodDataService.GetFoodClassification(WicCategory.I, FoodAgeCategory.ID, FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50, False)
                    If _FoodClassification IsNot Nothing Then
                        _foodClassificationID = _FoodClassification.ID
                    Else
                        _foodClassificationID = 0
                    End If
                ElseIf FiIndividual.IsWoman AndAlso Wic2 = WicCategory.B Then
                    _FoodClassification = FoodClassificationCalculation.GetFoodClassification(WicCategory.B, FoodAgeCategoryEnum.None, FormulaGivenAmountEnum.FullyFormulaFed, False)
                    If _FoodClassification IsNot Nothing Then
                        _foodClassificationID = _FoodClassification.ID
                    Else
                        _foodClassificationID = 0
                    End If
                ElseIf FiIndividual.IsWoman AndAlso Wic2 = WicCategory.N Then
                    _FoodClassification = FoodClassificationCalculation.GetFoodClassification(WicCategory.N, FoodAgeCategoryEnum.None, FormulaGivenAmountEnum.NotApplicable, False)
                    If _FoodClassification IsNot Nothing Then
                        _foodClassificationID = _FoodClassification.ID
                    Else
                        _foodClassificationID = 0
                    End If
                End If
            End If
        End If
        ' LDTS is used only here, by the overload that decides whether the participation month
        ' moves forward.
        Return CreateParticipation(_foodClassificationID, FiIndividual, Cert, ParticipationMonthID, LDTS, SelectedFamily)
    End Function
#End Region

End Class
