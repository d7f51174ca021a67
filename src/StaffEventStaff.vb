' Assigns a staff member, in a given role, to a staff event. The navigation properties for the
' event, creator and last modifier keep both sides in step through Fixup methods. Each Fixup
' removes this record from the previous object's collection, adds it to the new one, and copies
' the new object's ID into the matching ID property.
Imports System.Runtime.Serialization

<DataContract()>
Public Class StaffEventStaff
	Inherits ModelBase
#Region "Properties"
	<DataMember()>
	Public Property StaffEventID As Integer

	<DataMember()>
	Public Property WICStaffID As Integer

	Private _ctStaffRoleCodeID As Integer
	<DataMember()>
	Public Overridable Property ctStaffRoleCodeID() As Integer
		Get
			Return Me._ctStaffRoleCodeID
		End Get
		Set(ByVal value As Integer)
			' Changing the role ID clears a loaded role object whose ID no longer matches, so the
			' object and the ID cannot disagree. Assigning the same value does nothing.
			If (Not Object.Equals(Me._ctStaffRoleCodeID, value)) Then
				If (Me.ctStaffRoleCode IsNot Nothing AndAlso Not Object.Equals(Me.ctStaffRoleCode.ID, value)) Then
					Me.ctStaffRoleCode = Nothing
				End If
				Me._ctStaffRoleCodeID = value
			End If
		End Set
	End Property
	Dim m_WICStaff As WICStaff
	Public Property WICStaff As WICStaff
		Get
			' WICStaff is loaded through AppointmentModule only for a nonzero WICStaffID with
			' nothing cached. Once cached, it is not reloaded if the ID changes.
			If WICStaffID <> Nothing AndAlso m_WICStaff Is Nothing Then
				m_WICStaff = AppointmentModule.GetWICStaff(WICStaffID)
			End If

			Return m_WICStaff
		End Get
		Set(value As WICStaff)
			m_WICStaff = value
			If m_WICStaff IsNot Nothing Then
				WICStaffID = m_WICStaff.ID
			End If
		End Set
	End Property

	Private _ctStaffRoleCode As Lookup.StaffRoleCode
	Public Overridable Property ctStaffRoleCode() As Lookup.StaffRoleCode
		Get
			Return Me._ctStaffRoleCode
		End Get
		Set(ByVal value As Lookup.StaffRoleCode)
			' The role object is replaced only when a different instance is assigned. Unlike the
			' role ID setter, it does not write back to ctStaffRoleCodeID.
			If Not Object.ReferenceEquals(Me._ctStaffRoleCode, value) Then
				Dim previousValue As Lookup.StaffRoleCode = Me._ctStaffRoleCode
				Me._ctStaffRoleCode = value
			End If
		End Set
	End Property


	Private _AppUser As WICStaff
	Public Overridable Property AppUser() As WICStaff
		Get
			Return Me._AppUser
		End Get
		Set(ByVal value As WICStaff)
			' Reassigning the same instance is skipped, which keeps Fixup from adding or removing
			' this record again.
			If Not Object.ReferenceEquals(Me._AppUser, value) Then
				Dim previousValue As WICStaff = Me._AppUser
				Me._AppUser = value
				Me.FixupAppUser(previousValue)
			End If
		End Set
	End Property

	Private _AppUser1 As WICStaff
	Public Overridable Property AppUser1() As WICStaff
		Get
			Return Me._AppUser1
		End Get
		Set(ByVal value As WICStaff)
			If Not Object.ReferenceEquals(Me._AppUser1, value) Then
				Dim previousValue As WICStaff = Me._AppUser1
				Me._AppUser1 = value
				Me.FixupAppUser1(previousValue)
			End If
		End Set
	End Property

	Private _StaffEvent As StaffEvent
	<DataMember()>
	Public Overridable Property StaffEvent() As StaffEvent
		Get
			Return Me._StaffEvent
		End Get
		Set(ByVal value As StaffEvent)
			If Not Object.ReferenceEquals(Me._StaffEvent, value) Then
				Dim previousValue As StaffEvent = Me._StaffEvent
				Me._StaffEvent = value
				Me.FixupStaffEvent(previousValue)
			End If
		End Set
	End Property

	''' <summary>
	''' Keeps the creator's StaffEventStaffs collection in step with AppUser. Setting Nothing only
	''' removes this record from the old creator and leaves CreatedByAppUserID unchanged.
	''' </summary>
	Private Sub FixupAppUser(ByVal previousValue As WICStaff)
		If previousValue IsNot Nothing AndAlso previousValue.StaffEventStaffs.Contains(Me) Then
			previousValue.StaffEventStaffs.Remove(Me)
		End If
		If Me.AppUser IsNot Nothing Then
			If Not Me.AppUser.StaffEventStaffs.Contains(Me) Then
				Me.AppUser.StaffEventStaffs.Add(Me)
			End If
			' The Equals check writes CreatedByAppUserID only when it differs from the new
			' creator's ID.
			If (Not Object.Equals(Me.CreatedByAppUserID, Me.AppUser.ID)) Then
				Me.CreatedByAppUserID = Me.AppUser.ID
			End If
		End If
	End Sub

	''' <summary>
	''' Does the same as FixupAppUser, but for the last modifier, using the StaffEventStaffs1
	''' collection and LastModifiedByAppUserID.
	''' </summary>
	Private Sub FixupAppUser1(ByVal previousValue As WICStaff)
		If previousValue IsNot Nothing AndAlso previousValue.StaffEventStaffs1.Contains(Me) Then
			previousValue.StaffEventStaffs1.Remove(Me)
		End If
		If Me.AppUser1 IsNot Nothing Then
			If Not Me.AppUser1.StaffEventStaffs1.Contains(Me) Then
				Me.AppUser1.StaffEventStaffs1.Add(Me)
			End If
			If (Not Object.Equals(Me.LastModifiedByAppUserID, Me.AppUser1.ID)) Then
				Me.LastModifiedByAppUserID = Me.AppUser1.ID
			End If
		End If
	End Sub

	''' <summary>
	''' Moves this record from the old event's StaffEventStaffs to the new event's and updates
	''' StaffEventID. The Contains checks stop the same record from being added twice.
	''' </summary>
	Private Sub FixupStaffEvent(ByVal previousValue As StaffEvent)
		If previousValue IsNot Nothing AndAlso previousValue.StaffEventStaffs.Contains(Me) Then
			previousValue.StaffEventStaffs.Remove(Me)
		End If

		If Me.StaffEvent IsNot Nothing Then
			If Not Me.StaffEvent.StaffEventStaffs.Contains(Me) Then
				Me.StaffEvent.StaffEventStaffs.Add(Me)
			End If
			If (Not Object.Equals(Me.StaffEventID, Me.StaffEvent.ID)) Then
				Me.StaffEventID = Me.StaffEvent.ID
			End If
		End If
	End Sub

#End Region


End Class
