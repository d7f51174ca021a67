' Carries an event's name, dates and optional scheduled times for display, exposing each as a
' string that is empty when unset. The two times live in a NullableTimespanBase that is created on
' first access, so ScheduledStartTime and ScheduledEndTime read and write through that holder.
Imports Tormevo.Framework

Public Class AssetEndDateConflictDetails
    Inherits ModelBase

#Region "Simple Properties"

    Public Property EventName As String

    Public Property StartDate As Date

    Public ReadOnly Property StartDateString As String
        Get
            ' Date.MinValue, the default of an unassigned Date, counts as unset and gives an empty
            ' string. Any later date is formatted as two-digit month, two-digit day and four-digit
            ' year.
            Return IIf(StartDate > Date.MinValue, StartDate.ToString("MM/dd/yyyy"), String.Empty).ToString()
        End Get
    End Property

    Public Property EndDate As Date

    Public ReadOnly Property EndDateString As String
        Get
            Return IIf(EndDate > Date.MinValue, EndDate.ToString("MM/dd/yyyy"), String.Empty).ToString()
        End Get
    End Property

    Public ReadOnly Property StartTimeString As String
        Get
            Dim timeText As String
            ' Nothing, zero or negative times all give an empty string, so a time of exactly
            ' midnight (zero ticks) also displays as blank.
            If Not ScheduledStartTime.HasValue OrElse ScheduledStartTime.Value.Ticks <= 0 Then
                timeText = String.Empty
            Else
                timeText = ScheduledStartTime.Value.StringValue()
            End If
            Return timeText
        End Get
    End Property

    Public ReadOnly Property EndTimeString As String
        Get
            Dim timeText As String
            If Not ScheduledEndTime.HasValue OrElse ScheduledEndTime.Value.Ticks <= 0 Then
                timeText = String.Empty
            Else
                timeText = ScheduledEndTime.Value.StringValue()
            End If
            Return timeText
        End Get
    End Property

    Public Property ScheduledStartTime As TimeSpan?
        Get
            ' Reading goes through the lazy holder property, so the first read creates the holder
            ' instead of failing on Nothing.
            Return NullableTimespanBaseObject.StartTime
        End Get
        Set(value As TimeSpan?)
            NullableTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Property ScheduledEndTime As TimeSpan?
        Get
            Return NullableTimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan?)
            NullableTimespanBaseObject.EndTime = value
        End Set
    End Property

    Private m_NullableTimespanBaseObject As NullableTimespanBase

    Public Property NullableTimespanBaseObject As NullableTimespanBase
        Get
            If m_NullableTimespanBaseObject Is Nothing Then
                m_NullableTimespanBaseObject = New NullableTimespanBase()
            End If
            Return m_NullableTimespanBaseObject
        End Get
        Set(value As NullableTimespanBase)
            ' Assigning Nothing is allowed; the next read creates a new empty holder, so both
            ' scheduled times read back as Nothing.
            m_NullableTimespanBaseObject = value
        End Set
    End Property

#End Region

End Class
