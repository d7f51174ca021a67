' Describes a ZIP code with its city, state, county, coordinates, elevation and population. State
' and County are looked up lazily by StateID and CountyID from the lists in Configuration.Current,
' then cached in their fields. The shared functions only forward to the common data service, which
' looks up ZIP codes by state, by ID or by code.
Imports System.Runtime.Serialization
Imports System.Data.Entity

<Serializable()>
<DataContract()>
Partial Public Class ZipCode
	Inherits ModelBase

#Region " Properties "

	<DataMember()>
	Public Property Code As String
	<DataMember()>
	Public Property City As String
	<DataMember()>
	Public Property StateID As Integer
	<DataMember()>
	Public Property CountyID As Integer
	<DataMember()>
	Public Property Latitude As String
	<DataMember()>
	Public Property Longitude As String
	<DataMember()>
	Public Property Elevation As String
	<DataMember()>
	Public Property Population As Integer

#End Region

#Region " Public Functions and Properties "

	Private m_State As Lookup.State
	<DataMember()>
	Public Property State As Lookup.State
		Get
			' The lookup runs only while nothing is cached, and a state once found is kept even if
			' StateID changes later. For example, after reading the state for ID 5 and then
			' setting StateID to 7, this still returns state 5. No match leaves Nothing, so the
			' lookup repeats on the next get, and SingleOrDefault throws if two states share the
			' ID.
			If m_State Is Nothing Then
				m_State = Configuration.Current.AddressStates.Where(Function(x) x.ID = Me.StateID).SingleOrDefault
			End If
			Return m_State
		End Get
		Set(ByVal value As Lookup.State)
			' Setting Nothing clears the cached state but keeps StateID, so the next get resolves
			' it again from the old ID.
			m_State = value
			If m_State IsNot Nothing Then
				Me.StateID = m_State.ID
			End If
		End Set
	End Property

	Private m_County As County
	<DataMember()>
	Public Property County As County
		Get
			' Follows the same lazy pattern as State. The county is resolved from AddressCounties
			' by CountyID, then kept even if CountyID changes afterwards.
			If m_County Is Nothing Then
				m_County = Configuration.Current.AddressCounties.Where(Function(_c) _c.ID = Me.CountyID).SingleOrDefault
			End If
			Return m_County
		End Get
		Set(ByVal value As County)
			m_County = value
			If value IsNot Nothing Then
				Me.CountyID = value.ID
			End If
		End Set
	End Property

	Public Shared Function GetAllZipcodes() As IList(Of ZipCode)
		Return DataServicesFactory.GetCommonDataservice().GetAllZipcodes()
	End Function

	Public Shared Function GetZipCodesByID(ByVal zipCodeIDs As List(Of Integer)) As Dictionary(Of Integer, String)
		Return DataServicesFactory.GetCommonDataservice().GetZipCodesByID(zipCodeIDs)

	End Function
	''' <summary>
	''' Wraps the single state ID in a list, so it goes through the same service call as the list
	''' overload.
	''' </summary>
	Public Shared Function GetAllZipcodes(ByVal StateID As Integer) As IList(Of ZipCode)
		Dim StateIDs As New List(Of Integer)
		StateIDs.Add(StateID)
		Return DataServicesFactory.GetCommonDataservice().GetAllZipCodesByStateIDs(StateIDs)
	End Function

	Public Shared Function GetAllZipcodes(ByVal StateIDs As List(Of Integer)) As IList(Of ZipCode)
		Return DataServicesFactory.GetCommonDataservice().GetAllZipCodesByStateIDs(StateIDs)
    End Function

	Public Shared Function GetStateZipcodes(ByVal StateID As Integer) As List(Of ZipCode)
		' ToList turns the service's result into a List for callers.
		Return DataServicesFactory.GetCommonDataservice().GetStateZipcodes(StateID).ToList

	End Function

	Public Shared Function GetStateZipcodesLatestUpdate(ByVal StateID As Integer) As Date
		Return DataServicesFactory.GetCommonDataservice().GetStateZipcodesLatestUpdate(StateID)

	End Function

	''' <summary>
	''' Returns a dictionary keyed by ZIP code string with integer values, the opposite shape to
	''' GetZipCodesByID.
	''' </summary>
	Public Shared Function GetIDsByZipCode(ByVal zipCodes As List(Of String)) As Dictionary(Of String, Integer)
		Return DataServicesFactory.GetCommonDataservice().GetIDsByZipCodes(zipCodes)
    End Function

    Public Shared Function GetZIPCodeByCode(ByVal zipCode As String) As ZipCode
	    Return DataServicesFactory.GetCommonDataservice().GetZipCodeByCode(zipCode)
    End Function

#End Region

End Class
