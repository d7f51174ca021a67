Imports System.Collections.Specialized

Public Class PeerGroupCriteriaSetting
    Inherits ModelBase
	    ''' <summary>
	    ''' Each criterion has an Active flag and a nullable Priority. IsActive and
	    ''' GeographicAreaActive are Boolean?, so they can be unset as well as True or False; the
	    ''' other flags default to False.
	    ''' </summary>
	    Public Overridable Property IsActive As Boolean?
	    Public Overridable Property EffectiveDate As Date?
	    Public Overridable Property PopulationCenterActive As Boolean
	    Public Overridable Property PopulationCenterPriority As Integer?
	    Public Overridable Property GeographicAreaActive As Boolean?
	    Public Overridable Property GeographicAreaPriority As Integer?
	    Public Overridable Property SalesVolumeActive As Boolean
	    Public Overridable Property SalesVolumePriority As Integer?
	    Public Overridable Property WICSalesActive As Boolean
	    Public Overridable Property WICSalesPriority As Integer?
	    Public Overridable Property NumberOfRegistersActive As Boolean
	    Public Overridable Property NumberOfRegistersPriority As Integer?
	    Public Overridable Property NumberOfFulltimeEmployeesActive As Boolean
	    Public Overridable Property NumberOfFulltimeEmployeesPriority As Integer?
	    Public Overridable Property NumberOfParttimeEmployeesActive As Boolean
	    Public Overridable Property NumberOfParttimeEmployeesPriority As Integer?
	    Public Overridable Property SquareFootageActive As Boolean
	    Public Overridable Property SquareFootagePriority As Integer?
	    Public Overridable Property StoreTypeActive As Boolean
	    Public Overridable Property StoreTypePriority As Integer?
	    Public Overridable Property HasScannersActive As Boolean
	    Public Overridable Property HasScannerPriority As Integer?
	    Public Overridable Property HasWICScannersActive As Boolean
	    Public Overridable Property HasWICScannersPriority As Integer?
	    Public Overridable Property Above50PercentActive As Boolean
	    Public Overridable Property Above50PercentPriority As Integer?
	    Public Overridable Property UniqueParticipantsServedActive As Boolean
	    Public Overridable Property UniqueParticipantsServedPriority As Integer?
	    Public Overridable Property SNAPSalesActive As Boolean
	    Public Overridable Property SNAPSalesPriority As Integer?
	    Public Overridable Property PreviouslyAuthorizedActive As Boolean
	    Public Overridable Property PreviouslyAuthorizedPriority As Integer?

		Public Overridable Property PeerGroupCriterias As ICollection(Of PeerGroupCriteria)
			Get
				' The collection is created lazily, so reading the property always returns a
				' collection. Even after the setter stores Nothing, the next read builds a fresh,
				' wired collection.
				If _PeerGroupCriterias Is Nothing Then
					Dim newCollection As New FixupCollection(Of PeerGroupCriteria)
					AddHandler newCollection.CollectionChanged, AddressOf FixupPeerGroupCriterias
					_PeerGroupCriterias = newCollection
				End If
				Return _PeerGroupCriterias
			End Get
			Set(value As ICollection(Of PeerGroupCriteria))
				' Reassigning the same instance is skipped, so the handler is neither detached nor
				' attached twice.
				If _PeerGroupCriterias IsNot value Then
					' TryCast is used because any ICollection may be assigned. Only a
					' FixupCollection gets the handler, so items added to a plain collection never
					' get their back-reference set.
					Dim previousValue = TryCast(_PeerGroupCriterias, FixupCollection(Of PeerGroupCriteria))
					If previousValue IsNot Nothing Then
						' The handler is detached so that later changes to the replaced collection
						' no longer rewrite its items' PeerGroupCriteriaSetting.
						RemoveHandler previousValue.CollectionChanged, AddressOf FixupPeerGroupCriterias
					End If
					_PeerGroupCriterias = value
					Dim newValue = TryCast(value, FixupCollection(Of PeerGroupCriteria))
					If newValue IsNot Nothing Then
						AddHandler newValue.CollectionChanged, AddressOf FixupPeerGroupCriterias
					End If
				End If
			End Set
		End Property
		Private _PeerGroupCriterias As ICollection(Of PeerGroupCriteria)

		''' <summary>
		''' Keeps each item's PeerGroupCriteriaSetting back-reference in step with its membership in
		''' this object's collection.
		''' </summary>
		Private Sub FixupPeerGroupCriterias(sender As Object, e As NotifyCollectionChangedEventArgs)
			If e.NewItems IsNot Nothing Then
				For Each item As PeerGroupCriteria In e.NewItems
					item.PeerGroupCriteriaSetting = Me
				Next
			End If

			If e.OldItems IsNot Nothing Then
				For Each item As PeerGroupCriteria In e.OldItems
					' The reference is cleared only if it still points here. If item A was added
					' to setting S2 and later removed from this setting's collection, A keeps S2.
					If ReferenceEquals(item.PeerGroupCriteriaSetting, Me) Then
						item.PeerGroupCriteriaSetting = Nothing
					End If
				Next
			End If
		End Sub

    ''' <summary>
    ''' Saves the current record using the vendor dataservice.
    ''' The only reason to have this method is so that calling dataservices can call 
    ''' obj.Save in lieu of obj.vendor.Save.
    ''' </summary>
    Public Sub Save()
        ' The insert call returns a separate object, and only its ID is copied back; any other
        ' values it carries are not applied to this instance.
        Dim peer = DataServicesFactory.GetVendorDataservice().InsertPeerGroupCriteriaSetting(Me)
        Me.ID = peer.ID
    End Sub
    '''<summary>
    ''' Gets the active peer group criteria setting
    '''</summary>
    Public Function GetActiveSettings() As PeerGroupCriteriaSetting
        ' Reads none of this object's state; the result comes entirely from the vendor data
        ' service, so any instance returns the same lookup.
        Dim peerGroupSetting = DataServicesFactory.GetVendorDataservice.GetActivePeerGroupCriteriaSettings
        Return peerGroupSetting
    End Function
    ''' <summary>
    ''' Gets the peer group criteria setting assigned to the given ID
    ''' </summary>
    Public Function GetAssignedSettings(ByVal _ID As Integer) As PeerGroupCriteriaSetting
        ' The given ID is passed straight to the data service, without reference to this
        ' instance's own ID.
        Dim peerGroupAssignedSetting = DataServicesFactory.GetVendorDataservice.GetAssignedPeerGroupCriteriaSettings(_ID)
        Return peerGroupAssignedSetting
    End Function
End Class
