''' <summary>
''' Links one farmers-market food instrument to a participation, either a delayed-signature one or a
''' regular one, held both as nullable IDs and as optional object references. Assigning a non-null
''' object also sets the matching ID, so the IDs stay usable after the objects are cleared. The two
''' CopyTo overloads move only IDs, never object references. The shared methods pass lists straight
''' to the food data service from DataServicesFactory.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class DelayedSignatureFMFoodInstrumentFMParticipation
    Inherits ModelBase
#Region "Ctors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region "Fields"

    ''' <summary>
    ''' Nothing means no link to that kind of participation; the FarmersMarketParticipation setter
    ''' fills it from the object's ID.
    ''' </summary>
    Private _FarmersMarketParticipationID As Nullable(Of Integer)
    ''' <summary>
    ''' Filled by the DelayedSignatureFarmersMarketParticipation setter;
    ''' CreateDelayedSignatureFarmersMarketParticipations group-joins parents to links on this ID.
    ''' </summary>
    Private _DelayedSignatureFarmersMarketParticipationID As Nullable(Of Integer)
    Private _FarmersMarketFoodInstrumentID As Integer
    Private m_DelayedSignatureFarmersMarketParticipation As DelayedSignatureFarmersMarketParticipation
    Private m_FarmersMarketFoodInstrument As FarmersMarketFoodInstrument
    Private m_FarmersMarketParticipation As FarmersMarketParticipation
#End Region
#Region "Properties"

    <System.Runtime.Serialization.DataMember()>
    Public Property FarmersMarketParticipationID As Nullable(Of Integer)
        Set(value As Nullable(Of Integer))
            Me._FarmersMarketParticipationID = value
        End Set
        Get
            Return Me._FarmersMarketParticipationID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DelayedSignatureFarmersMarketParticipationID As Nullable(Of Integer)
        Set(value As Nullable(Of Integer))
            Me._DelayedSignatureFarmersMarketParticipationID = value
        End Set
        Get
            Return Me._DelayedSignatureFarmersMarketParticipationID
        End Get
    End Property


    <System.Runtime.Serialization.DataMember()>
    Public Property FarmersMarketFoodInstrumentID As Integer
        Set(value As Integer)
            Me._FarmersMarketFoodInstrumentID = value
        End Set
        Get
            Return Me._FarmersMarketFoodInstrumentID
        End Get
    End Property
    <System.Runtime.Serialization.DataMember()>
    Public Property DelayedSignatureFarmersMarketParticipation As DelayedSignatureFarmersMarketParticipation
        Set(value As DelayedSignatureFarmersMarketParticipation)
            Me.m_DelayedSignatureFarmersMarketParticipation = value
            ' Setting Nothing leaves the previous ID in place, so a link whose object is cleared
            ' still points at its parent by ID.
            If Not m_DelayedSignatureFarmersMarketParticipation Is Nothing Then Me.DelayedSignatureFarmersMarketParticipationID = m_DelayedSignatureFarmersMarketParticipation.ID
        End Set

        Get
            Return Me.m_DelayedSignatureFarmersMarketParticipation
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FarmersMarketParticipation As FarmersMarketParticipation
        Set(value As FarmersMarketParticipation)
            Me.m_FarmersMarketParticipation = value
            If Not m_FarmersMarketParticipation Is Nothing Then Me.FarmersMarketParticipationID = m_FarmersMarketParticipation.ID
        End Set

        Get
            Return Me.m_FarmersMarketParticipation
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FarmersMarketFoodInstrument As FarmersMarketFoodInstrument
        Set(value As FarmersMarketFoodInstrument)
            m_FarmersMarketFoodInstrument = value
            ' As with the other setters, assigning Nothing keeps the current
            ' FarmersMarketFoodInstrumentID.
            If Not m_FarmersMarketFoodInstrument Is Nothing Then FarmersMarketFoodInstrumentID = m_FarmersMarketFoodInstrument.ID
        End Set
        Get
            ' Lazy load: the first Get with no cached object and an ID above zero fetches the
            ' instrument and caches it; an ID of 0 or less returns Nothing without a lookup.
            If m_FarmersMarketFoodInstrument Is Nothing AndAlso FarmersMarketFoodInstrumentID > 0 Then m_FarmersMarketFoodInstrument = FarmersMarketFoodInstrument.GetFarmersMarketFoodInstrument(FarmersMarketFoodInstrumentID)
            Return m_FarmersMarketFoodInstrument
        End Get
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Fills a regular participation link. The target's FarmersMarketParticipationID receives this
    ''' row's DelayedSignatureFarmersMarketParticipationID, not its FarmersMarketParticipationID.
    ''' When that value is Nothing, the target keeps what it had.
    ''' </summary>
    Public Sub CopyTo(ByRef FarmersMarketFoodInstrumentParticipation As FarmersMarketFoodInstrumentParticipation)
        With FarmersMarketFoodInstrumentParticipation
            If Me.DelayedSignatureFarmersMarketParticipationID.HasValue Then _
                .FarmersMarketParticipationID = Me.DelayedSignatureFarmersMarketParticipationID.Value
            .FarmersMarketFoodInstrumentID = Me.FarmersMarketFoodInstrumentID
        End With
    End Sub
    ''' <summary>
    ''' Copies the three IDs only; null IDs on this row leave the target's values unchanged. The
    ''' object references are not copied, so new copies carry no parent object.
    ''' </summary>
    Public Sub CopyTo(ByRef DelayedSignatureFMFoodInstrumentFMParticipation As DelayedSignatureFMFoodInstrumentFMParticipation)
        With DelayedSignatureFMFoodInstrumentFMParticipation
            If Me.DelayedSignatureFarmersMarketParticipationID.HasValue Then _
               .DelayedSignatureFarmersMarketParticipationID = Me.DelayedSignatureFarmersMarketParticipationID.Value
            If FarmersMarketParticipationID.HasValue Then _
               .FarmersMarketParticipationID = Me.FarmersMarketParticipationID.Value
            .FarmersMarketFoodInstrumentID = Me.FarmersMarketFoodInstrumentID
        End With
    End Sub
    Public Shared Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByFamilyID(FamilyID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        Return DataServicesFactory.GetFoodDataService().GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByFamilyID(FamilyID)
    End Function
    Public Shared Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByIndividualID(IndividualID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)
        Return DataServicesFactory.GetFoodDataService().GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByIndividualID(IndividualID)
    End Function
    ''' <summary>
    ''' The Boolean result comes from the data service as returned.
    ''' </summary>
    Public Shared Function DeleteDSFMParticipationstoFMFIs(DsFMPartToFMFIs As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)) As Boolean
        Return DataServicesFactory.GetFoodDataService().DeleteDSFMParticipationstoFMFIs(DsFMPartToFMFIs)
    End Function
    Public Shared Function SaveOrUpdateDelayedSignatureFMParticipationToFMFIs(DsFMPtoFMFIList As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)) As Boolean
        Return DataServicesFactory.GetFoodDataService().SaveOrUpdateDelayedSignatureFMParticipationToFMFIs(DsFMPtoFMFIList)
    End Function
    ''' <summary>
    ''' All work is done by the data service; FICreationStatusID and the three lists are passed
    ''' through unchanged.
    ''' </summary>
    Public Shared Sub ProcessFarmersMarketFoodInstrumentsDelayedSignatures(FamilyID As Integer, FICreationStatusID As Integer, ProvidedDSFMParticipations As List(Of DelayedSignatureFarmersMarketParticipation), ProvidedFMParticipations As List(Of FarmersMarketParticipation), DsFMPartToFMFIs As List(Of DelayedSignatureFMFoodInstrumentFMParticipation))
        DataServicesFactory.GetFoodDataService.ProcessFarmersMarketFoodInstrumentsDelayedSignatures(FamilyID, FICreationStatusID, ProvidedDSFMParticipations, ProvidedFMParticipations, DsFMPartToFMFIs)
    End Sub
    ''' <summary>
    ''' Drops only the object reference on each link; by the setter rule above,
    ''' DelayedSignatureFarmersMarketParticipationID is kept.
    ''' </summary>
    Public Shared Sub ClearDelayedSignatureFarmersMarketParticipations(ByRef DsFMFIParticipations As List(Of DelayedSignatureFMFoodInstrumentFMParticipation))
        For Each P In DsFMFIParticipations
            P.DelayedSignatureFarmersMarketParticipation = Nothing
        Next
    End Sub

#End Region
End Class
