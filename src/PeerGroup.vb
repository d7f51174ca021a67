''' <summary>
''' Represents a peer group and acts as a gateway to the vendor data service for loading, saving,
''' counting and deleting groups and their criteria. The criteria collection is created lazily as a
''' FixupCollection. Its CollectionChanged handler points each added PeerGroupCriteria back at this
''' group, and PeerGroupCriteria does the reverse from its side, so either end can be edited.
''' Several list methods read SystemConfiguration.Current to drop the group whose ID equals
''' HiddenMARPeerGroupID, one of them only when IsDedicatedAbove50PctPeerGroup is on.
''' </summary>
Public Class PeerGroup
    Inherits Tormevo.Model.ModelBase

    Private _Name As String
    Private _IsDeleted As Boolean
    Private _Inactive As Boolean
    Private _Score As Integer
    Private _PeerGroupCriterias As ICollection(Of PeerGroupCriteria)

    Public Overridable Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Overridable Property IsDeleted As Boolean
        Get
            Return _IsDeleted
        End Get
        Set(value As Boolean)
            _IsDeleted = value
        End Set
    End Property

    Public Overridable Property Inactive As Boolean
        Get
            Return _Inactive
        End Get
        Set(value As Boolean)
            _Inactive = value
        End Set
    End Property

    Public Overridable Property Score As Integer
        Get
            Return _Score
        End Get
        Set(value As Integer)
            _Score = value
        End Set
    End Property

    Public Overridable Property PeerGroupCriterias As ICollection(Of PeerGroupCriteria)
        Get
            ' The first read creates the collection and hooks FixupPeerGroupCriterias, so items
            ' added through this property get their back-reference set; later reads return the
            ' same instance.
            If _PeerGroupCriterias Is Nothing Then
                Dim newCollection As New FixupCollection(Of PeerGroupCriteria)
                AddHandler newCollection.CollectionChanged, AddressOf FixupPeerGroupCriterias
                _PeerGroupCriterias = newCollection
            End If
            Return _PeerGroupCriterias
        End Get
        Set(value As ICollection(Of PeerGroupCriteria))
            ' Replacing the collection moves the handler from the old FixupCollection to the new
            ' one, but items already in either collection are not re-pointed. A collection of any
            ' other ICollection type gets no handler, so adding to it leaves each item's PeerGroup
            ' unchanged.
            If Not ReferenceEquals(_PeerGroupCriterias, value) Then
                Dim previousValue As FixupCollection(Of PeerGroupCriteria) = TryCast(_PeerGroupCriterias, FixupCollection(Of PeerGroupCriteria))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupPeerGroupCriterias
                End If
                _PeerGroupCriterias = value
                Dim newValue As FixupCollection(Of PeerGroupCriteria) = TryCast(value, FixupCollection(Of PeerGroupCriteria))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupPeerGroupCriterias
                End If
            End If
        End Set
    End Property

    Private Sub FixupPeerGroupAssignments(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As PeerGroupAssignment In e.NewItems
                item.PeerGroup = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As PeerGroupAssignment In e.OldItems
                If ReferenceEquals(item.PeerGroup, Me) Then
                    item.PeerGroup = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adding criterion C sets C.PeerGroup to this group. C's setter then runs FixupPeerGroup,
    ''' which finds C already here and only copies this group's ID into C.PeerGroupID. When C's own
    ''' setter is what added it here, this assignment hits the setter's ReferenceEquals guard, which
    ''' ends the loop.
    ''' </summary>
    Private Sub FixupPeerGroupCriterias(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As PeerGroupCriteria In e.NewItems
                item.PeerGroup = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As PeerGroupCriteria In e.OldItems
                ' A removed item is detached only if it still points here, so when a criterion
                ' moves from group A to B, A's removal event leaves its new reference to B alone.
                If ReferenceEquals(item.PeerGroup, Me) Then
                    item.PeerGroup = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Save, DuplicateCheck and DeletePeerGroup read only their arguments, not this instance's
    ''' fields, and return whatever the vendor data service returns.
    ''' </summary>
    Public Function Save(_Group As PeerGroup, _GroupCriteria As PeerGroupCriteria) As Integer
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdatePeerGroup(_Group, _GroupCriteria)
    End Function

    Public Function DuplicateCheck(_Name As String) As Boolean
        Return DataServicesFactory.GetVendorDataservice.DuplicatePeerGroupCheck(_Name)
    End Function

    Public Function DeletePeerGroup(_PeerGroup As PeerGroup) As Boolean
        Return DataServicesFactory.GetVendorDataservice.DeletePeerGroup(_PeerGroup)
    End Function

    ''' <summary>
    ''' Filters only when IsDedicatedAbove50PctPeerGroup is on; otherwise the list from
    ''' GetAllPeerGroups is returned as is. With groups 1, 2 and 3, HiddenMARPeerGroupID = 3 and the
    ''' flag on, the result is 1 and 2; with the flag off it is 1, 2 and 3.
    ''' </summary>
    Public Shared Function GetPeerGroupsExcludingMARIf() As List(Of PeerGroup)
        Dim _currentGroupings = GetAllPeerGroups()

        If SystemConfiguration.Current.IsDedicatedAbove50PctPeerGroup Then
            Return (From _p In _currentGroupings
                    Where _p.ID <> SystemConfiguration.Current.HiddenMARPeerGroupID).ToList
        End If

        Return _currentGroupings
    End Function

    ''' <summary>
    ''' Unlike GetPeerGroupsExcludingMARIf, this drops the HiddenMARPeerGroupID group whatever the
    ''' flag says and returns a new list.
    ''' </summary>
    Public Shared Function GetPeerGroupsExcludingMAR() As List(Of PeerGroup)
        Dim _currentGroupings = GetAllPeerGroups()

        Return (From _p In _currentGroupings
                Where _p.ID <> SystemConfiguration.Current.HiddenMARPeerGroupID).ToList

    End Function

    ''' <summary>
    ''' With the flag on, returns DedicatedAbove50PctPeerGroupID rather than the hidden ID that the
    ''' list filters compare against.
    ''' </summary>
    Public Shared Function GetMARPeerGroupID() As Integer

        If SystemConfiguration.Current.IsDedicatedAbove50PctPeerGroup Then
            Return SystemConfiguration.Current.DedicatedAbove50PctPeerGroupID
        End If

        Return SystemConfiguration.Current.HiddenMARPeerGroupID

    End Function
    Public Shared Function GetAllPeerGroups() As List(Of PeerGroup)
        Return DataServicesFactory.GetVendorDataservice.GetAllPeerGroups()
    End Function
    ''' <summary>
    ''' An instance method that ignores this instance's fields; it applies the same unconditional
    ''' hidden-ID filter as GetPeerGroupsExcludingMAR to the list that includes inactive groups.
    ''' </summary>
    Public Function GetAllPeerGroupsIncludingInactive() As List(Of PeerGroup)
        Dim Groups = DataServicesFactory.GetVendorDataservice.GetAllPeerGroupsIncludingInactive()
        Return (From _p In Groups
                 Where _p.ID <> SystemConfiguration.Current.HiddenMARPeerGroupID).ToList
    End Function

    Public Shared Function GetPeerGroupCount() As Integer
        Return DataServicesFactory.GetVendorDataservice.GetPeerGroupCount()
    End Function

    Public Shared Function GetPeerGroup(PeerGroupID As Integer) As PeerGroup
        Return DataServicesFactory.GetVendorDataservice.GetPeerGroup(PeerGroupID)
    End Function

    Public Function GetCriteria(_ID As Integer) As PeerGroupCriteria
        Return DataServicesFactory.GetVendorDataservice().GetCriteria(_ID)
    End Function


    Public Shared Function GetCriteriaForAllPeerGroups() As List(Of PeerGroupCriteria)
        Return DataServicesFactory.GetVendorDataservice().GetCriteriaForAllPeerGroups()
    End Function

    Public Function GetActiveSettings() As PeerGroupCriteriaSetting
        Return DataServicesFactory.GetVendorDataservice.GetActivePeerGroupCriteriaSettings()
    End Function

    Public Shared Function GetVendorCountByPeerGroup(PeerGroupID As Integer) As Integer
        Return DataServicesFactory.GetVendorDataservice.GetVendorCountByPeerGroup(PeerGroupID)
    End Function

    Public Shared Function CheckGeographicAreaForPeerGroup(GeographicAreaID As Integer) As String
        Return DataServicesFactory.GetVendorDataservice.CheckGeographicAreaForPeerGroup(GeographicAreaID)
    End Function

End Class
