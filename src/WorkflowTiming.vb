' Records how long a staff user spent on one navigation page for a family, individual, clinic and
' appointment, and fetches workflow statistics and reports. AddOrUpdateFamilyWorkFlow fills this
' instance from its arguments and hands it to the security data service to store. The other
' methods only forward their arguments to that service and return what it gives back. Every method
' fetches the service from DataServicesFactory when it runs, so none relies on an earlier call
' having set m_SecSvc.
Imports System.Collections.Generic
Imports System.Data.Entity
Imports System.Runtime.Serialization

Partial Public Class WorkflowTiming
	Inherits ModelBase
#Region " Properties "

	Private m_FamilyID As Integer
	<DataMember()>
	Public Property FamilyID As Integer
		Get
			Return m_FamilyID
		End Get
		Set(value As Integer)
			m_FamilyID = value
		End Set
	End Property
	Private m_IndividualID As Integer
	<DataMember()>
	Public Property IndividualID As Integer
		Get
			Return m_IndividualID
		End Get
		Set(value As Integer)
			m_IndividualID = value
		End Set
	End Property
	Private m_ClinicID As Integer
	<DataMember()>
	Public Property ClinicID As Integer
		Get
			Return m_ClinicID
		End Get
		Set(value As Integer)
			m_ClinicID = value
		End Set
	End Property
	''' <summary>
	''' Nullable, unlike the other IDs. AddOrUpdateFamilyWorkFlow takes a plain Integer, so a record
	''' built through it always has a value here.
	''' </summary>
	Private m_AppointmentID As Integer?
	<DataMember()>
	Public Property AppointmentID As Integer?
		Get
			Return m_AppointmentID
		End Get
		Set(value As Integer?)
			m_AppointmentID = value
		End Set
	End Property
	Private m_NavPageID As Integer
	<DataMember()>
	Public Property NavPageID As Integer
		Get
			Return m_NavPageID
		End Get
		Set(value As Integer)
			m_NavPageID = value
		End Set
	End Property
	Private m_NavPageName As String
	<DataMember()>
	Public Property NavPageName As String
		Get
			Return m_NavPageName
		End Get
		Set(value As String)
			m_NavPageName = value
		End Set
	End Property
	Private m_NavPageStartDateTime As Date
	<DataMember()>
	Public Property NavPageStartDateTime As Date
		Get
			' SpecifyKind relabels the stored value as Local without shifting its clock time. For
			' example, a value stored as 10:00 UTC comes back as 10:00 Local.
			Return DateTime.SpecifyKind(m_NavPageStartDateTime, DateTimeKind.Local)
		End Get
		Set(value As DateTime)
			m_NavPageStartDateTime = value
		End Set
	End Property
	Private m_NavPageEndDateTime As Date
	<DataMember()>
	Public Property NavPageEndDateTime As Date
		Get
			' Relabelled as Local in the same way as the start time, so both ends of the page
			' interval carry the same kind.
			Return DateTime.SpecifyKind(m_NavPageEndDateTime, DateTimeKind.Local)
		End Get
		Set(value As DateTime)
			m_NavPageEndDateTime = value
		End Set
	End Property
	''' <summary>
	''' Nullable, so a page visit can be stored without a service time. AddOrUpdateFamilyWorkFlow
	''' sets it from its FunctionTime argument.
	''' </summary>
	Private m_ServiceTime As Double?
	<DataMember()>
	Public Property ServiceTime As Double?
		Get
			Return m_ServiceTime
		End Get
		Set(value As Double?)
			m_ServiceTime = value
		End Set
	End Property
	''' <summary>
	''' Not marked DataMember like the other properties, and AddOrUpdateFamilyWorkFlow does not set
	''' it.
	''' </summary>
	Private m_WaitTimeBetweenFunctions As TimeSpan
	Public Property WaitTimeBetweenFunctions As TimeSpan
		Get
			Return m_WaitTimeBetweenFunctions
		End Get
		Set(value As TimeSpan)
			m_WaitTimeBetweenFunctions = value
		End Set
	End Property
	Private m_FunctionExecutionCount As Integer
	<DataMember()>
	Public Property FunctionExecutionCount As Integer
		Get
			Return m_FunctionExecutionCount
		End Get
		Set(value As Integer)
			m_FunctionExecutionCount = value
		End Set
	End Property
	Private m_FunctionExecutedByAppUserID As Integer
	<DataMember()>
	Public Property FunctionExecutedByAppUserID As Integer
		Get
			Return m_FunctionExecutedByAppUserID
		End Get
		Set(value As Integer)
			m_FunctionExecutedByAppUserID = value
		End Set
	End Property
	Private m_FunctionExecutedByAppUser As String
	<DataMember()>
	Public Property FunctionExecutedByAppUser As String
		Get
			Return m_FunctionExecutedByAppUser
		End Get
		Set(value As String)
			m_FunctionExecutedByAppUser = value
		End Set
	End Property


#End Region

#Region " Constructors "
	Public Sub New()

	End Sub
#End Region

#Region " Methods "

	''' <summary>
	''' Shared by the instance methods. Each one replaces it with a fresh service before use, so its
	''' value between calls does not matter.
	''' </summary>
	Private m_SecSvc As ISecurityDataService
	''' <summary>
	''' Overwrites this instance's IDs, page, times, count, user and service time with the
	''' arguments, then passes Me to the service and returns its Boolean result. NavPageName,
	''' FunctionExecutedByAppUser and WaitTimeBetweenFunctions are left as they were.
	''' </summary>
	Public Function AddOrUpdateFamilyWorkFlow(FamilyId As Integer, IndividualId As Integer, ClinicId As Integer, AppointmentId As Integer, NavPage As Integer, StartTime As Date, EndTime As Date, FunctionCount As Integer, AppUser As Integer, FunctionTime As Double?) As Boolean

		Me.FamilyID = FamilyId
		Me.IndividualID = IndividualId
		Me.ClinicID = ClinicId
		Me.AppointmentID = AppointmentId
		Me.NavPageID = NavPage
		Me.NavPageStartDateTime = StartTime
		Me.NavPageEndDateTime = EndTime
		Me.FunctionExecutionCount = FunctionCount
		Me.FunctionExecutedByAppUserID = AppUser
		Me.ServiceTime = FunctionTime
		m_SecSvc = DataServicesFactory.GetSecurityDataservice()
		Return m_SecSvc.AddOrUpdateFamilyWorkFlow(Me)

	End Function

	''' <summary>
	''' Passes the three optional dates and the agency ID list straight to the service, Nothing
	''' values included.
	''' </summary>
	Public Function GetWorkFlowSummaryByLocalAgency(ByVal SelectedDate As Date?, ByVal StartDate As Date?, ByVal EndDate As Date?, AgencyList As List(Of Integer)) As List(Of WorkflowStatistics)
		Dim retwfs As New List(Of WorkflowStatistics)

		Me.AppointmentID = AppointmentID
		Me.FamilyID = FamilyID

		m_SecSvc = DataServicesFactory.GetSecurityDataservice()
		' ToList builds a new List from whatever sequence the service returns.
		retwfs = m_SecSvc.GetWorkFlowSummaryByLocalAgency(SelectedDate, StartDate, EndDate, AgencyList).ToList

		Return retwfs

	End Function

	''' <summary>
	''' Works like the local agency summary, but is narrowed by one local agency ID and a list of
	''' clinic IDs.
	''' </summary>
	Public Function GetWorkFlowSummaryByClinic(ByVal SelectedDate As Date?, ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal LocalagencyID As Integer, ClinicList As List(Of Integer)) As List(Of WorkflowStatistics)
		Dim retwfs As New List(Of WorkflowStatistics)

		Me.AppointmentID = AppointmentID
		Me.FamilyID = FamilyID

		m_SecSvc = DataServicesFactory.GetSecurityDataservice()
		retwfs = m_SecSvc.GetWorkFlowSummaryByClinic(SelectedDate, StartDate, EndDate, LocalagencyID, ClinicList).ToList

		Return retwfs

	End Function

	''' <summary>
	''' Forwards the optional dates and the single agency and clinic IDs and returns the service's
	''' report list unchanged.
	''' </summary>
	Public Function GetAppointmentsByClinicAgencyDate(ByVal SelectedDate As Date?, ByVal StartDate As Date?, ByVal EndDate As Date?, agencyID As Integer, clinicID As Integer) As List(Of WorkFlowReport)
		m_SecSvc = DataServicesFactory.GetSecurityDataservice()

		Return m_SecSvc.GetAppointmentsByClinicAgencyDate(SelectedDate, StartDate, EndDate, agencyID, clinicID)
	End Function

	''' <summary>
	''' The AppointmentID parameter shadows the property of the same name, so the argument selects
	''' the rows, not Me.AppointmentID.
	''' </summary>
	Public Function GetFamilyWorkFlowByAppointmentID(AppointmentID As Integer) As List(Of WorkflowTiming)
		m_SecSvc = DataServicesFactory.GetSecurityDataservice()

		Return m_SecSvc.GetFamilyWorkFlowByAppointmentID(AppointmentID)

	End Function


	''' <summary>
	''' Being Shared, it cannot use m_SecSvc and fetches a service of its own. The dates and clinic
	''' ID pass through unchanged.
	''' </summary>
	Public Shared Function GetWorkFlowSummaryByAppointmentTypeAndClinic(ByVal SelectedDate As Date?, ByVal StartDate As Date?, ByVal EndDate As Date?, selectedclinicid As Integer) As List(Of WorkflowStatistics)
		Return DataServicesFactory.GetSecurityDataservice().GetWorkFlowSummaryByAppointmentTypeAndClinic(SelectedDate, StartDate, EndDate, selectedclinicid)
	End Function

    ''' <summary>
    ''' Returns the service's appointment type list as it is, with no filtering here.
    ''' </summary>
    Public Shared Function GetAllAppointmentTypes() As List(Of AppointmentType)
        Return DataServicesFactory.GetSecurityDataservice().GetAllAppointmentTypes()
    End Function

#End Region

End Class
