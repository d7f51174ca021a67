' Data-contract record of a participant's appointment moved from an old date and time window to a
' new one. Each window's start and end live in a TimespanBase object, and the two TimespanBase
' objects are the serialized members. The TimeSpan properties read and write through them, and
' OldScheduledTime and NewScheduledTime format them as text.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract>
Public Class RescheduleParticipantAppointmentDetail
    ''' <summary>
    ''' Null until first read through the wrapping property, or until a value is set, for example by
    ''' deserialization.
    ''' </summary>
    Private m_OldScheduleTimespanBaseObject As TimespanBase
    Private m_NewScheduleTimespanBaseObject As TimespanBase

    <DataMember>
    Public Property ParticipantID As String

    <DataMember>
    Public Property ParticipantName As String

    <DataMember>
    Public Property AppointmentType As String

    <DataMember>
    Public Property OldScheduledDate As DateTime

    <DataMember>
    Public Property NewScheduledDate As DateTime

    ''' <summary>
    ''' Returns start and end joined by " To ", or empty when the start is zero or negative; a
    ''' midnight start therefore yields empty even if an end time is set.
    ''' </summary>
    Public ReadOnly Property OldScheduledTime As String
        Get
            Dim zeroTime As New TimeSpan(0, 0, 0)
            If OldScheduledStartTimeValue > zeroTime Then
                Return OldScheduledStartTimeValue.StringValue() & " To " & OldScheduledEndTimeValue.StringValue()
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as OldScheduledTime, applied to the new window.
    ''' </summary>
    Public ReadOnly Property NewScheduledTime As String
        Get
            Dim zeroTime As New TimeSpan(0, 0, 0)
            If NewScheduledStartTimeValue > zeroTime Then
                Return NewScheduledStartTimeValue.StringValue() & " To " & NewScheduledEndTimeValue.StringValue()
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Not a DataMember; reads and writes go through the lazily created TimespanBase, so a new
    ''' instance needs no setup first.
    ''' </summary>
    Public Property OldScheduledStartTimeValue As TimeSpan
        Get
            Return OldScheduleTimespanBaseObject.StartTime
        End Get
        Set(value As TimeSpan)
            OldScheduleTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Property OldScheduledEndTimeValue As TimeSpan
        Get
            Return OldScheduleTimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan)
            OldScheduleTimespanBaseObject.EndTime = value
        End Set
    End Property

    <DataMember>
    Public Property OldScheduleTimespanBaseObject As TimespanBase
        Get
            ' Because the object is created here on demand, this getter never returns Nothing,
            ' even after Nothing is assigned through the setter.
            If m_OldScheduleTimespanBaseObject Is Nothing Then m_OldScheduleTimespanBaseObject = New TimespanBase()
            Return m_OldScheduleTimespanBaseObject
        End Get
        Set(value As TimespanBase)
            m_OldScheduleTimespanBaseObject = value
        End Set
    End Property

    Public Property NewScheduledStartTimeValue As TimeSpan
        Get
            Return NewScheduleTimespanBaseObject.StartTime
        End Get
        Set(value As TimeSpan)
            NewScheduleTimespanBaseObject.StartTime = value
        End Set
    End Property

    Public Property NewScheduledEndTimeValue As TimeSpan
        Get
            Return NewScheduleTimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan)
            NewScheduleTimespanBaseObject.EndTime = value
        End Set
    End Property

    <DataMember>
    Public Property NewScheduleTimespanBaseObject As TimespanBase
        Get
            ' Same lazy creation as the old window, so reads never return Nothing.
            If m_NewScheduleTimespanBaseObject Is Nothing Then m_NewScheduleTimespanBaseObject = New TimespanBase()
            Return m_NewScheduleTimespanBaseObject
        End Get
        Set(value As TimespanBase)
            m_NewScheduleTimespanBaseObject = value
        End Set
    End Property
End Class
