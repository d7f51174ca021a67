' Joins a vendor to one of its owners with an ownership percentage and an active flag, and keeps
' both ends of that link consistent in memory. The two integer keys and the two navigation objects
' guard each other. Setting an object runs its fixup, which moves this record from the previous
' object's VendorToVendorOwners collection into the new one's and copies the object's ID into the
' key. Setting a key that disagrees with a loaded object first clears that object. The Vendor and
' VendorOwner sides follow identical rules, and every property is marked for data contract
' serialization.
Imports System.Runtime.Serialization
<DataContract()> _
Public Class VendorToVendorOwner : Inherits ModelBase
#Region "Constructors"

#End Region
#Region "Foreign Keys"

	Private m_VendorID as Integer 
	
	<DataMember()> _ 
	Public Overridable Property VendorID as Integer
		Get
			Return m_VendorID
		End Get
		Set(value as Integer)
			If Not Object.Equals(m_VendorID, value) Then		
				If Not Me.Vendor Is Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
					Me.Vendor = Nothing
				End If
				
				m_VendorID = value
			End If
		End Set
	End Property	

	Private m_VendorOwnerID as Integer 
	
	<DataMember()> _ 
	Public Overridable Property VendorOwnerID as Integer
		Get
			Return m_VendorOwnerID
		End Get
		Set(value as Integer)
			If Not Object.Equals(m_VendorOwnerID, value) Then		
				If Not Me.VendorOwner Is Nothing AndAlso Not Object.Equals(Me.VendorOwner.ID, value) Then
					Me.VendorOwner = Nothing
				End If
				
				m_VendorOwnerID = value
			End If
		End Set
	End Property	

#End Region

#Region "Data"
		
	''' <summary>
	''' Stored as given, with no range check in this class and no check against the other owners'
	''' percentages.
	''' </summary>
	Private _PercentOwned as Integer
	<DataMember()> _ 
	Public Overridable Property PercentOwned as Integer
		Get
			Return _PercentOwned
		End Get
		Set(value as Integer)
			_PercentOwned = value	
		End Set
	End Property
	
	Private _IsActive as Boolean
	<DataMember()> _ 
	Public Overridable Property IsActive as Boolean
		Get
			Return _IsActive
		End Get
		Set(value as Boolean)
			_IsActive = value	
		End Set
	End Property
#End Region

#Region "Custom Properites"

#End Region

#Region "Navigations"

	Private m_Vendor as Vendor
	<DataMember()> _ 
	Public Overridable Property Vendor as Vendor 
		Get
			Return m_Vendor 
		End Get
		Set(value as Vendor)
		
			' Is compares references, so assigning an equal but distinct object still runs the
			' fixup, while reassigning the same instance does nothing.
			If Not (m_Vendor Is value) Then
				Dim previousValue As Vendor = Me.m_Vendor
				m_Vendor = value
				FixupVendor(previousValue)
			End If 
			
		End Set
	End Property
	
	Private m_VendorOwner as VendorOwner
	<DataMember()> _ 
	Public Overridable Property VendorOwner as VendorOwner 
		Get
			Return m_VendorOwner 
		End Get
		Set(value as VendorOwner)
		
			If Not (m_VendorOwner Is value) Then
				Dim previousValue As VendorOwner = Me.m_VendorOwner
				m_VendorOwner = value
				FixupVendorOwner(previousValue)
			End If 
			
		End Set
	End Property
	
#End Region

#Region "Association Fixup"

	
	Private Sub FixupVendor(previousValue as Vendor) 
	   If (Not previousValue Is Nothing AndAlso previousValue.VendorToVendorOwners.Contains(Me)) Then
			previousValue.VendorToVendorOwners.Remove(Me)
	   End If
	   
	   If Not Me.Vendor Is Nothing Then
			If Not Me.Vendor.VendorToVendorOwners.Contains(Me) Then
				Me.Vendor.VendorToVendorOwners.Add(Me)
			End If
		   
			' In this nested set, the VendorID setter finds Vendor.ID equal to the new value, so
			' it keeps Vendor loaded instead of clearing it.
			If Not Object.Equals(VendorID, Me.Vendor.ID) Then
				VendorID = Me.Vendor.ID
			End If
		
	   End If
	   
	End Sub
	Private Sub FixupVendorOwner(previousValue as VendorOwner) 
	   If (Not previousValue Is Nothing AndAlso previousValue.VendorToVendorOwners.Contains(Me)) Then
			' Example: moving this record from owner A to owner B removes it from A's
			' VendorToVendorOwners here, adds it to B's below, then sets VendorOwnerID to B's ID.
			previousValue.VendorToVendorOwners.Remove(Me)
	   End If
	   
	   If Not Me.VendorOwner Is Nothing Then
			If Not Me.VendorOwner.VendorToVendorOwners.Contains(Me) Then
				Me.VendorOwner.VendorToVendorOwners.Add(Me)
			End If
		   
			If Not Object.Equals(VendorOwnerID, Me.VendorOwner.ID) Then
				VendorOwnerID = Me.VendorOwner.ID
			End If
		
	   End If
	   
	End Sub
	
#End Region

 End Class
