' Holds one outreach campaign as a serializable data contract: its name, description, three dates,
' costs, manager name and three figures that are not serialized. Two child collections, activities
' and locations, are created on first read as FixupCollection instances. Their CollectionChanged
' handlers keep each child's OutreachCampaign reference pointing back at the campaign that holds
' it. The shared find and save methods hold no state. Each call gets the inventory data service
' from DataServicesFactory and passes its argument straight through.
Imports System.Runtime.Serialization
Imports System.Collections.Specialized
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
<DataContract>
Public Class OutreachCampaign
    Inherits ModelBase

    ''' <summary>
    ''' All three dates start at Date.MinValue, the same value a Date field holds by default, so an
    ''' unset date reads as MinValue rather than Nothing.
    ''' </summary>
    Public Sub New()
        StartDate = Date.MinValue
        EndDate = Date.MinValue
        FalloffDate = Date.MinValue
    End Sub

#Region " Primitive Properties "
    <DataMember>
    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Name As String
    <DataMember>
    Public Overridable Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _Description As String
    <DataMember>
    Public Overridable Property StartDate() As Date
        Get
            Return _StartDate
        End Get
        Set(ByVal value As Date)
            _StartDate = value
        End Set
    End Property
    Private _StartDate As Date
    <DataMember>
    Public Overridable Property EndDate() As Date
        Get
            Return _EndDate
        End Get
        Set(ByVal value As Date)
            _EndDate = value
        End Set
    End Property
    Private _EndDate As Date
    <DataMember>
    Public Overridable Property FalloffDate() As Date
        Get
            Return _FalloffDate
        End Get
        Set(ByVal value As Date)
            _FalloffDate = value
        End Set
    End Property
    Private _FalloffDate As Date
    <DataMember>
    Public Overridable Property BudgetedCost() As Decimal
        Get
            Return _BudgetedCost
        End Get
        Set(ByVal value As Decimal)
            _BudgetedCost = value
        End Set
    End Property
    Private _BudgetedCost As Decimal
    <DataMember>
    Public Overridable Property ActualCost() As Decimal
        Get
            Return _ActualCost
        End Get
        Set(ByVal value As Decimal)
            _ActualCost = value
        End Set
    End Property
    Private _ActualCost As Decimal
    <DataMember>
    Public Overridable Property ManagerName() As String
        Get
            Return _ManagerName
        End Get
        Set(ByVal value As String)
            _ManagerName = value
        End Set
    End Property
    Private _ManagerName As String
    ''' <summary>
    ''' PercentageOfChange, CostPerFamily and NumberOfFamilies have no DataMember attribute, so
    ''' DataContractSerializer skips them. On an instance that arrived through serialization they
    ''' read 0 until code sets them.
    ''' </summary>
    Public Overridable Property PercentageOfChange() As Decimal
        Get
            Return _PercentageOfChange
        End Get
        Set(ByVal value As Decimal)
            _PercentageOfChange = value
        End Set
    End Property
    Private _PercentageOfChange As Decimal
    Public Overridable Property CostPerFamily() As Decimal
        Get
            Return _CostPerFamily
        End Get
        Set(ByVal value As Decimal)
            _CostPerFamily = value
        End Set
    End Property
    Private _CostPerFamily As Decimal
    Public Overridable Property NumberOfFamilies() As Integer
        Get
            Return _NumberOfFamilies
        End Get
        Set(ByVal value As Integer)
            _NumberOfFamilies = value
        End Set
    End Property
    Private _NumberOfFamilies As Integer
#End Region

#Region " Navigation Properties "
    ''' <summary>
    ''' The getter never returns Nothing. On first read it builds a FixupCollection and hooks
    ''' FixupOutreachCampaignActivities to it, so each Add or Remove through the returned collection
    ''' updates the child's back-reference.
    ''' </summary>
    <DataMember>
    Public Overridable Property OutreachCampaignActivities() As ICollection(Of OutreachCampaignActivity)
        Get
            If (_outreachCampaignActivities Is Nothing) Then
                Dim newCollection = New FixupCollection(Of OutreachCampaignActivity)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupOutreachCampaignActivities
                _outreachCampaignActivities = newCollection
            End If
            Return _outreachCampaignActivities
        End Get
        Set(ByVal value As ICollection(Of OutreachCampaignActivity))
            ' Reassigning the same instance is a no-op, so its handler is not detached and
            ' attached again. The old collection loses the handler, so later edits to it no longer
            ' touch its items. Only a FixupCollection gets the handler: a plain List is stored as
            ' is and adds to it set nothing. Items already inside the new collection are not fixed
            ' up, because only changes made after assignment raise events. Assigning Nothing makes
            ' the next read create a fresh empty collection.
            If (Not Object.ReferenceEquals(_outreachCampaignActivities, value)) Then
                Dim previousValue = TryCast(_outreachCampaignActivities, FixupCollection(Of OutreachCampaignActivity))
                If (previousValue IsNot Nothing) Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupOutreachCampaignActivities
                End If
                _outreachCampaignActivities = value
                Dim newValue = TryCast(value, FixupCollection(Of OutreachCampaignActivity))
                If (newValue IsNot Nothing) Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupOutreachCampaignActivities
                End If
            End If
        End Set
    End Property
    Private _outreachCampaignActivities As ICollection(Of OutreachCampaignActivity)
    ''' <summary>
    ''' Follows the same lazy-create and rehook pattern as OutreachCampaignActivities, with
    ''' FixupOutreachCampaignToLocations as the handler.
    ''' </summary>
    <DataMember>
    Public Overridable Property OutreachCampaignToLocations() As ICollection(Of OutreachCampaignToLocation)
        Get
            If (_OutreachCampaignToLocations Is Nothing) Then
                Dim newCollection = New FixupCollection(Of OutreachCampaignToLocation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupOutreachCampaignToLocations
                _OutreachCampaignToLocations = newCollection
            End If
            Return _OutreachCampaignToLocations
        End Get
        Set(ByVal value As ICollection(Of OutreachCampaignToLocation))
            If (Not Object.ReferenceEquals(_OutreachCampaignToLocations, value)) Then
                Dim previousValue = TryCast(_OutreachCampaignToLocations, FixupCollection(Of OutreachCampaignToLocation))
                If (previousValue IsNot Nothing) Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupOutreachCampaignToLocations
                End If
                _OutreachCampaignToLocations = value
                Dim newValue = TryCast(value, FixupCollection(Of OutreachCampaignToLocation))
                If (newValue IsNot Nothing) Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupOutreachCampaignToLocations
                End If
            End If
        End Set
    End Property
    Private _OutreachCampaignToLocations As ICollection(Of OutreachCampaignToLocation)
#End Region

#Region " Fixup "
    ''' <summary>
    ''' Added items always point at this campaign. A removed item is cleared only if it still points
    ''' here, so moving an item does not orphan it. For example, if an activity is added to campaign
    ''' B and then removed from campaign A, its reference is already B, the check fails, and B is
    ''' kept.
    ''' </summary>
    Private Sub FixupOutreachCampaignActivities(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If (e.NewItems IsNot Nothing) Then
            For Each item As OutreachCampaignActivity In e.NewItems
                item.OutreachCampaign = Me
            Next

        End If
        If (e.OldItems IsNot Nothing) Then
            For Each item As OutreachCampaignActivity In e.OldItems
                If Object.ReferenceEquals(item.OutreachCampaign, Me) Then
                    item.OutreachCampaign = Nothing
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Applies the same rule to location links: adds set OutreachCampaign to Me, and removals clear
    ''' it only when it still references this campaign.
    ''' </summary>
    Private Sub FixupOutreachCampaignToLocations(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If (e.NewItems IsNot Nothing) Then
            For Each item As OutreachCampaignToLocation In e.NewItems
                item.OutreachCampaign = Me
            Next

        End If
        If (e.OldItems IsNot Nothing) Then
            For Each item As OutreachCampaignToLocation In e.OldItems
                If Object.ReferenceEquals(item.OutreachCampaign, Me) Then
                    item.OutreachCampaign = Nothing
                End If
            Next

        End If
    End Sub
#End Region

#Region " Commands "
#End Region

#Region " Find Methods "
    ''' <summary>
    ''' Each find method fetches the inventory data service anew and returns its result unchanged.
    ''' Empty results, missing IDs and failures are whatever that service produces.
    ''' </summary>
    Public Shared Function GetValidOutreachCampaigns(ByVal CurrentClinicID As Integer) As List(Of OutreachCampaign)
        Return DataServicesFactory.GetInventoryDataservice().GetValidOutreachCampaigns(CurrentClinicID)
    End Function

    Public Shared Function GetOutreachCampaignByID(ByVal OutreachCampaignID As Integer) As OutreachCampaign
        Return DataServicesFactory.GetInventoryDataservice().GetOutreachCampaignByID(OutreachCampaignID)
    End Function

    Public Shared Function SearchOutreachCampaigns(ByVal SearchCriteria As OutreachCampaignSearchCriteria) As List(Of OutreachCampaign)
        Return DataServicesFactory.GetInventoryDataservice().SearchOutreachCampaigns(SearchCriteria)
    End Function

    ''' <summary>
    ''' Returns the object the service hands back rather than the argument itself. Callers that keep
    ''' using the argument see no changes the service made to its copy.
    ''' </summary>
    Public Shared Function Save(ByVal OutreachCampaign As OutreachCampaign) As OutreachCampaign
        Return DataServicesFactory.GetInventoryDataservice().InsertOrUpdateOutreachCampaign(OutreachCampaign)
    End Function
    Public Shared Function GetOutreachCampaignTotalFamilies(ByVal OutreachCampaignID As Integer) As List(Of OutreachCampaignStatisticResult)
        Return DataServicesFactory.GetInventoryDataservice().GetOutreachCampaignTotalFamilies(OutreachCampaignID)
    End Function
    ''' <summary>
    ''' Takes a date rather than a campaign ID and forwards it unchanged, so filtering
    ''' certifications by that start date happens entirely in the service.
    ''' </summary>
    Public Shared Function GetCertificationsBeforeOutreachCampaign(ByVal OutreachCampaignStarteDate As Date) As List(Of Certification)
        Return DataServicesFactory.GetInventoryDataservice().GetCertificationsBeforeOutreachCampaign(OutreachCampaignStarteDate)
    End Function
#End Region
End Class
