' Serializable record of one individual's farmers market participation in a redemption period,
' with its classification, priority and flags. It holds the links to its food instruments through
' FarmersMarketFoodInstrumentParticipation rows. SaveFMParticipations inserts a batch and writes
' the new IDs back onto the objects.
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization

<DataContract()>
Public Class FarmersMarketParticipation
    Inherits ModelBase

#Region "Properties"

    <DataMember()> _
    Public Property FarmersMarketRedemptionPeriodID As Integer

    <DataMember()> _
    Public Property IndividualID As Integer

    <DataMember()> _
    Public Property ClinicID As Integer

    <DataMember()> _
    Public Property FoodClassificationID As Integer

    <DataMember()> _
    Public Property FamilyCountyID As Integer

    <DataMember()> _
    Public Property PriorityLevelID As Integer

    <DataMember()> _
    Public Property IsMigrant As Boolean

    <DataMember()> _
    Public Property IsMedicaid As Boolean

    <DataMember()> _
    Public Property IsMilitary As Boolean

    <DataMember()> _
    Public Property IsFoster As Boolean

    <DataMember()> _
    Public Property IsDeleted As Boolean

    <DataMember()> _
    Public Property FarmersMarketRedemptionPeriod As FarmersMarketRedemptionPeriod


    ''' <summary>
    ''' Initialized inline, so a constructed object starts with an empty collection instead of
    ''' Nothing.
    ''' </summary>
    <DataMember()> _
    Public Property ParticipationToFarmersMarketFoodInstruments As New ObservableCollection(Of FarmersMarketFoodInstrumentParticipation)
#End Region

    ''' <summary>
    ''' The data service returns one ID per inserted item in input order, and ID i is written to
    ''' item i. For example, three items with returned IDs {101, 102, 103} give item 0 ID 101. An
    ''' empty result changes nothing. The returned list must not be longer than the input.
    ''' </summary>
    Public Shared Sub SaveFMParticipations(ByVal FMParticipations As List(Of FarmersMarketParticipation))
        Dim fmpIDs As New List(Of Integer)
        fmpIDs = DataServicesFactory.GetFoodDataService().InsertFMParticipations(FMParticipations)
        If fmpIDs.Count > 0 Then
            For i As Integer = 0 To fmpIDs.Count - 1
                FMParticipations(i).ID = fmpIDs(i)
            Next
        End If
    End Sub
End Class
