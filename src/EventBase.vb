Imports System.Runtime.Serialization


''' <summary>
''' Common base for scheduled events. It holds the date in UTC kind and the start and end times
''' in a TimespanBase.
''' </summary>
<DataContract()>
Public MustInherit Class EventBase
	Inherits ModelBase

#Region "Properties"


	' Scheduled date/time of the event
	Private m_OneSec As TimeSpan = New TimeSpan(0, 0, 1)
	Private m_ScheduledDate As Date

	''' <summary>
	''' SpecifyKind only relabels the Kind. The clock value is stored exactly as given.
	''' </summary>
	<DataMember>
	Public Property ScheduledDate As Date
		Get
			Return Me.m_ScheduledDate
		End Get
		Set
			' Because we are coding to naive DateTime()s (i.e.,
			'  DateTimeKind.Unspecified) we need to specify a DateTimeKind and
			'  UTC is the one to use in all cases for our system (if anything,
			'  we would want to store WITH zone info, but there's no way to
			'  use that with SQL-2005).

			' Note: This same logic must be applied everywhere that ScheduledDate
			'   is queried (i.e., in the various CalculateX() methods as well as
			'   within "Model.Web" (QueueEdit page logic).

			Me.m_ScheduledDate = System.DateTime.SpecifyKind(Value, DateTimeKind.Utc)
		End Set
	End Property


	''' <summary>
	''' Acts as a foreign key to the Comments table for the Comments
	''' for this event.
	''' </summary>
	''' <value></value>
	<DataMember()>
	Public Property CommentThreadID() As Integer?

	''' <summary>
	''' Makes the end exclusive by one second, e.g. 10:30:00 becomes 10:29:59. An end of zero
	''' gives -00:00:01.
	''' </summary>
	Public ReadOnly Property CalculationsScheduledEndTime As TimeSpan
		Get
			Return Me.ScheduledEndTime.Add(-Me.m_OneSec)
		End Get
	End Property

	''' <summary>
	''' Both times live in ScheduledTimespanBaseObject, which is created on first read, so these
	''' accessors never meet Nothing.
	''' </summary>
	Public Property ScheduledStartTime As TimeSpan
		Get
			Return Me.ScheduledTimespanBaseObject.StartTime
		End Get
		Set(ByVal Value As TimeSpan)
			Me.ScheduledTimespanBaseObject.StartTime = Value
		End Set
	End Property
	Public Property ScheduledEndTime As TimeSpan
		Get
			Return Me.ScheduledTimespanBaseObject.EndTime
		End Get
		Set(ByVal Value As TimeSpan)
			Me.ScheduledTimespanBaseObject.EndTime = Value
		End Set
	End Property

	Public ReadOnly Property StartTimeDate As Date
		Get
			' Uses today's date, not ScheduledDate, and drops seconds: a start of 09:15:40
			' gives today at 09:15:00. Hours is the 0-23 component, so 1.02:00:00 gives 02:00.
			Dim _Today As Date = TormevoDate.Today
			Return New Date(_Today.Year, _Today.Month, _Today.Day, Me.ScheduledStartTime.Hours, Me.ScheduledStartTime.Minutes, 0)
		End Get
	End Property

	Public ReadOnly Property EndTimeDate As Date
		Get
			Dim _Today As Date = TormevoDate.Today
			Return New Date(_Today.Year, _Today.Month, _Today.Day, Me.ScheduledEndTime.Hours, Me.ScheduledEndTime.Minutes, 0)
		End Get
	End Property

	Private m_ScheduledTimespanBaseObject As TimespanBase

	<DataMember()>
	Public Property ScheduledTimespanBaseObject As TimespanBase
		Get
			' Also covers a deserialized or assigned Nothing, which is replaced by an empty
			' TimespanBase on the next read.
			If Me.m_ScheduledTimespanBaseObject Is Nothing Then Me.m_ScheduledTimespanBaseObject = New TimespanBase()
			Return Me.m_ScheduledTimespanBaseObject
		End Get
		Set(value As TimespanBase)
			Me.m_ScheduledTimespanBaseObject = value
		End Set
	End Property

#End Region
#Region "Methods"
	' None
#End Region
#Region "State Machine"
	' None
#End Region
End Class
