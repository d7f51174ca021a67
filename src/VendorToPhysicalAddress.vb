''' <summary>
''' Links a vendor to an address by holding both integer keys, the optionally loaded Vendor and
''' Address objects, and an EffectiveDate. Assigning a navigation object runs a fixup that copies
''' that object's ID into the matching key. Assigning a key that disagrees with a loaded object
''' first sets that object to Nothing, so after either setter a key and its loaded object do not
''' disagree. Only the Vendor side also keeps the vendor's VendorToPhysicalAddresses collection in
''' step, moving this link from the old vendor's collection to the new one's; the Address fixup
''' touches only AddressID.
''' </summary>
Public Class VendorToPhysicalAddress : Inherits ModelBase
#Region "Foreign Keys"

	Private m_VendorID as Integer 
	
	<System.Runtime.Serialization.DataMemberAttribute()> _ 
	Public Overridable Property VendorID as Integer
		Get
			Return m_VendorID
		End Get
		Set(value as Integer)
			If Not Object.Equals(m_VendorID, value) Then		
				' Example: with Vendor loaded as ID 4, setting VendorID to 9 first sets Vendor to
				' Nothing, which through FixupVendor removes this link from vendor 4's collection,
				' and then stores 9.
				If Not Me.Vendor Is Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
					Me.Vendor = Nothing
				End If
				
				m_VendorID = value
			End If
		End Set
	End Property	

#End Region

#Region "Data"
		
	Private _EffectiveDate as Date
	<System.Runtime.Serialization.DataMemberAttribute()> _ 
	Public Overridable Property EffectiveDate as Date
		Get
			Return _EffectiveDate
		End Get
		Set(value as Date)
			_EffectiveDate = value	
		End Set
	End Property
#End Region

#Region "Foreign Keys"

	Private m_AddressID as Integer 
	
	<System.Runtime.Serialization.DataMemberAttribute()> _ 
	Public Overridable Property AddressID as Integer
		Get
			Return m_AddressID
		End Get
		Set(value as Integer)
			If Not Object.Equals(m_AddressID, value) Then		
				If Not Me.Address Is Nothing AndAlso Not Object.Equals(Me.Address.ID, value) Then
					Me.Address = Nothing
				End If
				
				m_AddressID = value
			End If
		End Set
	End Property	

#End Region

#Region "Navigations"

	Private m_Address as Address
	Public Overridable Property Address as Address 
		Get
			Return m_Address 
		End Get
		Set(value as Address)
		
			If Not (m_Address Is value) Then
				Dim previousValue As Address = Me.m_Address
				m_Address = value
				FixupAddress(previousValue)
			End If 
			
		End Set
	End Property
	
	Private m_Vendor as Vendor
	Public Overridable Property Vendor as Vendor 
		Get
			Return m_Vendor 
		End Get
		Set(value as Vendor)
		
			If Not (m_Vendor Is value) Then
				Dim previousValue As Vendor = Me.m_Vendor
				m_Vendor = value
				FixupVendor(previousValue)
			End If 
			
		End Set
	End Property
	
#End Region

#Region "Association Fixup"

	Private Sub FixupAddress(previousValue as Address) 
	   
	   If Not Me.Address Is Nothing Then
			If Not Object.Equals(AddressID, Me.Address.ID) Then
				AddressID = Me.Address.ID
			End If
		
	   End If
	   
	End Sub
	
	Private Sub FixupVendor(previousValue as Vendor) 
	   If (Not previousValue Is Nothing AndAlso previousValue.VendorToPhysicalAddresses.Contains(Me)) Then
			previousValue.VendorToPhysicalAddresses.Remove(Me)
	   End If
	   
	   If Not Me.Vendor Is Nothing Then
			' The Contains guard means running this fixup again for the same vendor adds no second
			' entry for this link.
			If Not Me.Vendor.VendorToPhysicalAddresses.Contains(Me) Then
				Me.Vendor.VendorToPhysicalAddresses.Add(Me)
			End If
		   
			If Not Object.Equals(VendorID, Me.Vendor.ID) Then
				VendorID = Me.Vendor.ID
			End If
		
	   End If
	   
	End Sub
	
#End Region

 End Class
