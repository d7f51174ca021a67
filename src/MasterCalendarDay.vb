' Holds one clinic's master calendar for a single date: its assets, clinic-hour entries and slots,
' each kept in a list that is created on first read. AppointmentTypes is derived from the loaded
' slots against the clinic's active appointment types. IsWithinOpenAccessWindow checks the date
' against the clinic's open-access window and caches the window length on the instance. The shared
' methods normalize their dates and pass template work on to the appointment data service. After
' an hours-of-operation template is applied to today's date, they refresh the current clinic's
' hours.
Imports System.Runtime.Serialization


<DataContract()>
Public Class MasterCalendarDay
	Inherits ModelBase

#Region "Properties"
	Private m_CalendarDate As Date
	<DataMember()>
	Public Property CalendarDate() As Date
		Get
			Return m_CalendarDate
		End Get
		Set(value As Date)
			m_CalendarDate = value
		End Set
	End Property

	Private m_ClinicID As Integer
	<DataMember()>
	Public Property ClinicID() As Integer
		Get
			Return m_ClinicID
		End Get
		Set(value As Integer)
			m_ClinicID = value
		End Set
	End Property


	Private m_MasterCalendarDayAssets As List(Of MasterCalendarDayAsset)
	<DataMember()>
	Public Property MasterCalendarDayAssets As List(Of MasterCalendarDayAsset)
		Get
			If m_MasterCalendarDayAssets Is Nothing Then m_MasterCalendarDayAssets = New List(Of MasterCalendarDayAsset)
			Return m_MasterCalendarDayAssets
		End Get
		Set(value As List(Of MasterCalendarDayAsset))
			m_MasterCalendarDayAssets = value
		End Set
	End Property

	Private m_MasterCalendarDayClinicHours As List(Of MasterCalendarDayClinicHour)
	<DataMember()>
	Public Property MasterCalendarDayClinicHours As List(Of MasterCalendarDayClinicHour)
		Get
			If m_MasterCalendarDayClinicHours Is Nothing Then m_MasterCalendarDayClinicHours = New List(Of MasterCalendarDayClinicHour)
			Return m_MasterCalendarDayClinicHours
		End Get
		Set(value As List(Of MasterCalendarDayClinicHour))
			m_MasterCalendarDayClinicHours = value
		End Set
	End Property

	Private m_MasterCalendarSlots As List(Of MasterCalendarSlot)
	<DataMember()>
	Public Property MasterCalendarSlots As List(Of MasterCalendarSlot)
		Get
			If m_MasterCalendarSlots Is Nothing Then m_MasterCalendarSlots = New List(Of MasterCalendarSlot)
			Return m_MasterCalendarSlots
		End Get
		Set(value As List(Of MasterCalendarSlot))
			m_MasterCalendarSlots = value
		End Set
	End Property

	Private m_AppointmentTypes As New List(Of AppointmentType)
	Private m_ClinicActiveAppointmentTypes As List(Of AppointmentType)
	''' <summary>
	''' Rebuilds from MasterCalendarSlots on each read, but adds into m_AppointmentTypes, which is
	''' never cleared, so types from earlier reads stay in the result. The active types for ClinicID
	''' are loaded only once per instance.
	''' </summary>
	Public ReadOnly Property AppointmentTypes As List(Of AppointmentType)
		Get
			If m_ClinicActiveAppointmentTypes Is Nothing Then
				m_ClinicActiveAppointmentTypes = AppointmentModule.GetActiveAppointmentTypes(ClinicID)
			End If
			'build this property based on the loaded MasterCalendarSlots' and their AppointmentTypes
			For Each _CSlot In Me.MasterCalendarSlots
				If _CSlot.AppointmentTypes.Count > 0 Then
					For Each _type In _CSlot.AppointmentTypes
						' Single throws unless exactly one active type has the slot's
						' AppointmentTypeID, so a slot that names an inactive or unknown type
						' makes the whole read fail.
						Dim _mType As AppointmentType = (From _item In m_ClinicActiveAppointmentTypes Where _item.ID = _type.AppointmentTypeID).Single
						If Not m_AppointmentTypes.Contains(_mType) Then m_AppointmentTypes.Add(_mType)
					Next
				End If
			Next
			Return m_AppointmentTypes
		End Get
	End Property

	Private m_OpenAccessWindowNumberOfDays As Nullable(Of Integer)

	Public Function IsWithinOpenAccessWindow() As Boolean
		' Reads the clinic configuration only while no window length is cached or the cached
		' length is 0, so a zero window is looked up again on every call.
		If Not m_OpenAccessWindowNumberOfDays.HasValue OrElse m_OpenAccessWindowNumberOfDays = 0 Then
			Dim configuration As ClinicConfiguration
			' if the current clinic is the day's clinic we save a call to the database
			If Clinic.Current IsNot Nothing AndAlso Me.ClinicID = Clinic.Current.ID Then
				configuration = ClinicConfiguration.Current
			Else
				configuration = ClinicConfiguration.GetClinicConfiguration(Me.ClinicID)
			End If

			' If the clinic is not an open access operation then return true
			If Not configuration.IsOpenAccessOperation Then
				Return True
			Else
				m_OpenAccessWindowNumberOfDays = configuration.OpenAccessWindowNumberOfDays
			End If
		End If

		' This is the whole-day difference from today to CalendarDate. With a 7-day window, a date
		' 3 days ahead gives 3 and is inside the window. Today gives 0 and is inside. Yesterday
		' gives -1 and is outside, as does any date 8 or more days ahead.
		Dim _numDays As Long = DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Day, TormevoDate.Today.Date, CalendarDate)
		If _numDays >= 0 AndAlso _numDays <= m_OpenAccessWindowNumberOfDays.Value Then
			Return True
		Else
			Return False
		End If
	End Function

#End Region
#Region "Methods"
	Public Sub AddClinicHoursTemplateItems(ByVal Items As List(Of MasterCalendarDayClinicHour))
		MasterCalendarDayClinicHours.AddRange(Items)
	End Sub

	Private Sub DeleteClinicHoursTemplateItems(ByVal Items As List(Of MasterCalendarDayClinicHour))
		' Removes every clinic-hour entry whose ID matches any item passed in. The backing field
		' is used directly, so the list must already have been created.
		Me.m_MasterCalendarDayClinicHours.RemoveAll(Function(_S) (Items.Any(Function(item) (item.ID = _S.ID))))
	End Sub

	Public Sub AddMasterCalendarDayAssetTemplateItems(ByVal Items As List(Of MasterCalendarDayAsset))
		MasterCalendarDayAssets.AddRange(Items)
	End Sub

	Private Sub DeleteMasterCalendarDayAssetTemplateItems(ByVal Items As List(Of MasterCalendarDayAsset))
		' Removes assets by matching ID, as the clinic-hours delete does, and likewise needs the
		' list to exist already.
		Me.m_MasterCalendarDayAssets.RemoveAll(Function(_S) (Items.Any(Function(item) (item.ID = _S.ID))))
	End Sub

	Public Sub AddMasterCalendarSlots(ByVal Items As List(Of MasterCalendarSlot))
		MasterCalendarSlots.AddRange(Items)
	End Sub

	Private Sub DeleteMasterCalendarSlots(ByVal Items As List(Of MasterCalendarSlot))
		' Removes slots whose ID appears in Items. Several slots that share one ID are all
		' removed.
		Me.m_MasterCalendarSlots.RemoveAll(Function(_S) _
		 Items.Any(Function(item) item.ID = _S.ID))
	End Sub

	'IF YOU CHANGE THIS FUNCTION PLEASE ALSO CHECK AND CHANGE "isWithinScope" METHOD IN TEMPLATE APPLICATING JQUERY PLUGIN
	Public Shared Function ApplyTemplateOnSelectedDates(ClinicID As Integer, TemplateType As AppointmentModule.TemplateType, AppointmentTemplateDurationType As AppointmentModule.AppointmentTemplateDurationType, AppointmentAllTemplateApplyOptionID As Integer, ApplyOptionData As String, TemplateID As Integer, StartDate As Date, EndDate As Date, ListOfSelectedDates As List(Of Date)) As Boolean

		' Drops the time part and marks each date as UTC-kind, so the data service gets midnight
		' values of one kind, matching how ScheduledDate is stored.
		StartDate = System.DateTime.SpecifyKind(StartDate.Date, DateTimeKind.Utc)
		EndDate = System.DateTime.SpecifyKind(EndDate.Date, DateTimeKind.Utc)
		Dim _NewList As List(Of Date) = New List(Of Date)
		For Each _date In ListOfSelectedDates
			_NewList.Add(System.DateTime.SpecifyKind(_date.Date, DateTimeKind.Utc))
		Next
		Dim flag As Boolean = DataServicesFactory.GetAppointmentDataService().ApplyTemplateOnSelectedDates(ClinicID, TemplateType, AppointmentTemplateDurationType, AppointmentAllTemplateApplyOptionID, ApplyOptionData, TemplateID, StartDate, EndDate, _NewList)
		' Only an hours-of-operation template that was applied successfully triggers the refresh.
		' Date equality ignores Kind, so the UTC-kind list still matches today's date.
		If TemplateType = AppointmentModule.TemplateType.Hours_of_Operation_Template AndAlso flag = True Then
			If _NewList IsNot Nothing AndAlso _NewList.Count > 0 AndAlso _NewList.Contains(TormevoDate.Today.Date) AndAlso Clinic.Current IsNot Nothing Then
				Clinic.Current.UpdateMasterCalendarDayClinicHours()
			End If
		End If
		Return flag
	End Function
	'IF YOU CHANGE THIS FUNCTION PLEASE ALSO CHECK AND CHANGE "isWithinScope" METHOD IN TEMPLATE APPLICATING JQUERY PLUGIN
	Public Shared Function CheckIfWeCanApplyTemplateOnSelectedDates(ClinicID As Integer, TemplateType As AppointmentModule.TemplateType, AppointmentTemplateDurationType As AppointmentModule.AppointmentTemplateDurationType, TemplateID As Integer, StartDate As Date, EndDate As Date, ListOfSelectedDates As List(Of Date), IsInPreviewMode As Boolean) As List(Of MasterCalendarConflict)
		' Uses the same date normalization as ApplyTemplateOnSelectedDates, so the conflict check
		' and the apply step see identical dates.
		StartDate = System.DateTime.SpecifyKind(StartDate.Date, DateTimeKind.Utc)
		EndDate = System.DateTime.SpecifyKind(EndDate.Date, DateTimeKind.Utc)
		Dim _NewList As List(Of Date) = New List(Of Date)
		For Each _date In ListOfSelectedDates
			_NewList.Add(System.DateTime.SpecifyKind(_date.Date, DateTimeKind.Utc))
		Next
		Return DataServicesFactory.GetAppointmentDataService().CheckIfWeCanApplyTemplateOnSelectedDates(ClinicID, TemplateType, AppointmentTemplateDurationType, TemplateID, StartDate, EndDate, _NewList, IsInPreviewMode)

	End Function
	Public Shared Function GetTemplateApplieds(ClinicID As Integer) As List(Of TemplateApplied)
		Return DataServicesFactory.GetAppointmentDataService().GetTemplateApplieds(ClinicID)
	End Function
#End Region
#Region "State Machine"
#End Region
End Class
