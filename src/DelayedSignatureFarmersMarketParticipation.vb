''' <summary>
''' Models a delayed-signature farmers-market participation: a person's eligibility flags and
''' identifiers for one redemption period, plus its list of food-instrument link rows. It is built
''' in three ways: from an earlier regular participation together with one food instrument, by
''' grouping flat link rows fetched from the data service under their distinct parent
''' participations, or by copying. CopyTo converts it into a regular FarmersMarketParticipation or
''' clones it. InsertParticipations saves a batch through the data service and writes the returned
''' IDs back onto the parents and their links by position.
''' CreateDelayedSignatureFarmersMarketParticipations both returns copies and replaces the link
''' lists on the parent objects it reads.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class DelayedSignatureFarmersMarketParticipation
    Inherits ModelBase
#Region "Ctors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region "Fields"


    Private _FarmersMarketRedemptionPeriodID As Integer
    Private _IndividualID As Integer
    Private _ClinicID As Integer
    Private _FoodClassificationID As Integer
    Private _FamilyCountyID As Integer
    Private _ctPriorityLevelID As Integer
    Private _IsMigrant As Boolean
    Private _IsMedicaid As Boolean
    Private _IsMilitary As Boolean
    Private _IsFoster As Boolean
    Private _IsDeleted As Boolean
    ''' <summary>
    ''' Optional cached period object; its setter keeps FarmersMarketRedemptionPeriodID in step.
    ''' </summary>
    Private m_FarmersMarketRedemptionPeriod As FarmersMarketRedemptionPeriod
    ''' <summary>
    ''' Link rows owned by this participation; Nothing until first read through the property.
    ''' </summary>
    Private m_FarmersMarketParticipationToFarmersMarketFoodInstruments As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
#End Region
#Region "Properties"


    <System.Runtime.Serialization.DataMember()>
    Public Property FarmersMarketRedemptionPeriodID As Integer
        Set(value As Integer)
            Me._FarmersMarketRedemptionPeriodID = value
        End Set
        Get
            Return Me._FarmersMarketRedemptionPeriodID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IndividualID As Integer
        Set(value As Integer)
            Me._IndividualID = value
        End Set
        Get
            Return Me._IndividualID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property ClinicID As Integer
        Set(value As Integer)
            Me._ClinicID = value
        End Set
        Get
            Return Me._ClinicID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FoodClassificationID As Integer
        Set(value As Integer)
            Me._FoodClassificationID = value
        End Set
        Get
            Return Me._FoodClassificationID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FamilyCountyID As Integer
        Set(value As Integer)
            Me._FamilyCountyID = value
        End Set
        Get
            Return Me._FamilyCountyID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property ctPriorityLevelID As Integer
        Set(value As Integer)
            Me._ctPriorityLevelID = value
        End Set
        Get
            Return Me._ctPriorityLevelID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsMigrant As Boolean
        Set(value As Boolean)
            Me._IsMigrant = value
        End Set
        Get
            Return Me._IsMigrant
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsMedicaid As Boolean
        Set(value As Boolean)
            Me._IsMedicaid = value
        End Set
        Get
            Return Me._IsMedicaid
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsMilitary As Boolean
        Set(value As Boolean)
            Me._IsMilitary = value
        End Set
        Get
            Return Me._IsMilitary
        End Get
    End Property


    <System.Runtime.Serialization.DataMember()>
    Public Property IsFoster As Boolean
        Set(value As Boolean)
            Me._IsFoster = value
        End Set
        Get
            Return Me._IsFoster
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IsDeleted As Boolean
        Set(value As Boolean)
            Me._IsDeleted = value
        End Set
        Get
            Return Me._IsDeleted
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property FarmersMarketRedemptionPeriod As FarmersMarketRedemptionPeriod
        Set(value As FarmersMarketRedemptionPeriod)
            m_FarmersMarketRedemptionPeriod = value
            ' A Nothing value leaves the existing FarmersMarketRedemptionPeriodID as it was.
            If value IsNot Nothing Then FarmersMarketRedemptionPeriodID = value.ID
        End Set
        Get
            Return m_FarmersMarketRedemptionPeriod
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FarmersMarketParticipationToFarmersMarketFoodInstruments As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        Set(value As List(Of DelayedSignatureFMFoodInstrumentFMParticipation))
            m_FarmersMarketParticipationToFarmersMarketFoodInstruments = value
        End Set
        Get
            ' Creates an empty list on first read, so callers such as
            ' CreateDelayedSignatureFarmersMarketParticipation can Add without a null check. After
            ' deserialization a missing list is replaced the same way.
            If m_FarmersMarketParticipationToFarmersMarketFoodInstruments Is Nothing Then m_FarmersMarketParticipationToFarmersMarketFoodInstruments = New List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
            Return m_FarmersMarketParticipationToFarmersMarketFoodInstruments
        End Get
    End Property
#End Region
#Region "Methods"

    ''' <summary>
    ''' Converts to a regular participation. ctPriorityLevelID maps to PriorityLevelID. Neither the
    ''' ID nor the redemption period object is copied. The target's link collection is replaced by
    ''' new rows, and each new row's FarmersMarketParticipationID is this participation's
    ''' delayed-signature ID.
    ''' </summary>
    Public Sub CopyTo(ByRef participation As FarmersMarketParticipation)

        Dim lstTemp = New List(Of FarmersMarketFoodInstrumentParticipation)
        For Each item In FarmersMarketParticipationToFarmersMarketFoodInstruments
            Dim TempItem As New FarmersMarketFoodInstrumentParticipation
            ' Uses the link overload that targets FarmersMarketFoodInstrumentParticipation, so
            ' only IDs reach the new row.
            item.CopyTo(TempItem)
            lstTemp.Add(TempItem)
        Next
        With participation
            .FarmersMarketRedemptionPeriodID = Me.FarmersMarketRedemptionPeriodID
            .IndividualID = Me.IndividualID
            .ClinicID = Me.ClinicID
            .FoodClassificationID = Me.FoodClassificationID
            .FamilyCountyID = Me.FamilyCountyID
            .PriorityLevelID = Me.ctPriorityLevelID
            .IsMigrant = Me.IsMigrant
            .IsMedicaid = Me.IsMedicaid
            .IsMilitary = Me.IsMilitary
            .IsFoster = Me.IsFoster
            .IsDeleted = Me.IsDeleted
            .ParticipationToFarmersMarketFoodInstruments = lstTemp.ToObservableCollection()
        End With

    End Sub
    ''' <summary>
    ''' Clone including ID. Links are cloned as ID-only rows, but the target's list is replaced only
    ''' when CopyP2FIs is True; otherwise it keeps its current list.
    ''' </summary>
    Public Sub CopyTo(ByRef DelayedSignatureFarmersMarketParticipation As DelayedSignatureFarmersMarketParticipation, Optional CopyP2FIs As Boolean = False)

        Dim lstTemp = New List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        For Each item In FarmersMarketParticipationToFarmersMarketFoodInstruments
            Dim TempItem As New DelayedSignatureFMFoodInstrumentFMParticipation
            item.CopyTo(TempItem)
            lstTemp.Add(TempItem)
        Next
        With DelayedSignatureFarmersMarketParticipation
            .ID = Me.ID
            .FarmersMarketRedemptionPeriodID = Me.FarmersMarketRedemptionPeriodID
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
            ' Runs after FarmersMarketRedemptionPeriodID is copied. A non-null period object
            ' overwrites that ID with its own ID; Nothing leaves the copied ID unchanged.
            .FarmersMarketRedemptionPeriod = Me.FarmersMarketRedemptionPeriod
            If CopyP2FIs Then _
            .FarmersMarketParticipationToFarmersMarketFoodInstruments = lstTemp
        End With

    End Sub
    Public Shared Sub InsertParticipations(FMParticipations As List(Of DelayedSignatureFarmersMarketParticipation))
        Dim InsertedDSFMParticipationIds As New List(Of Integer)
        Dim InsertedFMFIp2FMIDs As New List(Of Integer)
        ' The service fills the two empty lists with generated IDs. The list named
        ' InsertedFMFIp2FMIDs is applied below to the participations, and
        ' InsertedDSFMParticipationIds to their link rows.
        DataServicesFactory.GetFoodDataService.InsertDelayedSignatureFMParticipations(FMParticipations, InsertedDSFMParticipationIds, InsertedFMFIp2FMIDs)

        Dim DelayedSignatureFMFoodInstrumentFMParticipations = New List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        ' IDs are matched by position and only when the counts agree exactly; a count mismatch or
        ' a Nothing list assigns no parent IDs.
        If Not InsertedFMFIp2FMIDs Is Nothing AndAlso InsertedFMFIp2FMIDs.Count = FMParticipations.Count Then
            For i As Integer = 0 To InsertedFMFIp2FMIDs.Count - 1
                FMParticipations(i).ID = InsertedFMFIp2FMIDs(i)
                ' Flattens every parent's links in input order. Example: parents with 3 and 1
                ' links give a list of 4, where index 3 is the second parent's only link.
                DelayedSignatureFMFoodInstrumentFMParticipations.AddRange(FMParticipations(i).FarmersMarketParticipationToFarmersMarketFoodInstruments)
            Next
        End If


        ' If the parent step was skipped, the flattened list is empty, so this step runs only when
        ' the link ID list is also empty. Otherwise the counts must match, and IDs are assigned
        ' index by index.
        If Not InsertedDSFMParticipationIds Is Nothing AndAlso InsertedDSFMParticipationIds.Count = DelayedSignatureFMFoodInstrumentFMParticipations.Count Then
            For i As Integer = 0 To InsertedDSFMParticipationIds.Count - 1
                DelayedSignatureFMFoodInstrumentFMParticipations(i).ID = InsertedDSFMParticipationIds(i)
            Next
        End If
    End Sub
    Public Shared Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByClinicID(ClinicID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        Return DataServicesFactory.GetFoodDataService().GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByClinicID(ClinicID)
    End Function
    ''' <summary>
    ''' Keeps only links with no parent object set, then removes duplicates with
    ''' EntityEqualityComparer, preserving first-seen order.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureFarmersMarketParticipationToFMFIs(DsFMFI2FMPs As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        Dim comparer = New EntityEqualityComparer
        Dim DelayedSignatureFMFoodInstrumentFMParticipationList = (From _Item In DsFMFI2FMPs
                                                             Where _Item.DelayedSignatureFarmersMarketParticipation Is Nothing
                                                             Select _Item).ToList()
        Dim DelayedSignatureFarmersMarketFIs As List(Of DelayedSignatureFMFoodInstrumentFMParticipation) = (From _Item In DelayedSignatureFMFoodInstrumentFMParticipationList
                                                                                                 Select _Item).Distinct(comparer).ToList
        Return DelayedSignatureFarmersMarketFIs
    End Function
    Public Shared Function GetDelayedSignatureFarmersMarketParticipationsByFamilyIDAndStatus(FamilyID As Integer, FICreationStatusID As Integer) As List(Of DelayedSignatureFarmersMarketParticipation)
        ' Fetches flat link rows for the family and status, then rebuilds parent participations
        ' from them.
        Dim DsFMFIParticipations = DataServicesFactory.GetFoodDataService().GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByFICreationStatusID(FamilyID, FICreationStatusID)
        Dim DSFMParticipations = CreateDelayedSignatureFarmersMarketParticipations(DsFMFIParticipations)
        Return DSFMParticipations
    End Function
    Public Shared Function CreateDelayedSignatureFarmersMarketParticipations(DsFMFIParticipations As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)) As List(Of DelayedSignatureFarmersMarketParticipation)
        Dim DelayedSignatureFarmersMarketParticipations As List(Of DelayedSignatureFarmersMarketParticipation)

        Dim comparer = New EntityEqualityComparer
        ' Each distinct parent object referenced by a link, deduplicated with
        ' EntityEqualityComparer. Links whose parent object is Nothing contribute no parent here.
        Dim lsDP = (From _Item In DsFMFIParticipations
                   Where _Item.DelayedSignatureFarmersMarketParticipation IsNot Nothing
                   Select _Item.DelayedSignatureFarmersMarketParticipation).Distinct(comparer)

        ' Each parent is joined with every input link whose
        ' DelayedSignatureFarmersMarketParticipationID equals the parent's ID. The ID is wrapped
        ' in Nullable so both sides of Equals have the same type. Links with a cleared object but
        ' a kept ID still join.
        Dim lsDP2FIs = From _DP In lsDP
                           Group Join _DFIP In DsFMFIParticipations
                               On New Nullable(Of Integer)(_DP.ID) Equals _DFIP.DelayedSignatureFarmersMarketParticipationID
                               Into DelayedFMFIPGroup = Group

        DelayedSignatureFarmersMarketParticipations = New List(Of DelayedSignatureFarmersMarketParticipation)
        ' Empty input yields an empty list rather than Nothing.
        If Not lsDP2FIs Is Nothing AndAlso lsDP2FIs.Any Then
            For Each DPFIG In lsDP2FIs
                ' Mutates the parent object found in the input, replacing its link list with its
                ' joined group.
                DPFIG._DP.FarmersMarketParticipationToFarmersMarketFoodInstruments = DPFIG.DelayedFMFIPGroup.ToList
                Dim nDP As New DelayedSignatureFarmersMarketParticipation
                ' Passing True makes the copy carry its own ID-only clones of the grouped links.
                DPFIG._DP.CopyTo(nDP, True)
                For Each i In nDP.FarmersMarketParticipationToFarmersMarketFoodInstruments
                    ' Ensures the returned links hold their parent only by ID, with no object
                    ' back-reference.
                    i.DelayedSignatureFarmersMarketParticipation = Nothing
                Next
                DelayedSignatureFarmersMarketParticipations.Add(nDP)
            Next
        End If
        Return DelayedSignatureFarmersMarketParticipations

    End Function
    ''' <summary>
    ''' Both arguments are dereferenced, so Nothing for either throws NullReferenceException. ID and
    ''' the redemption period object are not set.
    ''' </summary>
    Public Shared Function CreateDelayedSignatureFarmersMarketParticipation(PreviousParticipation As FarmersMarketParticipation, FMFI As FarmersMarketFoodInstrument) As DelayedSignatureFarmersMarketParticipation
        'create dsFMP from FMFI's prev FMp
        Dim DelayedSignatureFarmersMarketParticipation = New DelayedSignatureFarmersMarketParticipation
        With DelayedSignatureFarmersMarketParticipation
            .FarmersMarketRedemptionPeriodID = PreviousParticipation.FarmersMarketRedemptionPeriodID
            .IndividualID = PreviousParticipation.IndividualID
            .ClinicID = PreviousParticipation.ClinicID
            .FamilyCountyID = PreviousParticipation.FamilyCountyID
            .IsFoster = PreviousParticipation.IsFoster
            .IsMigrant = PreviousParticipation.IsMigrant
            .IsMilitary = PreviousParticipation.IsMilitary
            ' PriorityLevelID maps to ctPriorityLevelID.
            .ctPriorityLevelID = PreviousParticipation.PriorityLevelID
            .IsMedicaid = PreviousParticipation.IsMedicaid
            .FoodClassificationID = PreviousParticipation.FoodClassificationID
            .IsDeleted = PreviousParticipation.IsDeleted
        End With

        'add p2fi
        DelayedSignatureFarmersMarketParticipation.FarmersMarketParticipationToFarmersMarketFoodInstruments.Add(New DelayedSignatureFMFoodInstrumentFMParticipation With {.FarmersMarketFoodInstrumentID = FMFI.ID})


        ' The single link carries only FarmersMarketFoodInstrumentID; its participation IDs stay
        ' Nothing until the row is saved or assigned.
        Return DelayedSignatureFarmersMarketParticipation
    End Function

#End Region
End Class
