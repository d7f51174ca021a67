' Records one individual's enrollment in a nutrition education class, with the family, status,
' date added and a high-risk flag. It also offers a shared attendance query and lazy loading of
' the Individual.
Imports System.Runtime.Serialization


<DataContract()>
Public Class NutritionEducationClassAttendee
	Inherits ModelBase
#Region "Properties"
	<DataMember()>
	Public Property NutritionEducationClassID As Integer
	<DataMember()>
	Public Property FamilyID As Integer
	<DataMember()>
	Public Property IndividualID As Integer
	<DataMember()>
	Public Property ctNutritionEducationStatusID As Integer
	<DataMember()>
	Public Property DateAdded As Date
	<DataMember()>
	Public Property IsHighRisk As Boolean
#End Region
#Region "Methods"
	''' <summary>
	''' Passes the date range and the list of clinic IDs straight to the appointment data service
	''' and returns its attendee list as given.
	''' </summary>
	Public Shared Function NutritionEducationClassTotalAttendanceByClinicIDList(StartDate As DateTime, EndDate As DateTime, ClinicIDs As List(Of Integer)) As List(Of NutritionEducationClassAttendee)
		Return DataServicesFactory.GetAppointmentDataService().NutritionEducationClassTotalAttendanceByClinicIDList(StartDate, EndDate, ClinicIDs)
	End Function
	Private m_Individual As Individual
	Public Property Individual() As Individual
		Get

			' For an Integer, comparing against Nothing means comparing against 0, so an
			' IndividualID of 0 never triggers the family data service lookup.
			If m_Individual Is Nothing AndAlso IndividualID <> Nothing Then m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID)

			Return m_Individual
		End Get
		Set(value As Individual)
			m_Individual = value
			' Setting an individual syncs IndividualID to it. Setting Nothing leaves the old ID in
			' place, so the next read loads it again.
			If m_Individual IsNot Nothing Then IndividualID = m_Individual.ID
		End Set
	End Property

#End Region
#Region "State Machine"


#End Region
End Class
